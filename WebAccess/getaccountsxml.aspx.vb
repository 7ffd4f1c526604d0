''' <summary>
''' Returns an organization's accounts as XML for a caller who supplies a username and password,
''' taken from posted form fields or the query string. PreInit reads the credentials, GetAccountsXML
''' checks them against the shared settings and user lookup, and the page writes the result as
''' text/xml before ending the response. Failures come back as plain "Error:" strings with the same
''' content type.
''' </summary>
Public Class getaccountsxml
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Private Username As String
    Private Password As String

    Protected Sub Page_PreInit(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreInit
        On Error Resume Next

        Username = GetQS("username")
        Password = GetQS("password")

        Response.ContentType = "text/xml"
        Response.Write(GetAccountsXML(Username, Password))
        Response.End()
    End Sub

    Public Function GetAccountsXML(ByVal UserName As String, ByVal Password As String) As String
        Try
            If SharedGlobals.InitSettings() Then
                Dim User As clsUser = SharedGlobals.MetaGetUser(UserName, Password)
                If User Is Nothing Then Return "Error:Access Denied"

                ' The accounts are chosen by the matched user's organization, not by the user
                ' alone.
                Return SharedGlobals.MetaGetAccountsXML(User.OrganizationID)
            Else
                Return "Error:Could not init"
            End If
        Catch
            Return "Error:" & Err.Description
        End Try
    End Function

    Private Function GetQS(ByVal Key As String) As String
        On Error Resume Next

        GetQS = ""
        ' A posted form value comes first, so a client can keep the credentials out of the URL.
        If Request.Form.Keys.Count > 0 Or Request.QueryString.Keys.Count > 0 Then
            ' When neither source has the key, ToString on Nothing raises an error that On Error
            ' Resume Next skips, so GetQS keeps its empty default.
            GetQS = If(Request.Form(Key), Request.QueryString(Key)).ToString
            If GetQS Is Nothing Then GetQS = ""
        End If
    End Function
End Class
