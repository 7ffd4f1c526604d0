Imports System.Configuration
Imports System.IO
Imports QUAROVIO.EMAIL2DB
Imports Xunit

''' <summary>
''' The Salesforce stand-in on a free loopback port, with one user whose password is "secret" and
''' security token "TOKEN". Its address goes into SFDC's setting EM2DBSFDC_Salesforce_SforceService,
''' which the program reads from its config file (Mono reads no test assembly's config file).
''' </summary>
Public Class SalesforceStandIn
    Implements IDisposable

    Private ReadOnly Server As Process

    ''' <summary>
    ''' Picks a free port by binding a listener to port 0, reading back the port the system assigned
    ''' and releasing it so the stub server can take it. The SFDC program is then pointed at that
    ''' port before any test logs in.
    ''' </summary>
    Public Sub New()
        Dim Free As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        Free.Start()
        Dim Port As Integer = CType(Free.LocalEndpoint, Net.IPEndPoint).Port
        Free.Stop()
        ' My.MySettings is reached by name through SFDC's own assembly. Its Default instance is
        ' cast to SettingsBase so the indexer can replace the service address in memory for the
        ' rest of the run.
        Dim Settings As Object = GetType(SFDC).Assembly.GetType("QUAROVIO.EMAIL2DB.My.MySettings").GetProperty("Default").GetValue(Nothing)
        CType(Settings, SettingsBase)("EM2DBSFDC_Salesforce_SforceService") = "http://127.0.0.1:" & Port & "/services/Soap/u/24.0"
        Dim Dir As String = AppDomain.CurrentDomain.BaseDirectory
        ' Walks up from the test's base directory, one parent at a time, until it reaches a folder
        ' that contains stubs. The stub server's build output is found there.
        Do Until Directory.Exists(Path.Combine(Dir, "stubs"))
            Dir = Path.GetDirectoryName(Dir)
        Loop
        ' The server gets the port and a single credential argument: the user name, a colon, then
        ' the password with the security token appended directly to it.
        Server = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(Dir, "stubs", "SalesforceServer", "bin", "Debug", "net48", "SalesforceServer.exe") & """ " & Port & " user@test.example:secretTOKEN") With {.UseShellExecute = False})
        ' Tries a TCP connect up to 100 times, 200 ms apart, which is about 20 seconds in all. If
        ' the server never accepts, the loop simply ends and the tests then fail at login.
        For i As Integer = 1 To 100
            Try
                Call New Net.Sockets.TcpClient("127.0.0.1", Port).Close()
                Exit For
            Catch
                Threading.Thread.Sleep(200)
            End Try
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ends the stub server when xunit disposes the class fixture after the last test of the
        ' class. The call does not wait for the process to exit.
        Server.Kill()
    End Sub
End Class

Public Class SalesforceJobTests
    Implements IClassFixture(Of SalesforceStandIn)

    ''' <summary>
    ''' xunit builds a new instance of the class for each test, so each test gets a fresh SFDC and
    ''' logs in again.
    ''' </summary>
    Private ReadOnly C As New SFDC()

    Public Sub New(ByVal StandIn As SalesforceStandIn)
        ' As TestForm builds it: user, password, token and an empty mode.
        Assert.Equal("OK", C.Login("user@test.example|secret|TOKEN|"))
    End Sub

    ''' <summary>
    ''' Writes the rows, joined by CRLF, to a new temp file and returns its path. Each row has the
    ''' form name|type|operator|value, with the operator left empty for plain equality. With no rows
    ''' the file is empty.
    ''' </summary>
    Private Shared Function ParamFile(ByVal ParamArray Rows() As String) As String
        Dim FileName As String = Path.GetTempFileName()
        File.WriteAllText(FileName, Join(Rows, vbCrLf))
        Return FileName
    End Function

    <Fact>
    Public Sub LoginRefusesAWrongPassword()
        ' A second SFDC is used so that the session held by C stays logged in. The final check
        ' shows that C still reports READY after another instance has failed.
        Dim Other As New SFDC()
        Assert.StartsWith("ERROR: ", Other.Login("user@test.example|wrong|TOKEN|"))
        Assert.Contains("INVALID_LOGIN", Other.Login("user@test.example|wrong|TOKEN|"))
        Assert.Equal("READY", C.Status())
    End Sub

    <Fact>
    Public Sub ListEntitiesWritesNameAndLabel()
        Dim ToFile As String = Path.GetTempFileName()
        ' Each line of the output file is name|label. Contact and Attachment must both be listed
        ' because the later tests create and query both.
        Assert.Equal("OK", C.ListEntities(ToFile))
        Assert.Contains("Contact|Contact", File.ReadAllLines(ToFile))
        Assert.Contains("Attachment|Attachment", File.ReadAllLines(ToFile))
    End Sub

    <Fact>
    Public Sub DescribeEntityWritesAFieldLineWithEscapedPicklist()
        Dim ToFile As String = Path.GetTempFileName()
        ' Each field line is name|label|type, then four Y/N flags, then an options part. Picklist
        ' options go inside braces as value,label pairs separated by semicolons. Because of that,
        ' commas and semicolons inside a value are written as %COMMA% and %SEMICOLON%.
        Assert.Equal("OK", C.DescribeEntity("Contact", ToFile))
        Dim Lines() As String = File.ReadAllLines(ToFile)
        Assert.Contains("LastName|Last Name|string|Y|Y|Y|Y|", Lines)
        Assert.Contains("Id|Contact ID|id|N|N|Y|N|", Lines)
        Assert.Contains("LeadSource|Lead Source|picklist|Y|Y|Y|Y|options={Web,Web;Partner%COMMA% Referral,Partner%COMMA% Referral;Other%SEMICOLON%Misc,Other%SEMICOLON%Misc}", Lines)
    End Sub

    <Fact>
    Public Sub CreateSendsNullAndBadDateFieldsAsFieldsToNull()
        ' Email is given as {null} and Birthdate as text that is not a date. Both come back empty
        ' when queried, while FirstName and LastName keep their values. Create returns OK:
        ' followed by the new id, and Substring(3) strips that prefix.
        Dim Id As String = C.Create("Contact", ParamFile("LastName|string||Create", "Email|email||{null}", "Birthdate|date||not a date", "FirstName|string||Ann"))
        Assert.StartsWith("OK:003", Id)
        ' QuerySingle returns OK: followed by the requested fields joined by commas. The two empty
        ' slots at the end are the Email and Birthdate fields that were cleared.
        Assert.Equal("OK:Ann,Create,,", C.QuerySingle("Contact", "FirstName,LastName,Email,Birthdate", False, ParamFile("Id|string||" & Id.Substring(3))))
        ' An unknown field fails with INVALID_FIELD, and an unknown entity fails with some ERROR
        ' text. An empty entity name gets its own fixed message.
        Assert.StartsWith("ERROR: INVALID_FIELD ", C.Create("Contact", ParamFile("Shoe|string||42")))
        Assert.StartsWith("ERROR: ", C.Create("Nothing", ParamFile("Name|string||x")))
        Assert.Equal("ERROR: Entity Type Not Specified", C.Create("", ParamFile("Name|string||x")))
    End Sub

    <Fact>
    Public Sub UpdateChangesTheRecord()
        Dim Id As String = C.Create("Contact", ParamFile("LastName|string||Before", "Birthdate|date||1980-05-06")).Substring(3)
        ' {null} in an update clears a date that had a value. The query then returns the new
        ' LastName followed by an empty Birthdate.
        Assert.Equal("OK", C.Update("Contact", Id, ParamFile("LastName|string||After", "Birthdate|date||{null}")))
        Assert.Equal("OK:After,", C.QuerySingle("Contact", "LastName,Birthdate", False, ParamFile("Id|string||" & Id)))
        ' An id of valid form that matches no record fails with INVALID_ID_FIELD.
        Assert.StartsWith("ERROR: INVALID_ID_FIELD ", C.Update("Contact", "003999999999999AAA", ParamFile("LastName|string||X")))
    End Sub

    <Fact>
    Public Sub QuerySingleFindsByAndOrOrAndDateLiterals()
        ' The apostrophe in the last name checks that a value containing a quote still matches
        ' when it is used in a query.
        Dim Id As String = C.Create("Contact", ParamFile("LastName|string||O'Query", "FirstName|string||Quinn", "Email|email||q@example.com")).Substring(3)
        ' Rows are combined with AND when the third argument is False, and LIKE takes a %
        ' wildcard. With an empty field list, the record id is returned.
        Assert.Equal("OK:" & Id, C.QuerySingle("Contact", "", False, ParamFile("LastName|string||O'Query", "FirstName|string|LIKE|Qui%")))
        Assert.Equal("NOT FOUND", C.QuerySingle("Contact", "", False, ParamFile("LastName|string||O'Query", "FirstName|string||Nobody")))
        ' The same two conditions find the record when the third argument is True, because a
        ' single matching row is then enough; with False they gave NOT FOUND.
        Assert.Equal("OK:q@example.com", C.QuerySingle("Contact", "Email", True, ParamFile("LastName|string||O'Query", "FirstName|string||Nobody")))
        ' TODAY and YESTERDAY are sent as date literals, not as quoted strings. A record created
        ' in this run matches CreatedDate equal to TODAY but not CreatedDate before YESTERDAY.
        Assert.Equal("OK:" & Id, C.QuerySingle("Contact", "", False, ParamFile("CreatedDate|datetime||TODAY", "LastName|string||O'Query")))
        Assert.Equal("NOT FOUND", C.QuerySingle("Contact", "", False, ParamFile("CreatedDate|datetime|<|YESTERDAY", "LastName|string||O'Query")))
        ' Values containing a colon and a comma must survive Create. In the query result, the
        ' comma inside the picklist value comes back as Chr(30), so it cannot be confused with the
        ' commas that separate fields.
        C.Create("Contact", ParamFile("LastName|string||Today: call back", "Birthdate|date||1815-12-10", "LeadSource|picklist||Partner, Referral"))
        ' IN and NOT IN take a comma-separated list. The shared Birthdate condition narrows both
        ' queries to the record just created, so NOT IN with its name finds nothing.
        Assert.Equal("OK:Today: call back,Partner" & Chr(30) & " Referral", C.QuerySingle("Contact", "LastName,LeadSource", False, ParamFile("Birthdate|date||1815-12-10", "LastName|string|IN|Nobody,Today: call back")))
        Assert.Equal("NOT FOUND", C.QuerySingle("Contact", "", False, ParamFile("Birthdate|date||1815-12-10", "LastName|string|NOT IN|Nobody,Today: call back")))
        ' An empty parameter file gives no condition at all, so some Contact is returned.
        Assert.StartsWith("OK:003", C.QuerySingle("Contact", "", False, ParamFile()))
    End Sub

    <Fact>
    Public Sub AttachStoresTheFileUnderItsParent()
        Dim ParentId As String = C.Create("Contact", ParamFile("LastName|string||Attached")).Substring(3)
        Dim FromFile As String = Path.GetTempFileName()
        File.WriteAllBytes(FromFile, New Byte() {1, 2, 3, 250})
        Dim Result As String = C.Attach("Contact", ParentId, "data.bin", FromFile)
        Assert.StartsWith("OK: 00P", Result)
        Assert.Equal("OK:" & ParentId & ",data.bin,application/octet-stream," & Convert.ToBase64String(New Byte() {1, 2, 3, 250}),
                     C.QuerySingle("Attachment", "ParentId,Name,ContentType,Body", False, ParamFile("Id|string||" & Result.Substring(4))))
    End Sub
End Class
