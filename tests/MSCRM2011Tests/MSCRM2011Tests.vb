Imports System.IO
Imports QUAROVIO.EMAIL2DB
Imports Xunit

''' <summary>
''' Exercises MSCRM2011 and ServerConnection without reaching a server. It covers the status after a
''' rejected login and how the organization service address is built from a server URL and an
''' organization name. It also checks the operator list and the validation message each data method
''' returns before any call goes out.
''' </summary>
Public Class MSCRM2011Tests

    <Fact>
    Public Sub StatusIsNotReadyBeforeLogin()
        Assert.Equal("NOT READY", New MSCRM2011().Status())
    End Sub

    <Fact>
    Public Sub LoginWithFewerThanFivePartsIsAnError()
        Dim C As New MSCRM2011()
        Assert.StartsWith("ERROR: ", C.Login("http://localhost/|org||user"))
        Assert.Equal("NOT READY", C.Status())
    End Sub

    <Fact>
    Public Sub OrganizationServiceAddressHoldsTheOrganizationOnce()
        Dim S As New ServerConnection()
        Assert.Equal("https://exampleorg.crm.example/XRMServices/2011/Organization.svc", S.GetServerConfiguration("https://exampleorg.crm.example/", "user", "pass", "", "exampleorg").OrganizationUri.ToString())
        Assert.Equal("http://crm.example/exampleorg/XRMServices/2011/Organization.svc", S.GetServerConfiguration("http://crm.example", "user", "pass", "", "exampleorg").OrganizationUri.ToString())
    End Sub

    <Fact>
    Public Sub QueryOperatorListNamesTheConditionOperators()
        Dim Ops() As String = New MSCRM2011().QueryOperatorList().Split(","c)
        Assert.Equal("Equal", Ops(0))
        Assert.Contains("Like", Ops)
        Assert.Contains("OnOrAfter", Ops)
    End Sub

    <Fact>
    Public Sub ArgumentChecksComeBeforeAnyServerCall()
        Dim C As New MSCRM2011()
        ' Missing is a fresh GUID name in the temp folder, so it cannot exist, while
        ' GetTempFileName creates Present as an empty file, so file-existence checks pass for it.
        Dim Missing As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".txt")
        Dim Present As String = Path.GetTempFileName()
        ' Passing an existing file with an empty entity type shows that every method checks the
        ' type before it looks at the file argument.
        For Each R As String In New String() {C.Create("", Present), C.Update("", "1", Present), C.QuerySingle("", "", False, Present), C.QueryMultiple("", "", False, 5, Present, Present), C.Retrieve("", "1", Present)}
            Assert.Equal("ERROR: Entity Type Not Specified", R)
        Next
        ' Retrieve reports an empty entity ID with the same entity-type message rather than one of
        ' its own.
        Assert.Equal("ERROR: Entity Type Not Specified", C.Retrieve("contact", "", Present))
        Assert.Equal("ERROR: From File Not Specified", C.Retrieve("contact", "1", ""))
        For Each R As String In New String() {C.Create("contact", ""), C.Update("contact", "1", ""), C.QuerySingle("contact", "", False, ""), C.QueryMultiple("contact", "", False, 5, "", Present)}
            Assert.Equal("ERROR: From File Not Specified", R)
        Next
        For Each R As String In New String() {C.Create("contact", Missing), C.Update("contact", "1", Missing), C.QuerySingle("contact", "", False, Missing), C.QueryMultiple("contact", "", False, 5, Missing, Present)}
            Assert.Equal("ERROR: From File " & Missing & " Does Not Exist", R)
        Next
        ' Attach uses its own wording, naming the empty parameter, and reports an absent file as
        ' "File not found" followed by the path.
        Assert.Equal("ERROR: Required Parameter EntityID empty", C.Attach("contact", "", "a.txt", Present))
        Assert.Equal("ERROR: Required Parameter EntityType empty", C.Attach("", "1", "a.txt", Present))
        Assert.Equal("ERROR: Required Parameter FileName empty", C.Attach("contact", "1", "", Present))
        Assert.Equal("ERROR: Required Parameter FromFile empty", C.Attach("contact", "1", "a.txt", ""))
        Assert.Equal("ERROR: File not found " & Missing, C.Attach("contact", "1", "a.txt", Missing))
    End Sub
End Class
