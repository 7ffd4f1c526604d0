Partial Class getmessage
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Set by Page_PreInit from the query string; they keep these defaults when a key is missing or
    ''' unreadable.
    ''' </summary>
    Private UserName As String = ""
    Private Password As String = ""
    Private FolderID As String = ""
    Private RecordNo As Integer = 0

    Private Preview As Boolean = False

    Protected Sub Page_PreInit(ByVal sender As Object, ByVal e As EventArgs) Handles Me.PreInit
        ' A failing line is skipped, so a bad value leaves its field at the default rather than
        ' stopping the page.
        On Error Resume Next

        UserName = GetQS("username")
        Password = GetQS("password")
        FolderID = GetQS("folderid")
        ' Val turns a missing or non-numeric record number into 0, which GetMessage refuses.
        RecordNo = Val(GetQS("recordno"))

        Dim Yn As String = GetQS("preview")
        If Yn.Length > 0 Then
            ' Only the first character is checked, case-insensitively; "yes" and "Y" both enable
            ' preview.
            If Mid(Yn, 1, 1).ToLower = "y" Then
                Preview = True
            End If
        End If

        Response.ContentType = "text/plain"
        ' Errors and messages go out the same way, as text/plain, and only the "Error:" prefix
        ' tells them apart.
        Response.Write(GetMessage(UserName, Password, FolderID, RecordNo))
        Response.End()

    End Sub

    ''' <summary>
    ''' Returns MIME text or an "Error:" string. The checks run in order, the first failure decides
    ''' the reply, and any exception is turned into "Error:" plus its description.
    ''' </summary>
    Public Function GetMessage(ByVal UserName As String, ByVal Password As String, ByVal FolderID As String, ByVal RecordNo As Integer) As String
        Try
            If SharedGlobals.InitSettings() = True Then

                If RecordNo = 0 Then Return "Error:No record number"
                If FolderID.Length = 0 Then Return "Error:No folderid"
                If UserName.Length = 0 Then Return "Error:No username"

                Dim User As clsUser = SharedGlobals.MetaGetUser(UserName, Password)
                If User Is Nothing Then Return "Error:Access Denied"

                Dim Row As DataRow = SharedGlobals.GetMessageStoreDataRow("SELECT * FROM MessageStore WHERE RecordNo=" & RecordNo.ToString)
                If Row Is Nothing Then
                    Return "Error:Message does not exist"
                End If

                ' Access needs an exact match between the trimmed stored organization and the
                ' user's; there is no other way through.
                If Row.Item("OrganizationID").ToString.Trim <> User.OrganizationID Then
                    Return "Error:Invalid Organization ID"
                End If

                Dim Headers As String
                Dim Email As New Chilkat.Email
                Dim TriggerError As String = ""
                Dim ProcessedDate As Date = Row.Item("ProcessedDate")
                Dim UTF8 As New System.Text.UTF8Encoding

                If Row.Item("HasFullBody") = True Then
                    Headers = Row.Item("Headers")
                    ' The headers are made to end in a line feed so that the next vbCrLf gives the
                    ' blank line before the body. Empty headers make Asc fail, and Catch returns
                    ' an error.
                    If Asc(Mid(Headers, Headers.Length, 1)) <> 10 Then Headers = Headers & vbCrLf
                    Email.SetFromMimeText(Headers & vbCrLf & Row.Item("Body"))
                Else
                    Headers = "From: " & Row.Item("FromAddress") & vbCrLf
                    Headers = Headers & "To: " & Row.Item("ToAddress") & vbCrLf
                    Headers = Headers & "Subject: " & Row.Item("Subject") & vbCrLf
                    Headers = Headers & "Date: " & Format(Row.Item("MessageDate"), "dd MMM yyyy HH:mm:ss") & vbCrLf
                    Email.SetFromMimeText(Headers & vbCrLf & "Full body text not stored in Message Store.")
                End If

                'Add log information
                Email.AddHeaderField("Email2DB-ProcessedDate", Format(ProcessedDate, "yyyy-MM-dd HH:mm:ss"))
                Email.AddHeaderField("Email2DB-TriggerMatch", IIf(Row.Item("TriggerMatch") = True, "Y", "N"))
                Email.AddHeaderField("Email2DB-TriggerSuccess", IIf(Row.Item("TriggerSuccess") = True, "Y", "N"))

                If Preview = False Then
                    ' The process log is attached only when preview is off.
                    Email.AddDataAttachment2("Email2DBProcessLog.log", UTF8.GetBytes(SharedGlobals.GetMessageLogs(Row.Item("UID"))), "text/plain")
                End If

                ' A null column gives "" from ToString, so no TriggerError header is added.
                TriggerError = Row.Item("TriggerError").ToString
                If TriggerError Is Nothing Then TriggerError = ""
                If TriggerError.Length > 0 Then
                    Email.AddHeaderField("Email2DB-TriggerError", TriggerError)
                End If

                'Remove extraneous headers
                Email.RemoveHeaderField("X-Mailer")
                Email.RemoveHeaderField("X-MimeOLE")

                ' In preview, attachment names and sizes move into one header and the attachments
                ' themselves are dropped.
                If Preview = True AndAlso Email.NumAttachments > 0 Then
                    Dim i As Integer
                    Dim Attachments As String = ""
                    For i = 0 To Email.NumAttachments - 1
                        Attachments = Attachments & Email.GetAttachmentFilename(i) & " (" & FormatFileSize(Email.GetAttachmentSize(i)) & "), "
                    Next
                    Email.DropAttachments()
                    Email.DropRelatedItems()
                    ' Cuts the final ", " from the list.
                    Attachments = Mid(Attachments, 1, Attachments.Length - 2)
                    Email.AddHeaderField("Email2DB-Attachments", Attachments)
                End If

                Return Email.GetMime

            Else
                Return "Error:Not Configured"
            End If

        Catch
            Return "Error:" & Err.Description

        End Try
    End Function

    ''' <summary>
    ''' Reads only the query string, so posted form values are ignored. A missing key makes ToString
    ''' fail on Nothing; Resume Next skips that line and "" is returned.
    ''' </summary>
    Private Function GetQS(ByVal Key As String) As String
        On Error Resume Next
        Dim Value As String = ""

        If Request.QueryString.Keys.Count > 0 Then
            Value = Request.QueryString.Item(Key).ToString
            If Value Is Nothing Then Value = ""
        End If

        Return Value

    End Function

    ''' <summary>
    ''' Thresholds are strict: 1024 bytes gives "1024Bytes" and 2048 gives "2K". Str's leading space
    ''' is trimmed, and any error gives "".
    ''' </summary>
    Function FormatFileSize(ByVal FileSize As Long) As String
        On Error GoTo ErrorOut

        Dim Result As String, FileSizeK As Single

        If FileSize > 1048576 Then
            FileSizeK = FileSize / 1048576
            Result = Format(FileSizeK, "###.00") & "Mb"
        ElseIf FileSize > 1024 Then
            FileSizeK = FileSize / 1024
            Result = Format(FileSizeK, "###") & "K"
        Else
            Result = Str(FileSize) & "Bytes"
        End If

        FormatFileSize = Trim(Result)

        Exit Function

ErrorOut:
        FormatFileSize = ""
    End Function

End Class
