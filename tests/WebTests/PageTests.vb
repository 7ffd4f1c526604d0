Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports MimeKit
Imports Xunit

<Collection("Web")>
Public Class PageTests
    Private ReadOnly Site As WebSite

    Public Sub New(ByVal Site As WebSite)
        Me.Site = Site
    End Sub

    ''' <summary>
    ''' The query strings for the two users. Bob's password is percent-encoded so that its + and
    ''' &amp; reach the page as literal characters rather than as a space and a parameter separator.
    ''' </summary>
    Private Const Alice As String = "username=alice&password=secret"
    Private Const Bob As String = "username=bob&password=p%2Ba%26ss"

    <Fact>
    Public Sub GetMessageGivesTheMimeWithTheProcessingHeadersAndLog()
        Dim Mime As String = Site.GetPage("getmessage.aspx?" & Alice & "&folderid=F1&recordno=1")
        Assert.Contains("<p>It is broken. Grüße</p>", Mime)
        ' The returned MIME must use CRLF throughout; the pattern fails on any LF that is not
        ' preceded by a CR.
        Assert.DoesNotMatch("[^\r]\n", Mime)
        Dim Message As MimeMessage = MimeMessage.Load(New MemoryStream(System.Text.Encoding.UTF8.GetBytes(Mime)))
        ' The stored processing results become Email2DB- headers, with TriggerMatch and
        ' TriggerSuccess written as Y/N. The URL header points to viewmessage.aspx on this port.
        ' X-Mailer from the stored headers is removed.
        Assert.Equal("2026-01-02 10:05:00", Message.Headers("Email2DB-ProcessedDate").Trim)
        Assert.Equal("Y", Message.Headers("Email2DB-TriggerMatch").Trim)
        Assert.Equal("N", Message.Headers("Email2DB-TriggerSuccess").Trim)
        Assert.Equal("Action 2 failed", Message.Headers("Email2DB-TriggerError").Trim)
        Assert.Equal("http://127.0.0.1:" & Site.Port & "/viewmessage.aspx?id=" & WebSite.OrgID & WebSite.MessageGuid, Message.Headers("Email2DB-URL").Trim)
        Assert.Null(Message.Headers("X-Mailer"))
        ' Both event logs are attached as one log file: the edge server line first, then the
        ' message server line, each ending with LF.
        Dim Log As MimePart = Message.Attachments.OfType(Of MimePart).Single(Function(A) A.FileName = "Email2DBProcessLog.log")
        Dim LogText As New MemoryStream
        Log.Content.DecodeTo(LogText)
        Assert.Equal("Received from the edge" & vbLf & "Trigger New Ticket ran" & vbLf, System.Text.Encoding.UTF8.GetString(LogText.ToArray))
    End Sub

    <Fact>
    Public Sub GetMessagePreviewNamesTheAttachmentsInAHeader()
        Dim Mime As String = Site.GetPage("getmessage.aspx?" & Alice & "&folderid=F1&recordno=1&preview=y")
        ' With preview=y, each attachment is replaced by a header giving its name and size. No log
        ' is attached and no attachment content is included.
        Assert.Contains("Email2DB-Attachments: report.pdf (9Bytes)", Mime)
        Assert.DoesNotContain("Email2DBProcessLog.log", Mime)
        Assert.DoesNotContain("JVBERi0xLjQK", Mime)
    End Sub

    <Fact>
    Public Sub GetMessageRefusesBadRequests()
        ' Each failure returns a plain Error: line. The cases are a wrong password, a missing
        ' recordno, a record belonging to another organization (record 2 has a different
        ' organization id) and a record number that does not exist.
        Assert.Equal("Error:Access Denied", Site.GetPage("getmessage.aspx?username=alice&password=wrong&folderid=F1&recordno=1"))
        Assert.Equal("Error:No record number", Site.GetPage("getmessage.aspx?" & Alice & "&folderid=F1"))
        Assert.Equal("Error:Invalid Organization ID", Site.GetPage("getmessage.aspx?" & Alice & "&folderid=F1&recordno=2"))
        Assert.Equal("Error:Message does not exist", Site.GetPage("getmessage.aspx?" & Alice & "&folderid=F1&recordno=99"))
    End Sub

    <Fact>
    Public Sub GetMessageTakesThePasswordAsSentAndARowWithoutError()
        ' Record 4 has no Guid and no trigger fields or error. The password is sent
        ' percent-encoded and must match the stored password after XML decoding turns &amp; into
        ' &.
        Site.Exec("MessageStore", "INSERT INTO MessageStore(RecordNo,OrganizationID,UID,Headers,Body,ProcessedDate) VALUES (4,@p0,'<m4@example.com>','Subject: No error','Fine.','2026-01-02 10:05:00')", WebSite.OrgID)
        Assert.Contains("Subject: No error", Site.GetPage("getmessage.aspx?" & Bob & "&folderid=F1&recordno=4"))
    End Sub

    <Fact>
    Public Sub GetMessageAndViewMessageReadAStoredBlob()
        ' A local HttpListener on a free port acts as the blob store. It answers two requests, one
        ' from getmessage and one from viewmessage, with the same full message.
        Dim Free As New Sockets.TcpListener(IPAddress.Loopback, 0)
        Free.Start()
        Dim BlobPort As Integer = CType(Free.LocalEndpoint, IPEndPoint).Port
        Free.Stop()
        Dim Blobs As New HttpListener
        Blobs.Prefixes.Add("http://127.0.0.1:" & BlobPort & "/")
        Blobs.Start()
        Dim Asked As String = Nothing
        ' Serves exactly two requests and records the path of the last one asked for.
        Dim Serve = Threading.Tasks.Task.Run(Sub()
                                                 For i As Integer = 1 To 2
                                                     Dim Context As HttpListenerContext = Blobs.GetContext()
                                                     Asked = Context.Request.Url.AbsolutePath
                                                     Dim Blob() As Byte = System.Text.Encoding.UTF8.GetBytes("From: a@example.com" & vbCrLf & "Subject: From the blob" & vbCrLf & vbCrLf & "Whole message." & vbCrLf)
                                                     Context.Response.OutputStream.Write(Blob, 0, Blob.Length)
                                                     Context.Response.Close()
                                                 Next
                                             End Sub)
        ' Record 3 has HasFullBody set to 1, and its headers name a blob and a base URL. Both
        ' pages must fetch the blob from the base URL, a slash and the name, rather than use the
        ' short stored body.
        Site.Exec("MessageStore", "INSERT INTO MessageStore(RecordNo,Guid,OrganizationID,UID,HasFullBody,Headers,Body,ProcessedDate) VALUES (3,'blob',@p0,'<m3@example.com>',1,@p1,'Short.','2026-01-02 10:05:00')",
                  WebSite.OrgID, "Subject: Stored" & vbCrLf & "Email2DBBlobName: m3.eml" & vbCrLf & "Email2DBBlobURL: http://127.0.0.1:" & BlobPort & "/messages" & vbCrLf)
        Dim Mime As String = Site.GetPage("getmessage.aspx?" & Alice & "&folderid=F1&recordno=3")
        Assert.Contains("Subject: From the blob", Mime)
        Assert.Contains("Whole message.", Mime)
        Assert.Contains("id=""lblSubject"">From the blob</span>", Site.GetPage("viewmessage.aspx?id=" & WebSite.OrgID & "blob"))
        ' Waits at most ten seconds for both requests to be served, then stops the listener.
        Serve.Wait(10000)
        Blobs.Stop()
        Assert.Equal("/messages/m3.eml", Asked)
    End Sub

    <Fact>
    Public Sub GetFoldersAndGetAccountsXMLPagesAnswerForTheUser()
        ' Folder F3 belongs to user U9, so it must not be listed for U1. F1 has an empty UserID
        ' and is shared by everyone.
        Dim Folders As String = Site.GetPage("getfolders.aspx?" & Alice)
        Assert.Contains("<FolderName>Inbox</FolderName>", Folders)
        Assert.DoesNotContain("Not Mine", Folders)
        Assert.Contains("<AccountID>ACC1</AccountID>", Site.GetPage("getaccountsxml.aspx?" & Alice))
        ' The same pages answer for the second user, whose password contains + and &.
        Assert.Contains("<FolderName>Inbox</FolderName>", Site.GetPage("getfolders.aspx?" & Bob))
        Assert.Contains("<AccountID>ACC1</AccountID>", Site.GetPage("getaccountsxml.aspx?" & Bob))
        Assert.Equal("Error:Access Denied", Site.GetPage("getaccountsxml.aspx?username=alice&password=x"))
    End Sub

    <Fact>
    Public Sub DropBoxLoginGivesTheLicenceAndAccounts()
        ' The licence XML carries the serial given to Setup and the organization name.
        Dim Xml As String = Site.GetPage("dropboxlogin.aspx?" & Alice)
        Assert.Contains("<RegisteredSerial>" & WebSite.Serial & "</RegisteredSerial>", Xml)
        Assert.Contains("<OrganizationName>Test Org</OrganizationName>", Xml)
        Assert.Contains("<AccountID>ACC1</AccountID>", Xml)
        Assert.Equal("Error:Access Denied", Site.GetPage("dropboxlogin.aspx?username=alice&password=x"))
        Using Client As New WebClient
            Client.Headers("Content-Type") = "application/x-www-form-urlencoded"
            ' Here the same credentials are posted as a URL-encoded form body instead of a query
            ' string.
            Assert.Contains("<AccountID>ACC1</AccountID>", Client.UploadString("http://127.0.0.1:" & Site.Port & "/dropboxlogin.aspx", Bob))
        End Using
    End Sub

    ''' <summary>
    ''' Posts the file with the query, and the user name and password as form fields when given.
    ''' </summary>
    Private Function Upload(ByVal FileName As String, Optional ByVal Query As String = Alice, Optional ByVal UserName As String = Nothing, Optional ByVal Password As String = Nothing) As String
        ' The file part always holds the five bytes hello under the given file name. Credentials
        ' go in the query string by default. When UserName is given they go as form fields
        ' instead, and Password is then read as well.
        Using Client As New HttpClient, Form As New MultipartFormDataContent
            Form.Add(New ByteArrayContent(System.Text.Encoding.UTF8.GetBytes("hello")), "file", FileName)
            If UserName IsNot Nothing Then
                Form.Add(New StringContent(UserName), "username")
                Form.Add(New StringContent(Password), "password")
            End If
            ' Off xunit's synchronization context, which HttpClient's tasks may need under Mono.
            Return Threading.Tasks.Task.Run(Async Function() Await (Await Client.PostAsync("http://127.0.0.1:" & Site.Port & "/upload.aspx?" & Query, Form)).Content.ReadAsStringAsync()).Result
        End Using
    End Function

    <Fact>
    Public Sub UploadSavesUnderTheUsersDocumentRootOnly()
        ' A plain file name is saved in the organization's folder under DataPath. A name
        ' containing ../ is refused, and nothing is written above that folder.
        Assert.Contains("note.txt: 5 bytes", Upload("note.txt"))
        Assert.Equal("hello", File.ReadAllText(Path.Combine(Site.DataPath, "Test Org", "note.txt")))
        Assert.Contains("Error: Access Denied", Upload("../evil.txt"))
        Assert.False(File.Exists(Path.Combine(Site.DataPath, "evil.txt")))
        ' The R&D folder has to exist before the upload. The folder parameter is percent-encoded,
        ' the credentials go as form fields, and only the last part of the client's Windows path
        ' is kept as the saved file name.
        Directory.CreateDirectory(Path.Combine(Site.DataPath, "Test Org", "R&D"))
        Upload("C:\Users\bob\plan.txt", "folder=R%26D", "bob", "p+a&ss")
        Assert.Equal("hello", File.ReadAllText(Path.Combine(Site.DataPath, "Test Org", "R&D", "plan.txt")))
    End Sub
End Class
