Imports System.Web

''' <summary>
''' The page answers in PreInit and ends the response there, so only the text from GetMessage is
''' sent and no page markup follows. That text is either the message as MIME or a string that begins
''' with "Error:".
''' </summary>
Public Class getmessage
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' These fields are set by Page_PreInit from the request and keep these defaults when a value
    ''' is missing.
    ''' </summary>
    Private UserName As String = ""
    Private Password As String = ""
    Private FolderID As String = ""
    Private RecordNo As Integer = 0
    Private Preview As Boolean = False

    Protected Sub Page_PreInit(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreInit
        ' With Resume Next, a failing line here is skipped and the fields it would set keep their
        ' defaults.
        On Error Resume Next

        ' Get request variables
        UserName = GetQS("username")
        Password = GetQS("password")
        FolderID = GetQS("folderid")
        ' Val gives 0 for a missing or non-numeric value, and GetMessage rejects 0. Leading digits
        ' still count: "12abc" gives 12.
        RecordNo = Val(GetQS("recordno"))

        Dim Yn As String = GetQS("preview")
        If Yn.Length > 0 Then
            ' Only the first letter is tested, case-insensitively, so "yes", "Y" and "y1" all turn
            ' preview on; anything else leaves it off.
            If Mid(Yn, 1, 1).ToLower = "y" Then
                Preview = True
            End If
        End If

        ' Message
        Response.ContentType = "text/plain"
        ' Error strings are written with the same text/plain content type as a real message, so
        ' callers must check for the "Error:" prefix.
        Response.Write(GetMessage(UserName, Password, FolderID, RecordNo))
        ' Ending the response here stops the page before its normal rendering can add anything
        ' after the message.
        Response.End()
    End Sub

    ''' <summary>
    ''' The checks run in this order: settings, record number, folder id, user name, credentials,
    ''' row lookup, and finally organization or admin rights. The first check that fails supplies
    ''' the error text. Every exception becomes an "Error:" string in Catch.
    ''' </summary>
    Public Function GetMessage(ByVal UserName As String, ByVal Password As String, ByVal FolderID As String, ByVal RecordNo As Integer) As String
        Try
            If SharedGlobals.InitSettings Then
                Dim MessageDetail As String = ""
                Dim BlobFileName As String = ""
                Dim BlobURL As String = ""
                Dim MessageDR As DataRow
                Dim User As clsUser
                Dim Url As String = Request.Url.AbsoluteUri

                ' A RecordNo of 0 covers both a missing value and a non-numeric one, because of
                ' Val in PreInit.
                If RecordNo = 0 Then
                    Return "Error:No record number"
                ElseIf FolderID.Length = 0 Then
                    Return "Error:No folderid"
                End If

                If UserName.Length = 0 Then
                    Return "Error:No username"
                End If

                User = SharedGlobals.MetaGetUser(UserName, Password)

                ' Nothing from MetaGetUser means the name and password were not accepted.
                If User Is Nothing Then
                    Return "Error:Access Denied"
                End If

                ' Get Message
                MessageDR = SharedGlobals.GetMessageStoreDataRow("SELECT * FROM MessageStore WHERE RecordNo=" & RecordNo.ToString)

                If MessageDR Is Nothing Then
                    Return "Error:Message does not exist"
                End If

                ' Check OrgID and permissions
                If MessageDR.Item("OrganizationID").ToString.Trim = User.OrganizationID Or User.Admin = True Then
                    ' This branch is reached when the stored organization, trimmed, equals the
                    ' user's organization, or when the user is an admin, whatever the row's
                    ' organization.
                    Dim Email As New Chilkat.Email
                    Dim TriggerError As String = ""
                    Dim TriggerSuccess As String = ""
                    ' A null ProcessedDate cannot convert to Date, so it lands in Catch and comes
                    ' back as an "Error:" string.
                    Dim ProcessedDate As Date = MessageDR.Item("ProcessedDate")
                    Dim UTF8 As New System.Text.UTF8Encoding

                    If MessageDR.Item("HasFullBody") = True Then
                        MessageDetail = MessageDR.Item("Headers")
                        ' The headers must end in a line feed so that the vbCrLf added next forms
                        ' the blank line that separates the headers from the body. With empty
                        ' headers, Asc("") throws and the Catch returns an error.
                        If Asc(Mid(MessageDetail, MessageDetail.Length, 1)) <> 10 Then
                            MessageDetail = MessageDetail & vbCrLf
                        End If

                        Email.SetFromMimeText(MessageDetail & vbCrLf & MessageDR.Item("Body"))
                        BlobFileName = Email.GetHeaderField("Email2DBBlobName")
                        BlobURL = Email.GetHeaderField("Email2DBBlobURL")

                        ' AndAlso stops a Nothing blob name before its Length is read. Both names
                        ' must be non-empty to try the blob.
                        If BlobFileName IsNot Nothing AndAlso (BlobFileName.Length > 0 And BlobURL.Length > 0) Then
                            Dim Blob As String = SharedGlobals.GetMessageBlob(Email, BlobFileName, BlobURL)
                            ' A non-empty blob is returned as is, without the Email2DB headers or
                            ' log added below. An empty blob falls through to the stored message.
                            If Blob.Length > 0 Then
                                Return Blob
                            End If
                        End If
                    Else
                        ' Without a stored body, a header-only message is built from the row's
                        ' columns, with the date in dd MMM yyyy HH:mm:ss form.
                        MessageDetail = "From: " & MessageDR.Item("FromAddress") & vbCrLf & _
                            "To: " & MessageDR.Item("ToAddress") & vbCrLf & _
                            "Subject: " & MessageDR.Item("Subject") & vbCrLf & _
                            "Date: " & Format(MessageDR.Item("MessageDate"), "dd MMM yyyy HH:mm:ss") & vbCrLf

                        Email.SetFromMimeText(MessageDetail & vbCrLf & "Full body text not stored in Message Store.")
                    End If

                    Email.AddHeaderField("Email2DB-ProcessedDate", Format(ProcessedDate, "yyyy-MM-dd HH:mm:ss"))
                    Email.AddHeaderField("Email2DB-TriggerMatch", IIf(MessageDR.Item("TriggerMatch") = True, "Y", "N"))
                    Email.AddHeaderField("Email2DB-TriggerSuccess", IIf(MessageDR.Item("TriggerSuccess") = True, "Y", "N"))

                    If Preview = False Then
                        ' The log attachment is added only for a full fetch. Preview mode skips
                        ' it, so the log never appears in the preview attachment list.
                        Email.AddDataAttachment2("Email2DBProcessLog.log", UTF8.GetBytes(SharedGlobals.GetMessageLogs(MessageDR.Item("UID"))), "text/plain")
                    End If

                    ' ToString on a null column gives "", so a null TriggerError adds no header.
                    TriggerError = MessageDR.Item("TriggerError").ToString
                    If TriggerError Is Nothing Then TriggerError = ""

                    Dim Guid As String = MessageDR.Item("Guid").ToString
                    If Guid Is Nothing Then Guid = ""

                    If TriggerError.Length > 0 Then
                        Email.AddHeaderField("Email2DB-TriggerError", TriggerError)
                    End If

                    If Guid.Length > 0 Then
                        ' Searching back from Length - 1 skips a slash in the last position and
                        ' finds the one before the page name. A URL ending in /app/getmessage.aspx
                        ' becomes one ending in /app/viewmessage.aspx.
                        Dim i As Integer = InStrRev(Url, "/", Url.Length - 1)
                        If i > 0 Then
                            Url = Mid(Url, 1, i - 1) & "/viewmessage.aspx"
                        End If
                        ' The id is the organization ID directly followed by the Guid, with no
                        ' separator.
                        Email.AddHeaderField("Email2DB-URL", Url & "?id=" & MessageDR.Item("OrganizationID") & Guid)
                    End If

                    Email.RemoveHeaderField("X-Mailer")
                    Email.RemoveHeaderField("X-MimeOLE")

                    ' Preview lists the attachments in a header and then drops them, along with
                    ' related items, so only names and sizes are sent.
                    If Preview Then
                        If Email.NumAttachments > 0 Then
                            Dim i As Integer
                            Dim Attachments As String
                            Attachments = ""

                            For i = 0 To Email.NumAttachments - 1
                                Attachments = Attachments & Email.GetAttachmentFilename(i) & " (" & FormatFileSize(Email.GetAttachmentSize(i)) & "), "
                            Next

                            Email.DropAttachments()
                            Email.DropRelatedItems()
                            ' This removes the trailing ", ": "a.pdf (12K), b.txt (300Bytes), "
                            ' becomes "a.pdf (12K), b.txt (300Bytes)".
                            Attachments = Mid(Attachments, 1, Attachments.Length - 2)
                            Email.AddHeaderField("Email2DB-Attachments", Attachments)
                        End If
                    End If

                    Return Email.GetMime()
                Else
                    Return "Error:Invalid Organization ID"
                End If
            Else
                Return "Error:Not Configured"
            End If
        Catch
            ' Any exception becomes "Error:" plus its description, the same prefix the check
            ' failures use.
            Return "Error:" & Err.Description
        End Try

    End Function


    ''' <summary>
    ''' Returns "" when the key is in neither collection, or when the request has no form or query
    ''' keys at all. If() picks the form value whenever it is not Nothing.
    ''' </summary>
    Private Function GetQS(ByVal Key As String) As String
        On Error Resume Next

        Dim Value As String = ""

        ' A posted form value comes first, so a client can keep the credentials out of the URL.
        If Request.Form.Keys.Count > 0 Or Request.QueryString.Keys.Count > 0 Then
            Value = CStr(If(Request.Form.Item(Key), Request.QueryString.Item(Key)))
            If Value Is Nothing Then Value = ""
        End If

        Return Value
    End Function


    ''' <summary>
    ''' The limits are strict: 1024 gives "1024Bytes" and 1048576 gives "1024K", while 1572864 gives
    ''' "1.50Mb". Any error returns "".
    ''' </summary>
    Function FormatFileSize(ByVal FileSize As Int64) As String
        On Error GoTo ErrorOut
        Dim Result As String
        Dim FileSizeK As Single

        If FileSize > 1024 * 1024 Then
            FileSizeK = FileSize / (1024 * 1024)
            Result = Format(FileSizeK, "###.00") & "Mb"
        ElseIf FileSize > 1024 Then
            FileSizeK = FileSize / 1024
            Result = Format(FileSizeK, "###") & "K"
        Else
            ' Str puts a leading space before a non-negative number, for example " 300Bytes", and
            ' the Trim below removes it.
            Result = Str(FileSize) & "Bytes"
        End If

        FormatFileSize = Trim(Result)
        Exit Function
ErrorOut:
        FormatFileSize = ""
    End Function

End Class
