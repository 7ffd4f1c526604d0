Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' The pages a person opens from a link, with the session cookie a browser keeps.
''' </summary>
<Collection("Web")>
Public Class BrowserTests
    Private ReadOnly Site As WebSite
    ''' <summary>
    ''' This client keeps its own cookie container. A cookie set by one response is therefore sent
    ''' with every later request made in the same test, as a browser would do.
    ''' </summary>
    Private ReadOnly Browser As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer})

    Public Sub New(ByVal Site As WebSite)
        Me.Site = Site
    End Sub

    Private Function Open(ByVal PathAndQuery As String) As HttpResponseMessage
        ' The request runs on the thread pool and Result blocks until it finishes. This keeps the
        ' wait off xunit's synchronization context.
        Return Threading.Tasks.Task.Run(Function() Browser.GetAsync("http://127.0.0.1:" & Site.Port & "/" & PathAndQuery)).Result
    End Function

    Private Function Text(ByVal Response As HttpResponseMessage) As String
        ' Reads the whole response body as a string, off xunit's context in the same way as Open.
        Return Threading.Tasks.Task.Run(Function() Response.Content.ReadAsStringAsync()).Result
    End Function

    <Fact>
    Public Sub ViewMessageShowsTheMessageAndItsParts()
        ' The id value is the organization id followed directly by the message Guid, with no
        ' separator between them.
        Dim Html As String = Text(Open("viewmessage.aspx?id=" & WebSite.OrgID & WebSite.MessageGuid))
        Assert.Contains("Printer broken", Html)
        ' Header addresses must appear HTML-encoded. The processed-by label combines the account
        ' name, the trigger name and the match and failure state of the stored row, whose
        ' TriggerMatch is 1 and TriggerSuccess is 0.
        Assert.Contains("Bob Sender &lt;bob@example.com&gt;", Html)
        Assert.Contains("mailto:support@example.com", Html)
        Assert.Contains("mailto:carol@example.com", Html)
        Assert.Contains("id=""lblProcessedBy"">Support - New Ticket (Matched) (One Or More Actions Failed)</span>", Html)
        Assert.Matches("id=""lblMessageDate"">[^<]*2026", Html)
        Assert.Contains("Action 2 failed", Html)
        Assert.Contains(">X-Mailer<", Html)
        ' Attachment links carry an index n counted from 0. report.pdf is at 0 even though the
        ' inline image comes earlier in the MIME, so the image is not counted as an attachment.
        Assert.Contains("viewmessageattachment.aspx?id=" & WebSite.OrgID & WebSite.MessageGuid & "&amp;n=0", Html)
        Assert.Contains("report.pdf (9 B)", Html)
        ' The content page is linked by the Guid alone, with an empty parameter before id.
        Assert.Contains("viewmessagecontent.aspx?&amp;id=" & WebSite.MessageGuid, Html)

        Dim Content As String = Text(Open("viewmessagecontent.aspx?&id=" & WebSite.MessageGuid))
        ' In the content page, the cid: reference to the inline image is rewritten to
        ' content.ashx?id=1. The UTF-8 text comes through unchanged.
        Assert.Contains("<p>It is broken. Grüße</p><img src=""content.ashx?id=1"">", Content)
        ' The image link carries no message id, so what it returns depends on the page that the
        ' same client opened just before. It must give the inline part's decoded bytes with the
        ' image/png type.
        Dim Image As HttpResponseMessage = Open("content.ashx?id=1")
        Assert.Equal("image/png", Image.Content.Headers.ContentType.MediaType)
        Assert.Equal(Convert.FromBase64String("iVBORw0KGgo="), Threading.Tasks.Task.Run(Function() Image.Content.ReadAsByteArrayAsync()).Result)
    End Sub

    <Fact>
    Public Sub ViewMessageShowsMarkupFromTheMessageAsText()
        ' Inserts record 5, whose display names, subject and attachment file name contain HTML
        ' tags. The page must encode these tags rather than render them.
        Site.Exec("MessageStore", "INSERT INTO MessageStore(RecordNo,Guid,OrganizationID,UID,Headers,Body,ProcessedDate) VALUES (5,'markup',@p0,'<m5@example.com>',@p1,@p2,'2026-01-02 10:05:00')", WebSite.OrgID,
                  "From: ""<b>Bob</b>"" <bob@example.com>" & vbCrLf & "To: ""<i>Sue</i>"" <sue@example.com>" & vbCrLf & "Cc: ""<u>Carl</u>"" <carl@example.com>" & vbCrLf & "Subject: <em>Hi</em>" & vbCrLf & "MIME-Version: 1.0" & vbCrLf & "Content-Type: multipart/mixed; boundary=""mix""",
                  "--mix" & vbCrLf & "Content-Type: text/plain" & vbCrLf & vbCrLf & "Hello" & vbCrLf & "--mix" & vbCrLf & "Content-Type: application/pdf" & vbCrLf &
                  "Content-Disposition: attachment; filename=""<s>old</s>, v2.pdf""" & vbCrLf & "Content-Transfer-Encoding: base64" & vbCrLf & vbCrLf & "JVBERi0xLjQK" & vbCrLf & "--mix--" & vbCrLf)
        Dim Html As String = Text(Open("viewmessage.aspx?id=" & WebSite.OrgID & "markup"))
        ' None of the raw tags may appear anywhere on the page; each one may only appear in
        ' encoded form.
        For Each Markup As String In New String() {"<em>", "<b>", "<i>", "<u>", "<s>"}
            Assert.DoesNotContain(Markup, Html)
        Next
        Assert.Contains("id=""lblSubject"">&lt;em&gt;Hi&lt;/em&gt;</span>", Html)
        Assert.Contains("&lt;s&gt;old&lt;/s&gt;, v2.pdf (9 B)", Html)
        Dim File As HttpResponseMessage = Open("viewmessageattachment.aspx?id=" & WebSite.OrgID & "markup&n=0")
        ' The download keeps the stored file name exactly, tags and comma included, because in the
        ' Content-Disposition header it is a header value and not HTML.
        Assert.Equal("attachment; filename=""<s>old</s>, v2.pdf""", File.Content.Headers.GetValues("Content-Disposition").First)
    End Sub

    <Fact>
    Public Sub ViewMessageAttachmentGivesTheFileBytes()
        Dim File As HttpResponseMessage = Open("viewmessageattachment.aspx?id=" & WebSite.OrgID & WebSite.MessageGuid & "&n=0")
        ' The attachment is served as application/octet-stream even though the stored part is
        ' typed application/pdf.
        Assert.Equal("application/octet-stream", File.Content.Headers.ContentType.MediaType)
        Assert.Contains("filename=""report.pdf""", File.Content.Headers.GetValues("Content-Disposition").First)
        Assert.Equal("%PDF-1.4" & vbLf, Text(File))
    End Sub

    ''' <summary>
    ''' An EdgeQueue row waiting for validation by the action of trigger T1, and its link id.
    ''' </summary>
    Private Function Waiting(ByVal RecordNo As Integer, ByVal ActionID As String) As String
        ' The row starts with Processed set to 1. The returned id is the record number, a dash,
        ' and the URL-escaped Base64 MD5 of the UID without its angle brackets. For record 701,
        ' the hash is taken of the address part only.
        Site.Exec("EdgeQueue", "INSERT INTO EdgeQueue(RecordNo,AccountID,UID,ValidateActionID,ValidateConfirmationMessage,Processed) VALUES (@p0,'ACC1',@p1,@p2,'Please confirm order " & RecordNo & ".',1)", RecordNo, "<v" & RecordNo & "@example.com>", ActionID)
        Return RecordNo & "-" & Uri.EscapeDataString(SharedGlobals.MD5Hash("v" & RecordNo & "@example.com", "Base64"))
    End Function

    Private Function Row(ByVal RecordNo As Integer) As DataRow
        ' Reads the row back fresh from the data file each time. SQLite integers come back as
        ' Long, so the callers compare against values such as 1L.
        Return Site.Query("EdgeQueue", "SELECT * FROM EdgeQueue WHERE RecordNo=" & RecordNo).Rows(0)
    End Function

    <Fact>
    Public Sub ValidateConfirmsAtOnceWhenNoInputIsWanted()
        ' id=test answers with a fixed success text, without touching any row.
        Assert.Contains("Validation Response Page Test Successful.", Text(Open("validate.aspx?id=test")))
        Dim Id As String = Waiting(701, "V1")
        ' A wrong hash leaves Processed at 1, which shows the hash is checked before anything else
        ' happens.
        Assert.Contains("Message Not Waiting For Validation.", Text(Open("validate.aspx?id=701-wronghash")))
        Assert.Equal(1L, Row(701)("Processed"))
        ' Action V1 has no survey fields. Opening the correct link therefore shows the
        ' confirmation message and sets Processed to 0 at once.
        Assert.Contains("Please confirm order 701.", Text(Open("validate.aspx?id=" & Id)))
        Assert.Equal(0L, Row(701)("Processed"))
    End Sub

    ''' <summary>
    ''' Opens the survey and posts it back with the given fields and button.
    ''' </summary>
    Private Function PostBack(ByVal Id As String, ByVal Fields As Dictionary(Of String, String)) As String
        Dim Html As String = Text(Open("validate.aspx?id=" & Id))
        ' The first GET must show the survey form, including the required date picker for field5.
        Assert.Contains("name=""field1""", Html)
        Assert.Contains("DateInput('field5', true, 'YYYY-MM-DD')", Html)
        ' Every hidden input on that page is copied into the form, HTML-decoded, so the post is
        ' taken as a postback of this page. A caller field with the same name is overwritten. The
        ' pattern only matches inputs whose type, name, id and value attributes come in this
        ' order.
        For Each Hidden As Match In Regex.Matches(Html, "<input type=""hidden"" name=""([^""]+)"" id=""[^""]*"" value=""([^""]*)""")
            Fields(Hidden.Groups(1).Value) = WebUtility.HtmlDecode(Hidden.Groups(2).Value)
        Next
        ' The POST goes to the same URL and id through the same client, so any session cookie from
        ' the GET is sent with it.
        Return Text(Threading.Tasks.Task.Run(Function() Browser.PostAsync("http://127.0.0.1:" & Site.Port & "/validate.aspx?id=" & Id, New FormUrlEncodedContent(Fields))).Result)
    End Function

    <Fact>
    Public Sub ValidateAcceptStoresTheSurveyFields()
        ' field1 to field5 map in order to V2's Comment, Rating, Colour, Agree and When. The
        ' checkbox value on is stored as True and the date in long form. Only Comment, which has
        ' an assignto, gets an AssignTo element. Accepting sets Processed to 0.
        Dim Html As String = PostBack(Waiting(702, "V2"), New Dictionary(Of String, String) From {
            {"field1", "Works now"}, {"field2", "Bad"}, {"field3", "Green"}, {"field4", "on"}, {"field5", "2026-03-04"}, {"btnSubmit", "Accept"}})
        Assert.Contains("You accepted the message.", Html)
        Assert.Equal(0L, Row(702)("Processed"))
        Assert.Equal("<InputFields><Field><Name>Comment</Name><Value>Works now</Value><AssignTo>comment</AssignTo></Field>" &
                     "<Field><Name>Rating</Name><Value>Bad</Value></Field><Field><Name>Colour</Name><Value>Green</Value></Field>" &
                     "<Field><Name>Agree</Name><Value>True</Value></Field><Field><Name>When</Name><Value>4 March 2026</Value></Field></InputFields>", Row(702)("ValidateInputFieldsXML"))
    End Sub

    <Fact>
    Public Sub ValidateSelectsTheDefaultAndWantsTheRequiredBox()
        Dim Id As String = Waiting(704, "V2")
        ' Colour's default, Green, comes preselected in its list.
        Assert.Contains("<option selected=""selected"" value=""Green"">", Text(Open("validate.aspx?id=" & Id)))
        ' The post leaves out field4, the Agree box that has validate set. Because of that the
        ' page does not accept, and Processed stays at 1.
        Dim Html As String = PostBack(Id, New Dictionary(Of String, String) From {{"field1", "Works now"}, {"field3", "Green"}, {"btnSubmit", "Accept"}})
        Assert.DoesNotContain("You accepted the message.", Html)
        Assert.Equal(1L, Row(704)("Processed"))
    End Sub

    <Fact>
    Public Sub ValidateRejectMarksTheMessageRejected()
        ' Posting the reject button sets Processed to 2. After validation, 0 therefore follows an
        ' accept and 2 follows a reject.
        Dim Html As String = PostBack(Waiting(703, "V2"), New Dictionary(Of String, String) From {{"field1", "No"}, {"btnReject", "Do Not Accept"}})
        Assert.Contains("You did not accept the message.", Html)
        Assert.Equal(2L, Row(703)("Processed"))
    End Sub
End Class
