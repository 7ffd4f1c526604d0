Imports System.Web
Imports Xunit

<Collection("Web")>
Public Class WebServiceTests
    Private ReadOnly Site As WebSite

    Public Sub New(ByVal Site As WebSite)
        Me.Site = Site
    End Sub

    ''' <summary>
    ''' The value that Email2DBWS accepts, as InitSettings computes it from the configured serial.
    ''' </summary>
    Private Shared Function SerialHash() As String
        ' Lowercasing changes the letters in both the percent escapes and the Base64 text. Test
        ' still accepts the value in upper case, so the comparison must ignore case.
        Return HttpUtility.UrlEncode(SharedGlobals.MD5Hash(WebSite.Serial, "Base64")).ToLower
    End Function

    ''' <summary>
    ''' {0} becomes the local part of the Message-ID and {1} any extra header lines. The CRLF that
    ''' follows {1} makes the blank line that ends the headers, whether {1} is empty or ends in its
    ''' own CRLF.
    ''' </summary>
    Private Const Mime As String = "From: Bob <bob@example.com>" & vbCrLf & "To: support@example.com" & vbCrLf & "Subject: Help" & vbCrLf & "Message-ID: <{0}@example.com>" & vbCrLf & "{1}" & vbCrLf & "Please help." & vbCrLf

    <Fact>
    Public Sub TestChecksTheSerialAndReadsBothStores()
        Assert.Equal("OK", Site.Soap("Test", "Authentication", SerialHash().ToUpper))
        ' Any other value is refused.
        Assert.Equal("Error:Access Denied", Site.Soap("Test", "Authentication", "wrong"))
    End Sub

    <Fact>
    Public Sub AddMessageQueuesTheMessageForItsAccount()
        ' With valid credentials, AddMessage queues the MIME in EdgeQueue for ACC1 with Processed
        ' set to 0, and adds an Email2DB-TriggerID header for the given trigger.
        Assert.Equal("OK", Site.Soap("AddMessage", "UserName", "alice", "Password", "secret", "AccountID", "ACC1", "TriggerID", "T1", "MimeText", String.Format(Mime, "add1", "")))
        Dim Row As DataRow = Site.Query("EdgeQueue", "SELECT * FROM EdgeQueue WHERE UID='<add1@example.com>'").Rows(0)
        Assert.Equal("ACC1", Row("AccountID"))
        Assert.Equal(0L, Row("Processed"))
        Assert.Contains("Email2DB-TriggerID: T1", Row("Mime").ToString)
        ' The error cases are empty message text, an account that does not exist, and a wrong
        ' password.
        Assert.Equal("Error:No Message Text", Site.Soap("AddMessage", "UserName", "alice", "Password", "secret", "AccountID", "ACC1", "TriggerID", "", "MimeText", ""))
        Assert.Equal("Error:Account does not exist", Site.Soap("AddMessage", "UserName", "alice", "Password", "secret", "AccountID", "NOPE", "TriggerID", "", "MimeText", "Just text"))
        Assert.Equal("Error:Access Denied", Site.Soap("AddMessage", "UserName", "alice", "Password", "wrong", "AccountID", "ACC1", "TriggerID", "", "MimeText", "Just text"))
    End Sub

    <Fact>
    Public Sub AddMessageFromEdgeNeedsTheSerialHash()
        ' The account is taken from the Email2DB-AccountID header inside the MIME, and the row is
        ' queued with Processed set to 99 rather than 0. The raw serial is refused, and this
        ' method's error text uses a lower-case denied.
        Assert.Equal("OK", Site.Soap("AddMessageFromEdge", "Authentication", SerialHash(), "MimeText", String.Format(Mime, "edge1", "Email2DB-AccountID: ACC1" & vbCrLf)))
        Dim Row As DataRow = Site.Query("EdgeQueue", "SELECT * FROM EdgeQueue WHERE UID='<edge1@example.com>'").Rows(0)
        Assert.Equal("ACC1", Row("AccountID"))
        Assert.Equal(99L, Row("Processed"))
        Assert.Equal("Error:Access denied", Site.Soap("AddMessageFromEdge", "Authentication", WebSite.Serial, "MimeText", String.Format(Mime, "edge2", "")))
    End Sub

    <Fact>
    Public Sub GetAccountsXMLListsTheAccountsAndTriggers()
        Dim Xml As String = Site.Soap("GetAccountsXML", "UserName", "alice", "Password", "secret")
        Assert.Contains("<AccountID>ACC1</AccountID>", Xml)
        Assert.Contains("<TriggerID>T1</TriggerID>", Xml)
        Assert.Equal("Error:Access Denied", Site.Soap("GetAccountsXML", "UserName", "alice", "Password", "x"))
    End Sub

    <Fact>
    Public Sub GetFoldersXMLListsSharedAndOwnFolders()
        Dim Xml As String = Site.Soap("GetFoldersXML", "UserName", "alice", "Password", "secret")
        Assert.Contains("<FolderName>Inbox</FolderName>", Xml)
        Assert.Contains("<FolderName>Mine</FolderName>", Xml)
        Assert.DoesNotContain("Not Mine", Xml)
    End Sub

    <Fact>
    Public Sub IsNewMessageGivesTheStoredRecordNumber()
        ' Record 500 is matched on account, UID and Source. IsNewMessage returns its record
        ' number, 0 for an unknown UID, and an error when the authentication value is empty.
        Site.Exec("MessageStore", "INSERT INTO MessageStore(RecordNo,OrganizationID,AccountID,Source,UID) VALUES (500,@p0,'ACC1','Client','<known@example.com>')", WebSite.OrgID)
        Assert.Equal("500", Site.Soap("IsNewMessage", "Authentication", SerialHash(), "AccountID", "ACC1", "UID", "<known@example.com>", "Source", "Client"))
        Assert.Equal("0", Site.Soap("IsNewMessage", "Authentication", SerialHash(), "AccountID", "ACC1", "UID", "<other@example.com>", "Source", "Client"))
        Assert.Equal("Error:Access denied", Site.Soap("IsNewMessage", "Authentication", "", "AccountID", "ACC1", "UID", "<known@example.com>", "Source", "Client"))
    End Sub

    ''' <summary>
    ''' clsXML, which reads every account, trigger and user: a date with its time, and an
    ''' ExtractUntil limit that holds for each new XML value.
    ''' </summary>
    <Fact>
    Public Sub ClsXMLReadsDatesAndLimitsEachValue()
        Dim Writer As New clsXML
        ' A Date appended and then extracted into an Object that holds a Date comes back with the
        ' same date and time.
        Writer.Append(#3/4/2026 2:05:00 PM#, "When")
        Dim X As New clsXML
        X.XML = Writer.GetXML
        Dim Value As Object = Date.MinValue
        Assert.True(X.Extract(Value, "When"))
        Assert.Equal(#3/4/2026 2:05:00 PM#, Value)
        ' With ExtractUntil set to B, A is found when it comes before B, when other elements come
        ' first, or when B is missing. It is not found when B comes before it.
        X.ExtractUntil = "B"
        X.XML = "<A>1</A><B>2</B>"
        Value = ""
        Assert.True(X.Extract(Value, "A"))
        X.XML = "<C>00</C><A>1</A><B>2</B>"
        Assert.True(X.Extract(Value, "A"))
        X.XML = "<A>1</A>"
        Assert.True(X.Extract(Value, "A"))
        X.XML = "<B>2</B><A>1</A>"
        Assert.False(X.Extract(Value, "A"))
    End Sub
End Class
