Imports System.Web

Public Partial Class viewmessageattachment
    Inherits System.Web.UI.Page

    Private Guid As String = ""
    Private OrgID As String = ""
    Private AttachmentNo As Integer = 0

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The id joins a ten-character organization ID with the message GUID. For an id of 46
        ' characters, OrgID takes characters 1–10 and Guid takes characters 11–46.
        ID = GetQS("id")
        If ID.Length > 0 Then
            OrgID = Mid(ID, 1, 10)
            Guid = Mid(ID, 11)
            ' Val yields 0 for a missing or non-numeric n, so such a request asks for attachment
            ' 0.
            AttachmentNo = Val(GetQS("n"))
            SaveAttachment()
        End If

    End Sub

    Private Sub SaveAttachment()
        Try
            Dim ExtPos As Integer
            Dim Extension As String

            ' Get attachment mime
            Dim Email As New Chilkat.Email
            ' The stored message MIME is parsed whole so the attachment can be taken out by its
            ' position.
            Dim Mime As String = SharedGlobals.GetMessageMime(Guid, OrgID)

            Email.SetFromMimeText(Mime)

            If Email.NumAttachments > 0 Then
                Dim Filename As String = Email.GetAttachmentFilename(AttachmentNo)
                Dim AttachmentData() As Byte = Email.GetAttachmentData(AttachmentNo)

                ' Get extension
                Extension = ""
                ExtPos = 0
                ' Takes the text after the last dot, so "report.Final.PDF" gives "pdf". A name
                ' without a dot leaves the extension empty.
                ExtPos = InStrRev(Filename, ".")
                If ExtPos > 0 Then
                    Extension = Mid(Filename, ExtPos + 1).ToLower
                End If

                ' Set the header response to a custom content / attachment
                Response.Clear()
                ' Quotes in the filename are backslash-escaped so they cannot end the quoted
                ' filename parameter early.
                Response.AddHeader("Content-Disposition", "attachment; filename=""" & Replace(Filename, """", "\""") & """")
                Response.AddHeader("Content-Length", AttachmentData.Length.ToString)
                Response.ContentType = GetMIMEType(Extension)
                Response.BinaryWrite(AttachmentData)
                Response.End()
            Else
                lblError.Text = "No attachment in mime"
            End If

        Catch ex As Exception
            lblError.Text = "Error: " & Err.Description
        End Try

    End Sub

    ''' <summary>
    ''' Scans the registry's MIME database, where each subkey is named after a content type and
    ''' holds an Extension value. The first subkey whose extension matches, ignoring case, wins. No
    ''' match, or any registry error, gives application/octet-stream.
    ''' </summary>
    Function GetMIMEType(ByVal Ext As String) As String
        Try
            Dim key As Microsoft.Win32.RegistryKey
            Dim Reg As Microsoft.Win32.RegistryKey
            Dim permission As New System.Security.Permissions.RegistryPermission(System.Security.Permissions.RegistryPermissionAccess.Read, "\\" & _
                                                                    "HKEY_CLASSES_ROOT")

            key = Microsoft.Win32.Registry.ClassesRoot
            Reg = key.OpenSubKey("MIME\Database\Content Type")
            Dim Result As String = "application/octet-stream"
            ' Registry extensions carry a leading dot, so "pdf" is compared as ".pdf".
            Ext = "." & Ext.ToLower

            Dim subKey As Microsoft.Win32.RegistryKey
            For Each keyname As String In Reg.GetSubKeyNames
                subKey = key.OpenSubKey("MIME\Database\Content Type\" & keyname)

                If LCase(subKey.GetValue("Extension")) = Ext Then
                    Result = keyname
                    subKey.Close()
                    Exit For
                End If
                subKey.Close()
            Next
            Reg.Close()

            Return Result
        Catch
            Return "application/octet-stream"
        End Try
    End Function

    Private Function GetQS(ByVal Key As String) As String
        On Error Resume Next

        Dim Value As String = ""

        If Request.QueryString.Keys.Count > 0 Then
            Value = CStr(Request.QueryString.Item(Key))
            If Value Is Nothing Then Value = ""
            ' Values are URL-decoded and then HTML-encoded, so characters such as & or < come back
            ' as entities.
            If Value.Length > 0 Then
                Value = HttpUtility.UrlDecode(Value)
                Value = HttpUtility.HtmlEncode(Value)
            End If
        End If

        Return Value
    End Function

End Class
