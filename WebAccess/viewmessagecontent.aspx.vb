Imports System.Web

Public Class viewmessagecontent
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Holds the message shown by this page, read from the session key "Message". An empty message
    ''' is used when none is stored.
    ''' </summary>
    Private Message As clsMessage
    Private DIVStyle As String = "style=""margin-top:10px;font-size:11px;background-color:White;font-family:'Tahoma','sans-serif';line-height:16px;border-top:solid #B5C4DF 1.0pt;padding:3.0pt 0cm 0cm 0cm;filter:progid:DXImageTransform.Microsoft.Gradient(endColorstr='#FFFFFF', startColorstr='#FAFAFC', gradientType='0');"""
    Private DIVResponse As String = "style=""margin-top:10px;font-size:11px;background-color:#f8f8f8;font-family:'Tahoma','sans-serif';line-height:16px;border-top:solid #B5C4DF 1.0pt;padding:3.0pt 0cm 0cm 0cm;filter:progid:DXImageTransform.Microsoft.Gradient(endColorstr='#FFFFFF', startColorstr='#FAFAFC', gradientType='0');"""
    ''' <summary>
    ''' Set when the HTML needs the show-images banner. It decides whether HTMLStyle adds the banner
    ''' style and jQuery script, and whether HTMLBody inserts the banner.
    ''' </summary>
    Private JQuery As Boolean = False
    Private NewSession As Boolean

    ''' <summary>
    ''' A session value of another type makes CType throw, which writes the error and returns False.
    ''' A missing value is not an error.
    ''' </summary>
    Private Function LoadSessionMessage() As Boolean
        Try
            ' Get session object
            Message = CType(Session("Message"), clsMessage)

            If IsNothing(Message) Then
                Message = New clsMessage
                NewSession = True
            End If

            Return True
        Catch ex As Exception
            Response.Write(Err.Description)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The message body is written to the response during PreLoad, from the message loaded out of
    ''' session.
    ''' </summary>
    Protected Sub Page_PreLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreLoad
        On Error Resume Next

        If LoadSessionMessage() = False Then
            Response.Write("Cannot read session object")
            Exit Sub
        End If

        ShowContent()

    End Sub

    Private Sub ShowContent()
        Try
            Dim Text As String = ""

            ' Clear discards anything already buffered. Expires 0, a past absolute expiry and the
            ' no-cache headers make the browser fetch the message again each time instead of
            ' reusing a cached copy.
            Response.Clear()
            Response.ContentType = "text/html"

            Response.Expires = 0
            Response.ExpiresAbsolute = DateTime.Now.AddDays(-1)
            Response.CacheControl = "no-cache"
            Response.AddHeader("Pragma", "no-cache")
            Response.AddHeader("cache-control", "private")

            ' Plain text is encoded and wrapped in a minimal page. HTML content is sent as its own
            ' document, with only a style block and, when needed, the banner added.
            If String.IsNullOrEmpty(Message.ContentHTML) Then
                Text = HTMLEncode(Message.ContentPlain)
                Response.Write(HTMLHeader() & Text & HTMLFooter())
            Else
                ' Must be set before HTMLBody, which reads the field when it inserts the style.
                JQuery = HasExternalImages()
                Response.Write(HTMLBody(Message.ContentHTML))
            End If

            ' CompleteRequest skips the remaining pipeline events once the response is written.
            HttpContext.Current.ApplicationInstance.CompleteRequest()

        Catch ex As Exception
            Response.Write("<html><body><p>ShowContent: " & Err.Description & "</p></body></html>")
        End Try

    End Sub

    Private Function HasExternalImages() As Boolean
        If Message.ContentHTML.IndexOf("src='http", StringComparison.CurrentCultureIgnoreCase) > 0 Then
            Return True
        ElseIf Message.ContentHTML.IndexOf("src = 'http", StringComparison.CurrentCultureIgnoreCase) > 0 Then
            Return True
        ElseIf Message.ContentHTML.IndexOf("src=""http", StringComparison.CurrentCultureIgnoreCase) > 0 Then
            Return True
        ElseIf Message.ContentHTML.IndexOf("src = ""http", StringComparison.CurrentCultureIgnoreCase) > 0 Then
            Return True
        End If

        Return False
    End Function

    Private Function HTMLEncode(ByVal Text As String) As String
        ' Do basic HTML encode - i.e. changes &, etc to &amp;. Then convert line feeds to <br>
        On Error Resume Next

        Dim Result As String
        ' For example, "a<b" & vbLf & "c" becomes "a&lt;b<br>" & vbLf & "c". The line feed stays
        ' after the <br> so the source keeps its line breaks.
        Result = Server.HtmlEncode(Text)
        Result = Replace(Result, vbLf, "<br>" & vbLf)
        Return Result

    End Function

    Private Function HTMLBody(ByVal HTML As String) As String
        Try
            ' A "404.gif?" reference matches the image pattern the banner's script restores, so
            ' its presence also turns on the banner. This check is case-sensitive.
            If InStr(1, HTML, "404.gif?", vbBinaryCompare) > 0 Then
                JQuery = True
            End If

            ' The style goes just before the first </head>. For "<html><head></head>…" InStr
            ' returns 13, so characters 1–12 are kept, the style follows, then "</head>" onward.
            ' Without a </head>, no style or script is added.
            Dim i As Long = InStr(1, HTML, "</head>", vbTextCompare)
            If i > 0 Then
                HTML = Mid(HTML, 1, i - 1) & HTMLStyle(False, JQuery) & Mid(HTML, i)
            End If

            If JQuery Then
                ' The banner goes right after the ">" that closes the first <body tag, so it is
                ' the first thing in the body whatever attributes the tag carries.
                i = InStr(1, HTML, "<body", vbTextCompare)
                If i > 0 Then
                    i = InStr(i, HTML, ">", vbTextCompare)
                    If i > 0 Then
                        HTML = Mid(HTML, 1, i) & HTMLHideImages() & Mid(HTML, i + 1)
                    End If
                End If
            End If

            Return HTML
        Catch
            ' Errors are returned as the page content in place of the message.
            Return "HTMLBody: " & Err.Description
        End Try
    End Function

    ''' <summary>
    ''' Opens the wrapper for plain-text messages: html, then head with the monospaced style, then
    ''' body. ShowContent calls it without JQuery, so plain text never gets the banner.
    ''' </summary>
    Private Function HTMLHeader(Optional ByVal JQuery As Boolean = False) As String
        Dim StrBld As New System.Text.StringBuilder
        StrBld.AppendLine("<html>")
        StrBld.AppendLine("<head>")
        StrBld.AppendLine(HTMLStyle(True, JQuery))
        StrBld.AppendLine("<body>")

        If JQuery Then StrBld.AppendLine(HTMLHideImages())

        Return StrBld.ToString
    End Function

    ''' <summary>
    ''' On click, every img whose src contains "404.gif?src=" gets its src replaced by the
    ''' URL-decoded text after "src=", and the banner removes itself. It relies on the jQuery that
    ''' HTMLStyle loads.
    ''' </summary>
    Private Function HTMLHideImages() As String
        Dim Result As String
        Result = "<div id='showexternalimages' class='showimages' onclick='$(""img[src*=404.gif?src=]"").attr(""src"", function(){return decodeURIComponent(this.src.split(""src="")[1])}); $(""#showexternalimages"").remove();'>Click to Show External Images</div>" & vbCrLf
        Return Result
    End Function

    Private Function HTMLFooter() As String
        Return "<br></body></html>"
    End Function

    Private Function TestText() As String
        Dim p As String = "<p>To Sherlock Holmes she is always <i>the</i> woman. I have seldom heard him mention her under any other name. In his eyes she eclipses and predominates the whole of her sex. It was not that he felt any emotion akin to love for Irene Adler. All emotions, and that one particularly, were abhorrent to his cold, precise but admirably balanced mind. He was, I take it, the most perfect reasoning and observing machine that the world has seen, but as a lover he would have placed himself in a false position. He never spoke of the softer passions, save with a gibe and a sneer. They were admirable things for the observer&#8212;excellent for drawing the veil from men&#8217;s motives and actions. But for the trained reasoner to admit such intrusions into his own delicate and finely adjusted temperament was to introduce a distracting factor which might throw a doubt upon all his mental results. Grit in a sensitive instrument, or a crack in one of his own high-power lenses, would not be more disturbing than a strong emotion in a nature such as his. And yet there was but one woman to him, and that woman was the late Irene Adler, of dubious and questionable memory.</p>"
        Return p
    End Function

    ''' <summary>
    ''' PlainText adds a small monospaced font. JQuery adds the .showimages banner style and a
    ''' script tag loading jQuery from an external host, which the banner's onclick needs.
    ''' </summary>
    Private Function HTMLStyle(Optional ByVal PlainText As Boolean = True, Optional ByVal JQuery As Boolean = False) As String
        Dim StrBld As New System.Text.StringBuilder
        StrBld.AppendLine("<style type='text/css'>")
        StrBld.AppendLine("html,body,td {")
        StrBld.AppendLine("padding:0;margin:10;")

        If PlainText Then
            StrBld.AppendLine("font-family:Courier New;")
            StrBld.AppendLine("font-size:9pt;")
        End If

        StrBld.AppendLine("scrollbar-base-color:#f8f8f8;")
        StrBld.AppendLine("scrollbar-3dlight-color:#fafafa;")
        StrBld.AppendLine("scrollbar-highlight-color:#cecfce;")
        StrBld.AppendLine("scrollbar-shadow-color:#cecfce;")
        StrBld.AppendLine("scrollbar-darkshadow-color:#fafafa;")
        StrBld.AppendLine("scrollbar-track-color:#fffbff;}")

        If JQuery Then
            StrBld.AppendLine(".showimages {")
            StrBld.AppendLine("font-family: Tahoma, sans-serif;")
            StrBld.AppendLine("font-size: 11px;")
            StrBld.AppendLine("background-color: #FFFFC5;")
            StrBld.AppendLine("border: 1px solid #DCDC41;")
            StrBld.AppendLine("padding: 5px;")
            StrBld.AppendLine("margin-bottom:5px;")
            StrBld.AppendLine("color: #0066CA;")
            StrBld.AppendLine("cursor:pointer;}")
        End If

        StrBld.AppendLine("</style>")

        If JQuery Then StrBld.AppendLine("<script src=""http://ajax.googleapis.com/ajax/libs/jquery/1.4.2/jquery.min.js"" type=""text/javascript""></script>")

        Return StrBld.ToString

    End Function

End Class
