Imports Chilkat
Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Partial Class viewmessage
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' The message being shown. InitSession creates it and sets OrgID and Guid from the query
    ''' string. ShowEmail then adds the plain and HTML bodies and the related-item list. It is
    ''' stored in session both before and after ShowEmail fills it.
    ''' </summary>
    Dim Message As clsMessage

    ''' <summary>
    ''' On the first request the page reads the settings, parses the id and then renders. Each
    ''' failure reveals the error row: a settings failure shows LastError and a missing id shows
    ''' fixed text. A postback skips rendering entirely and only shows LastError.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            If Me.Page.IsPostBack = False Then
                If InitSettings() = True Then
                    If InitSession() = True Then
                        ' An expiry of zero, an absolute expiry one day in the past and the
                        ' no-cache headers together keep browsers and proxies from showing a
                        ' stored copy of the view.
                        Response.Expires = 0
                        Response.ExpiresAbsolute = Date.Now.AddDays(-1)
                        Response.CacheControl = "no-cache"
                        Response.AddHeader("Pragma", "no-cache")
                        Response.AddHeader("cache-control", "private")

                        ' The message is stored before rendering, so the session holds it even if
                        ' ShowEmail fails partway through.
                        Session("Message") = Message

                        ShowEmail()
                    Else
                        rwErr.Visible = True
                        lblError.Text = "Invalid message id"
                    End If
                Else
                    rwErr.Visible = True
                    lblError.Text = LastError
                End If
            Else
                rwErr.Visible = True
                lblError.Text = LastError
            End If
        Catch
            ' Any exception while loading is shown as its description in the error row.
            lblError.Text = Err.Description
            rwErr.Visible = True
        End Try

    End Sub

    ''' <summary>
    ''' The id is split at a fixed point, with the first 10 characters as OrgID and the rest as
    ''' Guid, because Mid is 1-based. For "ABCDEFGHIJ12345" OrgID is "ABCDEFGHIJ" and Guid is
    ''' "12345". An id of 10 or fewer characters leaves Guid empty but still returns True. Only an
    ''' empty id or an exception returns False.
    ''' </summary>
    Private Function InitSession() As Boolean
        Try
            Dim qsid As String = GetQS("id")
            Message = New clsMessage

            If qsid.Length > 0 Then
                Message.OrgID = Mid(qsid, 1, 10)
                Message.Guid = Mid(qsid, 11)
                InitSession = True
            Else
                InitSession = False
            End If
        Catch
            InitSession = False
        End Try
    End Function


    ''' <summary>
    ''' Builds the whole view from the MIME text fetched by Guid and OrgID. Any error is caught into
    ''' status and shown after the Try, so controls added before the failure stay on the page.
    ''' </summary>
    Private Sub ShowEmail()
        Dim status As String = ""
        ' attachCount counts the extra rows shown in the top pane: processed date, processed by,
        ' CC, BCC and each listed attachment. It sets the pane height at the end.
        Dim attachCount As Integer = 0

        Try
            Dim accountID As String = ""
            Dim triggerID As String = ""
            Dim cc As String = ""
            Dim bcc As String = ""
            Dim toAddresses As String = ""
            Dim importance As Integer = 0

            Dim EML As New Chilkat.Email
            EML.SetFromMimeText(GetMessageMime(Message.Guid, Message.OrgID))

            Dim headerValue As String
            Dim messageDate As Date = EML.LocalDate

            lblSubject.Text = HttpUtility.HtmlEncode(EML.Subject)
            lblMessageDate.Text = Format(messageDate, "Short Date") & " " & Format(messageDate, "Short Time")
            rwDate.Visible = True

            ' This custom header is parsed with Convert.ToDateTime when present. An unparsable
            ' value throws, which stops rendering through the outer Catch.
            headerValue = EML.GetHeaderField("Email2DB-ProcessedDate")
            If Not String.IsNullOrEmpty(headerValue) Then
                Dim processedDate As Date = Convert.ToDateTime(headerValue)
                rwProcessedDate.Visible = True
                lblProcessedDate.Text = Format(processedDate, "Short Date") & " " & Format(processedDate, "Short Time")
                attachCount += 1
            End If

            accountID = EML.GetHeaderField("Email2DB-AccountID")
            triggerID = EML.GetHeaderField("Email2DB-TriggerID")

            ' The processed-by text is built up step by step, for example "Sales - Orders
            ' (Matched) (Success)". The trigger parts appear only when the account is found and
            ' the trigger id resolves within it. The flags are compared with exactly "Y", and any
            ' other non-empty value gives the negative wording.
            If Not String.IsNullOrEmpty(accountID) Then
                Dim account As clsAccount = MetaGetAccount(accountID)
                If Not account Is Nothing Then
                    attachCount += 1 ' account header
                    rwProcessedBy.Visible = True
                    lblProcessedBy.Text = account.Name
                    If Not String.IsNullOrEmpty(triggerID) Then
                        If Not account.TriggerFromID(triggerID) Is Nothing Then
                            lblProcessedBy.Text &= " - " & account.TriggerFromID(triggerID).Name

                            headerValue = EML.GetHeaderField("Email2DB-TriggerMatch")
                            If Not String.IsNullOrEmpty(headerValue) Then
                                If headerValue = "Y" Then
                                    lblProcessedBy.Text = lblProcessedBy.Text & " (Matched)"
                                Else
                                    lblProcessedBy.Text = lblProcessedBy.Text & " (Did Not Match Trigger Conditions)"
                                End If
                            End If

                            headerValue = EML.GetHeaderField("Email2DB-TriggerSuccess")
                            If Not String.IsNullOrEmpty(headerValue) Then
                                If headerValue = "Y" Then
                                    lblProcessedBy.Text = lblProcessedBy.Text & " (Success)"
                                Else
                                    lblProcessedBy.Text = lblProcessedBy.Text & " (One Or More Actions Failed)"
                                    ' The trigger error header is shown only when TriggerSuccess
                                    ' is present and is not "Y".
                                    lblStatus.Text = HttpUtility.HtmlEncode(EML.GetHeaderField("Email2DB-TriggerError"))
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' Every header is listed as a name div and a value div. InnerText encodes the text, so
            ' header content is shown as text rather than markup.
            For ctr As Integer = 0 To EML.NumHeaderFields - 1
                Dim divHeaderName As HtmlGenericControl = New HtmlGenericControl("div")
                Dim divHeaderValue As HtmlGenericControl = New HtmlGenericControl("div")

                divHeaderName.Attributes.Add("class", "headername")
                divHeaderValue.Attributes.Add("class", "headervalue")

                divHeaderName.InnerText = EML.GetHeaderFieldName(ctr)
                divHeaderValue.InnerText = EML.GetHeaderFieldValue(ctr)

                headersDiv.Controls.Add(divHeaderName)
                headersDiv.Controls.Add(divHeaderValue)
            Next

            lnkFrom.Text = EML.FromName
            lnkFrom.NavigateUrl = "mailto:" & EML.FromAddress
            If EML.FromName.Length > 0 Then
                lnkFrom.Text = HttpUtility.HtmlEncode(EML.FromName & " <" & EML.FromAddress & ">")
            Else
                lnkFrom.Text = HttpUtility.HtmlEncode(EML.FromAddress)
            End If
            lnkFrom.Target = "_blank"

            ' The sender row is hidden when there is neither a name nor an address.
            rwFrom.Visible = IIf(lnkFrom.Text.Length > 0, True, False)

            ' Each To recipient gets one mailto link showing its name, or its address when the
            ' name is empty. The separator ";&nbsp;" goes before every link from the second
            ' onward.
            For ctr As Integer = 0 To EML.NumTo - 1
                Dim addressLink As New HyperLink
                addressLink.Text = HttpUtility.HtmlEncode(EML.GetToName(ctr))
                If addressLink.Text.Length = 0 Then addressLink.Text = HttpUtility.HtmlEncode(EML.GetToAddr(ctr))
                addressLink.NavigateUrl = "mailto:" & EML.GetToAddr(ctr)
                addressLink.Target = "_blank"
                If ctr > 0 Then cellTo.Controls.Add(New LiteralControl(";&nbsp;"))
                cellTo.Controls.Add(addressLink)
                toAddresses &= EML.GetToAddr(ctr) & ";"
            Next

            ' The trailing separator is dropped, so "a@x;b@y;" becomes "a@x;b@y". The joined
            ' string is only used to decide whether the To row is shown.
            toAddresses = toAddresses.Trim()
            If toAddresses.Length > 0 Then toAddresses = Mid(toAddresses, 1, toAddresses.Length - 1)
            rwTo.Visible = IIf(toAddresses.Length > 0, True, False)

            ' CC and BCC follow the same pattern as To. Each adds one to attachCount, because its
            ' row is shown only when that list has entries.
            If EML.NumCC > 0 Then
                attachCount += 1 ' count message having CC
                For ctr As Integer = 0 To EML.NumCC - 1
                    Dim addressLink As New HyperLink
                    addressLink.Text = HttpUtility.HtmlEncode(EML.GetCcName(ctr))
                    If addressLink.Text.Length = 0 Then addressLink.Text = HttpUtility.HtmlEncode(EML.GetCcAddr(ctr))
                    addressLink.NavigateUrl = "mailto:" & EML.GetCcAddr(ctr)
                    addressLink.Target = "_blank"
                    If ctr > 0 Then cellCC.Controls.Add(New LiteralControl(";&nbsp;"))
                    cellCC.Controls.Add(addressLink)
                    cc &= EML.GetCcAddr(ctr) & ";"
                Next
                cc = cc.Trim()
                If cc.Length > 0 Then cc = Mid(cc, 1, cc.Length - 1)
                rwCC.Visible = IIf(cc.Length > 0, True, False)
            End If

            If EML.NumBcc > 0 Then
                attachCount += 1 ' count message having BCC
                For ctr As Integer = 0 To EML.NumBcc - 1
                    Dim addressLink As New HyperLink
                    addressLink.Text = HttpUtility.HtmlEncode(EML.GetBccName(ctr))
                    If addressLink.Text.Length = 0 Then addressLink.Text = HttpUtility.HtmlEncode(EML.GetBccAddr(ctr))
                    addressLink.NavigateUrl = "mailto:" & EML.GetBccAddr(ctr)
                    addressLink.Target = "_blank"
                    If ctr > 0 Then cellBCC.Controls.Add(New LiteralControl(";&nbsp;"))
                    cellBCC.Controls.Add(addressLink)
                    bcc &= EML.GetBccAddr(ctr) & ";"
                Next
                bcc = bcc.Trim()
                If bcc.Length > 0 Then bcc = Mid(bcc, 1, bcc.Length - 1)
                rwBCC.Visible = IIf(bcc.Length > 0, True, False)
            End If

            ' A missing body is stored as an empty string rather than left unset.
            If EML.HasPlainTextBody Then
                Message.ContentPlain = EML.GetPlainTextBody
            Else
                Message.ContentPlain = ""
            End If

            If EML.HasHtmlBody Then
                Message.ContentHTML = EML.GetHtmlBody
                ' Get inline attachments with cid first
                ' Get the inline attachments first because the
                ' associated cid may be referred within the HTML...
                If EML.NumRelatedItems > 0 Or EML.NumAttachments > 0 Then
                    Dim relid As String = ""
                    ' The first pass turns ordinary attachments that the HTML references by
                    ' Content-ID into related items. The attachment list below skips them by
                    ' filename through IsRelated.
                    For ctr As Integer = 0 To EML.NumAttachments - 1
                        ' Angle brackets are stripped from the Content-ID, so "<img1@x>" becomes
                        ' "img1@x".
                        relid = EML.GetAttachmentHeader(ctr, "Content-ID")
                        If Mid(relid, 1, 1) = "<" Then relid = Mid(relid, 2)
                        If Len(relid) > 0 AndAlso Mid(relid, Len(relid), 1) = ">" Then relid = Mid(relid, 1, Len(relid) - 1)

                        ' If the HTML has no "cid:" reference to this part, relid is cleared and
                        ' the block below does not run for it.
                        If InStr(1, Message.ContentHTML, "cid:" & relid) = 0 Then relid = ""

                        ' Content-Disposition: inline; filename="o1img1.jpg"
                        If relid.Length > 0 AndAlso (InStr(1, EML.GetAttachmentHeader(ctr, "Content-Disposition"), "inline;", CompareMethod.Text) > 0 _
                                Or EML.GetAttachmentHeader(ctr, "Content-Disposition").ToLower = "inline" _
                                Or relid.Length > 0) Then

                            ' The block runs for any part whose Content-ID appears as "cid:" in
                            ' the HTML. RelatedItems is 1-based: the count is raised first and the
                            ' array grown to that index, so slot 0 stays empty.
                            Message.NumRelatedItems += 1
                            ReDim Preserve Message.RelatedItems(Message.NumRelatedItems)
                            Message.RelatedItems(Message.NumRelatedItems).Name = EML.GetAttachmentFilename(ctr)
                            Message.RelatedItems(Message.NumRelatedItems).Content = EML.GetAttachmentData(ctr)
                            Message.RelatedItems(Message.NumRelatedItems).ContentType = EML.GetAttachmentContentType(ctr)
                            ' Each "cid:" reference is rewritten to the new index. For example,
                            ' the second matched part makes "cid:img1@x" read "content.ashx?id=2",
                            ' and the replacement ignores case.
                            Message.ContentHTML = Replace(Message.ContentHTML, "cid:" & relid, "content.ashx?id=" & Message.NumRelatedItems.ToString, , , CompareMethod.Text)
                        End If
                    Next

                    ' display "related" inline attachments
                    For ctr As Integer = 0 To EML.NumRelatedItems - 1
                        ' The second pass covers the MIME related parts. Its numbering continues
                        ' from the first pass, so both passes share one id sequence in
                        ' content.ashx links.
                        relid = EML.GetRelatedContentID(ctr)
                        If Mid(relid, 1, 1) = "<" Then relid = Mid(relid, 2)
                        If Len(relid) > 0 AndAlso Mid(relid, Len(relid), 1) = ">" Then relid = Mid(relid, 1, Len(relid) - 1)

                        If InStr(1, Message.ContentHTML, "cid:" & relid) = 0 Then relid = ""

                        If relid.Length > 0 Then
                            Message.NumRelatedItems += 1
                            ReDim Preserve Message.RelatedItems(Message.NumRelatedItems)
                            Message.RelatedItems(Message.NumRelatedItems).Name = EML.GetRelatedFilename(ctr)
                            Message.RelatedItems(Message.NumRelatedItems).Content = EML.GetRelatedData(ctr)
                            Message.RelatedItems(Message.NumRelatedItems).ContentType = EML.GetRelatedContentType(ctr)
                            Message.ContentHTML = Replace(Message.ContentHTML, "cid:" & relid, "content.ashx?id=" & Message.NumRelatedItems.ToString, , , CompareMethod.Text)
                        End If
                    Next
                End If
            Else
                Message.ContentHTML = ""
            End If

            ' Val reads the leading number of X-Priority. "1 (Highest)" gives 1 and shows the
            ' high-importance icon, and 5 shows the low one. A missing or other value shows
            ' neither icon.
            importance = CInt(Val(EML.GetHeaderField("X-Priority")))
            Select Case importance
                Case 1
                    imgImportance.Visible = True
                Case 5
                    imgLowImportance.Visible = True
            End Select

            rwDate.Visible = True
            rwErr.Visible = False
            ' The attachment row is hidden here and shown again only when at least one attachment
            ' row is added.
            rwAtt.Visible = False

            If EML.NumAttachments > 0 Then
                Dim contentDisp As String = ""

                Dim filename As String = ""
                Dim extension As String = ""
                Dim separatorPosition As Integer = 0
                Dim contentType As String = ""
                Dim matchedimage As String = ""
                Dim physicalApplicationPath As String = Server.MapPath("")
                Dim attachmentSize As Integer = 0

                For ctr As Integer = 0 To EML.NumAttachments - 1
                    filename = EML.GetAttachmentFilename(ctr)
                    ' Attachments are skipped if they are the "Internal Notes.txt" part or share a
                    ' name with a related item. Those whose Content-Disposition contains "inline;"
                    ' are also left out, though they are still counted by index.
                    If filename <> "Internal Notes.txt" And Not IsRelated(filename) Then
                        contentDisp = EML.GetAttachmentHeader(ctr, "Content-Disposition")
                        If InStr(1, contentDisp, "inline;", CompareMethod.Text) = 0 Then
                            attachCount += 1 ' count non-plain text or HTML body of message

                            Dim attRow As TableRow
                            Dim attCell As TableCell
                            Dim linkAttachment As HyperLink
                            Dim imgMain As Image

                            attRow = New TableRow
                            attCell = New TableCell
                            linkAttachment = New HyperLink
                            imgMain = New Image
                            attachmentSize = EML.GetAttachmentSize(ctr)

                            linkAttachment.Text = HttpUtility.HtmlEncode(filename) & " (" & Bytes(attachmentSize) & ")"
                            linkAttachment.CssClass = "attachment"
                            ' The link carries the same combined org and guid id plus ctr, so n is
                            ' the attachment's position in this message's attachment list.
                            linkAttachment.NavigateUrl = "viewmessageattachment.aspx?id=" & Message.OrgID & Message.Guid & "&n=" & ctr.ToString
                            linkAttachment.Target = "_blank"

                            contentType = EML.GetAttachmentContentType(ctr)
                            ' The extension is the text after the last dot, so "q1.report.pdf"
                            ' gives "pdf". A name with no dot gives an empty extension.
                            separatorPosition = InStrRev(filename, ".")
                            If separatorPosition > 0 Then
                                extension = Mid(filename, separatorPosition + 1)
                            Else
                                extension = ""
                            End If

                            ' Dir returns the first file in Images/FileTypes whose name is the
                            ' extension plus any suffix, such as "pdf.gif", or an empty string
                            ' when none exists.
                            matchedimage = Dir(physicalApplicationPath & "/Images/FileTypes/" & extension & ".*")
                            If matchedimage.Length > 0 Then
                                imgMain.ImageUrl = "Images/FileTypes/" & matchedimage
                            Else
                                'Example for common file types
                                imgMain.ImageUrl = "Images/FileTypes/Document.png"
                                ' The image test runs after the text test, so a content type
                                ' containing both words gets the image icon. Anything else keeps
                                ' Document.png.
                                If InStr(contentType, "text") > 0 Then imgMain.ImageUrl = "Images/FileTypes/txt.gif"
                                If InStr(contentType, "image") > 0 Then imgMain.ImageUrl = "Images/FileTypes/jpg.gif"
                            End If
                            If imgMain.ImageUrl.Length > 0 Then
                                Dim tableCellImg As New TableCell
                                tableCellImg.Controls.Add(imgMain)
                                ' Every row gets a 20-pixel icon cell so the link cells line up.
                                tableCellImg.Width = New Unit(20, UnitType.Pixel)
                                attRow.Cells.Add(tableCellImg)
                            Else
                                Dim tableCellImg As New TableCell
                                tableCellImg.Width = New Unit(20, UnitType.Pixel)
                                attRow.Cells.Add(tableCellImg)
                            End If

                            attCell.Controls.Add(linkAttachment)
                            attRow.Cells.Add(attCell)
                            TableAttachments.Rows.Add(attRow)
                            rwAtt.Visible = True
                        End If
                    End If
                Next
            End If

            ' The pane height is 80 plus 20 for each counted row, with at most 10 rows counted.
            ' For example, 3 rows give 140 and 12 rows are capped to give 280.
            If attachCount > 0 Then
                If attachCount > 10 Then attachCount = 10 ' MAKE SURE TO CHECK CSS FOR MAX THIS NUMBER
                topPane.Style.Add("height", CStr(80 + (20 * attachCount)))
            End If

            ' The message is stored again after the bodies and related items are filled. The
            ' session then holds the rewritten HTML together with the items its content.ashx ids
            ' point to.
            Session("Message") = Message
            ' The content frame is given only the Guid in its query string.
            ContentFrame.Attributes("src") = "viewmessagecontent.aspx?&id=" & Message.Guid

        Catch
            status = Err.Description
        End Try

        If status.Length > 0 Then
            rwErr.Visible = True
            lblError.Text = status
        End If
    End Sub

    ''' <summary>
    ''' Searches RelatedItems by exact filename, starting at index 1 to match how items are added.
    ''' Any exception gives False.
    ''' </summary>
    Private Function IsRelated(ByVal Filename As String) As Boolean
        Try
            Dim ctr As Integer = 0
            IsRelated = False
            For ctr = 1 To Message.NumRelatedItems
                If Message.RelatedItems(ctr).Name = Filename Then
                    IsRelated = True
                    Exit For
                End If
            Next
        Catch
            IsRelated = False
        End Try
    End Function

    ''' <summary>
    ''' Wraps GetHeaderField so that both a Nothing result and an exception give an empty string.
    ''' </summary>
    Private Function HeaderField(ByRef EML As Chilkat.Email, ByVal HeaderFieldName As String) As String
        Try
            HeaderField = EML.GetHeaderField(HeaderFieldName)
            If HeaderField Is Nothing Then HeaderField = ""
        Catch ex As Exception
            HeaderField = ""
        End Try
    End Function

    Private Function HasAccess(ByRef MSG As DataRow) As Boolean
        Dim ok As Boolean = True

        ' Perform any security that needs to be done later

        HasAccess = ok
    End Function

    ''' <summary>
    ''' With On Error Resume Next, any failure returns "". A missing key makes ToString fail before
    ''' the assignment, so GetQS keeps its empty value. A non-empty value is URL-decoded and then
    ''' HTML-encoded, so "a&amp;b" comes back as "a&amp;amp;b".
    ''' </summary>
    Private Function GetQS(ByVal Key As String) As String
        On Error Resume Next
        GetQS = ""
        If Request.QueryString.Keys.Count > 0 Then
            GetQS = Request.QueryString(Key).ToString
            If GetQS Is Nothing Then GetQS = ""
            If GetQS.Length > 0 Then
                GetQS = HttpUtility.UrlDecode(GetQS)
                GetQS = Web.HttpUtility.HtmlEncode(GetQS)
            End If
        End If
    End Function

    ''' <summary>
    ''' Formats a byte count in one of three ranges. Above 1,000,000 it gives megabytes with two
    ''' decimals, so 2,500,000 becomes "2.50MB". Above 10,000 it gives whole kilobytes through CLng,
    ''' so 15,600 becomes "16KB" and 12,500 becomes "12KB" because halves round to even. Anything
    ''' else is shown in bytes, for example "10000 B".
    ''' </summary>
    Private Function Bytes(ByVal TBytes As Integer) As String
        Dim retval As String = ""
        On Error GoTo ErrorHandler

        ' Zero or a negative count returns an empty string. An error before the final assignment
        ' returns Nothing.
        If TBytes > 0 Then
            If TBytes > 1000000 Then
                retval = Format(TBytes / 1000000, "#####.00")
                retval = retval & "MB"
            ElseIf TBytes > 10000 Then
                Dim KB As Long = CLng(TBytes / 1000)
                retval = Format(KB, "###")
                retval = retval & "KB"
            Else
                retval = TBytes & " B"
            End If
        End If

        Bytes = retval
        Exit Function
ErrorHandler:
    End Function

    Private Function TestText() As String

        Return "<p>To Sherlock Holmes she is always <i>the</i> woman. I have seldom heard him mention her under any other name. In his eyes she eclipses and predominates the whole of her sex. It was not that he felt any emotion akin to love for Irene Adler. All emotions, and that one particularly, were abhorrent to his cold, precise but admirably balanced mind. He was, I take it, the most perfect reasoning and observing machine that the world has seen, but as a lover he would have placed himself in a false position. He never spoke of the softer passions, save with a gibe and a sneer. They were admirable things for the observer&#8212;excellent for drawing the veil from men&#8217;s motives and actions. But for the trained reasoner to admit such intrusions into his own delicate and finely adjusted temperament was to introduce a distracting factor which might throw a doubt upon all his mental results. Grit in a sensitive instrument, or a crack in one of his own high-power lenses, would not be more disturbing than a strong emotion in a nature such as his. And yet there was but one woman to him, and that woman was the late Irene Adler, of dubious and questionable memory.</p>"

    End Function

End Class
