Imports System.Data.SQLite
Imports System.IO
Imports System.Net
Imports Xunit

''' <summary>
''' The site as a user starts it: Setup makes a data folder and the settings, then the web host
''' serves WebAccess on a free loopback port. The data holds one organization, its users alice
''' and bob (whose password holds "+" and "&amp;"), the account ACC1 with trigger T1, folders and
''' stored messages.
''' </summary>
Public Class WebSite
    Implements IDisposable

    ''' <summary>
    ''' The serial is passed to Setup and read back by the drop box login and the serial hash
    ''' checks.
    ''' </summary>
    Public Const Serial As String = "E2D-TEST-0001"
    Public Const OrgID As String = "ORG0000001"
    ''' <summary>
    ''' A new temp folder for each fixture instance, so separate runs never share data files.
    ''' </summary>
    Public ReadOnly DataPath As String = Path.Combine(Path.GetTempPath(), "e2dweb" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Port As Integer
    Private ReadOnly Host As Process

    Public Sub New()
        Dim Free As New Sockets.TcpListener(IPAddress.Loopback, 0)
        Free.Start()
        Port = CType(Free.LocalEndpoint, IPEndPoint).Port
        Free.Stop()
        ' Setup runs in process with the data path, port, serial and a user name. The inserts
        ' below rely on the tables it creates in the .db3 files.
        Setup.Main(New String() {DataPath, Port.ToString(), Serial, "Test User"})
        ' The folder named after the organization is the document root that uploads are saved
        ' under.
        Directory.CreateDirectory(Path.Combine(DataPath, "Test Org"))
        ' The organization is inserted in MetaData here and in MessageStore further down, so both
        ' stores hold it.
        Exec("MetaData", "INSERT INTO Organizations(ID,Name) VALUES (@p0,'Test Org')", OrgID)
        Exec("MetaData", "INSERT INTO Users(ID,UserName,OrganizationID,XML) VALUES ('U1','alice',@p0,@p1)", OrgID,
             "<User><ID>U1</ID><UserName>alice</UserName><Password>secret</Password><Fullname>Alice</Fullname><Email>alice@example.com</Email><OrganizationID>" & OrgID & "</OrganizationID></User>")
        ' The password is XML-escaped inside the user XML, so the stored value contains a literal
        ' &.
        Exec("MetaData", "INSERT INTO Users(ID,UserName,OrganizationID,XML) VALUES ('U2','bob',@p0,@p1)", OrgID,
             "<User><ID>U2</ID><UserName>bob</UserName><Password>p+a&amp;ss</Password><OrganizationID>" & OrgID & "</OrganizationID></User>")
        Exec("MetaData", "INSERT INTO Accounts(AccountID,OrganizationID,OrderBy,XML) VALUES ('ACC1',@p0,1,@p1)", OrgID,
             "<Account><AccountID>ACC1</AccountID><OrganizationID>" & OrgID & "</OrganizationID><Name>Support</Name><Enabled>-1</Enabled><DropBox>-1</DropBox><DropBoxSubject>From the drop box</DropBoxSubject><DropBoxToAddress>support@example.com</DropBoxToAddress></Account>")
        ' T1 has two Validation actions. V1 has no survey. V2 shows yes/no buttons and five survey
        ' fields; Rating and Colour are validated against lists with defaults, and Agree is
        ' validated.
        Exec("MetaData", "INSERT INTO Triggers(TriggerID,AccountID,OrderBy,XML) VALUES ('T1','ACC1',1,@p0)",
             "<Trigger><TriggerID>T1</TriggerID><TriggerEnabled>-1</TriggerEnabled><TriggerName>New Ticket</TriggerName><Trigger.Actions>" &
             "<Trigger.Action><Class>Validation</Class><ID>V1</ID></Trigger.Action>" &
             "<Trigger.Action><Class>Validation</Class><ID>V2</ID><ShowYesNoButtons>-1</ShowYesNoButtons><SurveyFieldsXML>" &
             "<Field><name>Comment</name><enabled>Y</enabled><prompt>Comment</prompt><type>Text</type><len>50</len><assignto>comment</assignto></Field>" &
             "<Field><name>Rating</name><enabled>Y</enabled><prompt>Rating</prompt><type>Text</type><validate>Y</validate><validatetype>1</validatetype><list>Good|Bad</list><default>Good</default></Field>" &
             "<Field><name>Colour</name><enabled>Y</enabled><prompt>Colour</prompt><type>Text</type><validate>Y</validate><validatetype>1</validatetype><list>~Red|Green|Blue</list><default>Green</default></Field>" &
             "<Field><name>Agree</name><enabled>Y</enabled><prompt>I agree</prompt><type>Boolean</type><validate>Y</validate></Field>" &
             "<Field><name>When</name><enabled>Y</enabled><prompt>When</prompt><type>Date</type></Field>" &
             "</SurveyFieldsXML></Trigger.Action></Trigger.Actions></Trigger>")
        Exec("MessageStore", "INSERT INTO Organizations(ID,Name) VALUES (@p0,'Test Org')", OrgID)
        ' F1 has an empty UserID and is shared. F2 belongs to U1. F3 belongs to U9, who is not
        ' among the users inserted above.
        Exec("MessageStore", "INSERT INTO Folders(FolderID,OrganizationID,UserID,FolderName,OrderBy) VALUES ('F1',@p0,'','Inbox',1), ('F2',@p0,'U1','Mine',2), ('F3',@p0,'U9','Not Mine',3)", OrgID)
        ' Record 1 belongs to this organization and ACC1, with the trigger matched but failed.
        ' Record 2 reuses the same headers and body under another organization id, for the
        ' invalid-organization check. @p2 and @p3 each bind to both rows.
        Exec("MessageStore", "INSERT INTO MessageStore(RecordNo,Guid,OrganizationID,AccountID,UID,Subject,HasFullBody,Headers,Body,ProcessedDate,TriggerMatch,TriggerSuccess,TriggerError) VALUES (1,@p0,@p1,'ACC1','<m1@example.com>','Printer broken',1,@p2,@p3,'2026-01-02 10:05:00',1,0,'Action 2 failed'), (2,'other',@p4,'ACC9','<m2@example.com>','Not ours',1,@p2,@p3,'2026-01-02 10:05:00',0,0,'')",
             MessageGuid, OrgID, MessageHeaders, MessageBody, "ORG0000002")
        ' Both log entries are keyed by record 1's UID, which is how getmessage finds them.
        Exec("Email2DBEdgeServerLog", "INSERT INTO EventLog(UID,Detail) VALUES ('<m1@example.com>','Received from the edge')")
        Exec("Email2DBMessageServerLog", "INSERT INTO EventLog(UID,Detail) VALUES ('<m1@example.com>','Trigger New Ticket ran')")
        ' Starts the web host under mono with the WebAccess folder and the port. MONO_IOMAP=all
        ' makes Mono ignore case and backslashes in file paths.
        Dim Start As New ProcessStartInfo("mono", String.Format("""{0}"" ""{1}"" {2}", Path.Combine(RepoRoot(), "stubs", "WebHost", "bin", "Debug", "net48", "WebHost.exe"), Path.Combine(RepoRoot(), "WebAccess"), Port))
        Start.UseShellExecute = False
        Start.EnvironmentVariables("MONO_IOMAP") = "all"
        Host = Process.Start(Start)
        ' Polls for up to 120 tries, half a second apart. Any response that WebClient does not
        ' throw on ends the wait, even one that refuses the request.
        For i As Integer = 1 To 120
            Try
                GetPage("getfolders.aspx")
                Exit For
            Catch
                Threading.Thread.Sleep(500)
            End Try
        Next
    End Sub

    Public Const MessageGuid As String = "1111aaaa-0000-0000-0000-000000000001"
    ''' <summary>
    ''' Message 1: HTML with an inline image, and a PDF attachment.
    ''' </summary>
    Public Const MessageHeaders As String = "From: Bob Sender <bob@example.com>" & vbCrLf & "To: Support <support@example.com>" & vbCrLf & "Cc: carol@example.com" & vbCrLf &
        "Subject: Printer broken" & vbCrLf & "Date: Fri, 02 Jan 2026 10:00:00 +0000" & vbCrLf & "Message-ID: <m1@example.com>" & vbCrLf & "X-Mailer: TestMailer" & vbCrLf &
        "Email2DB-AccountID: ACC1" & vbCrLf & "Email2DB-TriggerID: T1" & vbCrLf & "MIME-Version: 1.0" & vbCrLf & "Content-Type: multipart/mixed; boundary=""mix"""
    ''' <summary>
    ''' The body is multipart/mixed. It holds a multipart/related part with the HTML and the inline
    ''' image that the HTML references by cid, followed by the PDF attachment.
    ''' </summary>
    Public Const MessageBody As String = "--mix" & vbCrLf & "Content-Type: multipart/related; boundary=""rel""" & vbCrLf & vbCrLf &
        "--rel" & vbCrLf & "Content-Type: text/html; charset=utf-8" & vbCrLf & vbCrLf & "<html><head></head><body><p>It is broken. Grüße</p><img src=""cid:img1@example.com""></body></html>" & vbCrLf &
        "--rel" & vbCrLf & "Content-Type: image/png; name=""img1.png""" & vbCrLf & "Content-ID: <img1@example.com>" & vbCrLf & "Content-Transfer-Encoding: base64" & vbCrLf & vbCrLf & "iVBORw0KGgo=" & vbCrLf & "--rel--" & vbCrLf &
        "--mix" & vbCrLf & "Content-Type: application/pdf; name=""report.pdf""" & vbCrLf & "Content-Disposition: attachment; filename=""report.pdf""" & vbCrLf & "Content-Transfer-Encoding: base64" & vbCrLf & vbCrLf & "JVBERi0xLjQK" & vbCrLf & "--mix--" & vbCrLf

    Public Shared Function RepoRoot() As String
        ' Walks up from the test's base directory until it reaches a folder that contains
        ' WebAccess.
        Dim Dir As String = AppDomain.CurrentDomain.BaseDirectory
        Do Until Directory.Exists(Path.Combine(Dir, "WebAccess"))
            Dir = Path.GetDirectoryName(Dir)
        Loop
        Return Dir
    End Function

    ''' <summary>
    ''' Runs SQL on one data file, its values as parameters @p0, @p1, ...
    ''' </summary>
    Public Sub Exec(ByVal DataFile As String, ByVal SQL As String, ByVal ParamArray Values() As Object)
        ' Each call opens a new connection to DataFile.db3 in DataPath. Values(i) binds to @pi, so
        ' one parameter can be used more than once in the SQL.
        Using Conn As New SQLiteConnection("Data Source=" & Path.Combine(DataPath, DataFile & ".db3"))
            Conn.Open()
            Using Cmd As New SQLiteCommand(SQL, Conn)
                For i As Integer = 0 To Values.Length - 1
                    Cmd.Parameters.AddWithValue("@p" & i, Values(i))
                Next
                Cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Function Query(ByVal DataFile As String, ByVal SQL As String) As DataTable
        Dim Table As New DataTable
        Using Conn As New SQLiteConnection("Data Source=" & Path.Combine(DataPath, DataFile & ".db3"))
            ' The adapter opens and closes the connection itself while it fills the table.
            Call New SQLiteDataAdapter(SQL, Conn).Fill(Table)
        End Using
        Return Table
    End Function

    Public Function GetPage(ByVal PathAndQuery As String) As String
        Using Client As New WebClient
            ' The page is read as UTF-8 so that non-ASCII message text survives. WebClient throws
            ' on an error status, and the startup loop relies on that.
            Client.Encoding = Text.Encoding.UTF8
            Return Client.DownloadString("http://127.0.0.1:" & Port & "/" & PathAndQuery)
        End Using
    End Function

    ''' <summary>
    ''' Calls a method of Email2DBWS.asmx by SOAP and gives its result text.
    ''' </summary>
    Public Function Soap(ByVal Method As String, ByVal ParamArray Args() As String) As String
        Dim Body As New Text.StringBuilder
        ' Args alternate between element name and value. Each value is XML-escaped, and each CR is
        ' written as &#xD; because XML parsing would otherwise turn the CRLF line ends of MIME
        ' text into LF.
        For i As Integer = 0 To Args.Length - 1 Step 2
            Body.Append("<" & Args(i) & ">" & System.Security.SecurityElement.Escape(Args(i + 1)).Replace(vbCr, "&#xD;") & "</" & Args(i) & ">")
        Next
        Dim Envelope As String = "<?xml version=""1.0"" encoding=""utf-8""?><soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body><" & Method & " xmlns=""http://www.Email2DB.com/"">" & Body.ToString() & "</" & Method & "></soap:Body></soap:Envelope>"
        Using Client As New WebClient
            Client.Encoding = Text.Encoding.UTF8
            Client.Headers("Content-Type") = "text/xml; charset=utf-8"
            ' The SOAPAction header is the service namespace followed by the method name, in
            ' quotes.
            Client.Headers("SOAPAction") = """http://www.Email2DB.com/" & Method & """"
            Dim Doc As New Xml.XmlDocument
            Doc.LoadXml(Client.UploadString("http://127.0.0.1:" & Port & "/Email2DBWS.asmx", Envelope))
            ' The answer is the text of the element named after the method plus Result, such as
            ' TestResult. It is Nothing when no such element is returned.
            Dim Result As Xml.XmlNode = Doc.GetElementsByTagName(Method & "Result")(0)
            Return If(Result Is Nothing, Nothing, Result.InnerText)
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Kills the host only if it is still running.
        If Not Host.HasExited Then Host.Kill()
    End Sub
End Class

''' <summary>
''' Ties the Web collection name to one WebSite shared by every class marked with it. xunit runs the
''' classes of one collection one after another, never in parallel.
''' </summary>
<CollectionDefinition("Web")>
Public Class WebCollection
    Implements ICollectionFixture(Of WebSite)
End Class
