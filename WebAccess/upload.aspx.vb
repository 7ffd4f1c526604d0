Imports System.IO
Imports System.Web

Public Class upload
    Inherits System.Web.UI.Page

    Protected WithEvents divContent As System.Web.UI.HtmlControls.HtmlGenericControl

    ''' <summary>
    ''' Each is filled from the posted form or query string at the start of each load, and stays
    ''' empty when the request lacks that key.
    ''' </summary>
    Private UserName As String = ""
    Private Password As String = ""
    Private Folder As String = ""

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try

            ' Settings are initialized before the user lookup; when this reports failure, nothing
            ' is read from the request.
            If SharedGlobals.InitSettings() = True Then
                UserName = GetQS("username")
                Password = GetQS("password")
                Folder = GetQS("folder")

                ' A Nothing result means the credentials were not accepted, and no file is
                ' written.
                Dim User As clsUser = SharedGlobals.MetaGetUser(UserName, Password)

                If User IsNot Nothing Then
                    Dim DocumentRoot As String = User.DocumentRoot
                    Dim hpcList As HttpFileCollection = Request.Files
                    Dim i As Integer

                    Dim sHTML As String = ""

                    sHTML = "<p>Uploaded Files</p><ol>"

                    ' Folder is appended exactly as given, so any separator between it and the
                    ' root has to come from one of them; the step below only ensures a trailing
                    ' backslash.
                    If Folder.Length > 0 Then
                        DocumentRoot &= Folder
                    End If

                    If Mid(DocumentRoot, DocumentRoot.Length, 1) <> "\" Then
                        DocumentRoot &= "\"
                    End If

                    For i = 0 To hpcList.Count - 1
                        'Get a reference to PostedFile object
                        Dim hpf As HttpPostedFile = hpcList(i)

                        'Get a reference to InputStream object
                        Dim strmPosted As Stream = hpf.InputStream

                        'Allocate space for file in our local buffer
                        Dim btBuffer(hpf.ContentLength) As [Byte]

                        'Read file into our local buffer
                        strmPosted.Read(btBuffer, 0, hpf.ContentLength)

                        'Save file to new file
                        Dim SavePath As String = Path.GetFullPath(DocumentRoot & Mid(hpf.FileName, InStrRev(hpf.FileName, "\") + 1))
                        ' The check compares against the user's own root, not the folder-extended
                        ' one, so a Folder value may pick any subfolder but must not lead outside
                        ' that root.
                        If Not IsUnderRoot(User.DocumentRoot, SavePath) Then
                            Throw New UnauthorizedAccessException("Access Denied")
                        End If
                        hpf.SaveAs(SavePath)

                        'Output information about uploaded file
                        sHTML &= "<li>" & HttpUtility.HtmlEncode(Folder & hpf.FileName) & ": " & hpf.ContentLength.ToString & " bytes</li>"

                    Next i

                    sHTML &= "</ol>"

                    divContent.InnerHtml = sHTML
                Else
                    divContent.InnerHtml = "<p>Error: Access Denied</p>"
                End If
            Else
                divContent.InnerHtml = "<p>Error: Initializing</p>"
            End If
        Catch
            ' Any error, including the access-denied exception above, ends the loop; files saved
            ' before it stay on disk while the page shows only the error text.
            divContent.InnerHtml = "<p>Error: " & HttpUtility.HtmlEncode(Err.Description) & "</p>"
        End Try
    End Sub

    ''' <summary>
    ''' A separator is added to the root before the prefix test so that, for a root of C:\Docs,
    ''' C:\Docs\a.txt passes but C:\DocsOld\a.txt does not; case is ignored.
    ''' </summary>
    Private Shared Function IsUnderRoot(ByVal RootPath As String, ByVal TargetPath As String) As Boolean
        Dim root As String = Path.GetFullPath(RootPath)
        If Not root.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
            root &= Path.DirectorySeparatorChar
        End If
        Return Path.GetFullPath(TargetPath).StartsWith(root, StringComparison.OrdinalIgnoreCase)
    End Function

    Private Function GetQS(ByVal Key As String) As String
        On Error Resume Next

        GetQS = ""

        ' A posted form value comes first, so a client can keep the credentials out of the URL.
        If Request.Form.Keys.Count > 0 Or Request.QueryString.Keys.Count > 0 Then
            ' When neither collection holds the key, ToString raises an error that On Error Resume
            ' Next skips, leaving the empty string set above.
            GetQS = If(Request.Form.Item(Key), Request.QueryString.Item(Key)).ToString
            If GetQS Is Nothing Then GetQS = ""
        End If
    End Function
End Class
