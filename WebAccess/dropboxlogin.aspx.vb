Imports System.Web

Public Class dropboxlogin
    Inherits System.Web.UI.Page

    Private UserName As String = ""
    Private Password As String = ""

    ''' <summary>
    ''' Runs at PreInit and ends the response itself, so the page's own markup is never rendered.
    ''' Clients receive either the settings XML or a plain-text string beginning "Error:".
    ''' </summary>
    Protected Sub Page_PreInit(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreInit
        On Error Resume Next

        Dim Xml As String = ""

        UserName = GetQS("username")
        Password = GetQS("password")

        ' Get settings
        Xml = GetSettings(UserName, Password)

        ' The "Error:" prefix from GetSettings is the only failure signal, so it selects
        ' text/plain; any other result is sent as XML.
        If Mid(Xml, 1, 6) = "Error:" Then
            Response.ContentType = "text/plain"
        Else
            Response.ContentType = "text/xml"
        End If

        Response.Write(Xml)
        Response.End()
    End Sub

    Private Function GetSettings(ByVal UserName As String, ByVal Password As String) As String
        Try

            ' Settings must initialise before a user can be looked up. A user name and password
            ' that match no user yield Nothing and the access-denied string.
            If SharedGlobals.InitSettings Then
                Dim User As clsUser = SharedGlobals.MetaGetUser(UserName, Password)

                If User Is Nothing Then
                    Return "Error:Access Denied"
                End If

                ' Generate Xml
                Dim xml As New clsXML
                ' Builds an Email2DB root holding a Licence section, with the registration details
                ' plus the user's organization and email. The organization's accounts XML is then
                ' appended unchanged.
                xml.XMLSectionStart("Email2DB")

                xml.XMLSectionStart("Licence")
                xml.Append(SharedGlobals.RegisteredUser, "RegisteredUser")
                xml.Append(SharedGlobals.RegisteredSerial, "RegisteredSerial")
                xml.Append(User.OrganizationID, "OrganizationID")
                xml.Append(User.OrganizationName, "OrganizationName")
                xml.Append(User.Email, "Email")
                xml.XMLSectionEnd("Licence")

                xml.AppendXML(SharedGlobals.MetaGetAccountsXML(User.OrganizationID), "")
                xml.XMLSectionEnd("Email2DB")

                Return xml.GetXML

            Else
                Return "Error:Not Configured"
            End If

        Catch ex As Exception
            Return "Error:" & Err.Description
        End Try
    End Function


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


End Class
