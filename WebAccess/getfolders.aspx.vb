Imports System.Web

Public Class getfolders
    Inherits System.Web.UI.Page

    Private Username As String
    Private Password As String

    ''' <summary>
    ''' Uses the same credential handling as the Dropbox settings page, but the result is always
    ''' labelled text/xml, including the plain "Error:" strings.
    ''' </summary>
    Protected Sub Page_PreInit(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreInit
        On Error Resume Next

        ' Get request variables
        Username = GetQS("username")
        Password = GetQS("password")

        Response.ContentType = "text/xml"
        Response.Write(GetFoldersXML(Username, Password))
        Response.End()

    End Sub

    ''' <summary>
    ''' Returns the folder XML for the user matched by the credentials. It returns an "Error:"
    ''' string when settings fail to initialise, when no user matches, or when an exception is
    ''' raised.
    ''' </summary>
    Function GetFoldersXML(ByVal UserName As String, ByVal Password As String) As String
        Try
            If SharedGlobals.InitSettings Then
                Dim User As clsUser = SharedGlobals.MetaGetUser(UserName, Password)

                If User Is Nothing Then
                    Return "Error:Access Denied"
                End If

                ' Generate account info Xml
                Return SharedGlobals.MetaGetFoldersXML(User)
            Else
                Return "Error:Could not init"
            End If
        Catch
            Return "Error:" & Err.Description
        End Try
    End Function


    Private Function GetQS(ByVal Key As String) As String
        On Error Resume Next

        Dim Value As String = ""

        ' A posted form value comes first, so a client can keep the credentials out of the URL.
        If Request.Form.Keys.Count > 0 Or Request.QueryString.Keys.Count > 0 Then
            ' If() returns the form value unless it is Nothing, then falls back to the query
            ' string; when both lack the key the value becomes "".
            Value = CStr(If(Request.Form.Item(Key), Request.QueryString.Item(Key)))
            If Value Is Nothing Then Value = ""
        End If

        Return Value
    End Function


End Class
