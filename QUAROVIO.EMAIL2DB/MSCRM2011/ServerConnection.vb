Imports System.Net
Imports System.ServiceModel.Description

''' <summary>
''' The connection settings that Login hands to OrganizationServiceProxy.
''' </summary>
Public Class ServerConnection
    Public Class Configuration
        Public OrganizationUri As Uri
        Public HomeRealmUri As Uri
        Public Credentials As ClientCredentials
        Public DeviceCredentials As ClientCredentials
    End Class

    ''' <summary>
    ''' The organization service of Organization under Url (Url itself when its host name begins
    ''' with the organization, as in org.crm.example); Windows credentials domain\user when a
    ''' domain is given, else user name and password.
    ''' </summary>
    Public Function GetServerConfiguration(ByVal Url As String, ByVal Username As String, ByVal Password As String, ByVal Domain As String, ByVal Organization As String) As Configuration
        Dim Config As New Configuration
        Dim Address As String = Url.TrimEnd("/"c) & "/" & Organization
        If New Uri(Url).Host.StartsWith(Organization & ".", StringComparison.OrdinalIgnoreCase) Then Address = Url.TrimEnd("/"c)
        Config.OrganizationUri = New Uri(Address & "/XRMServices/2011/Organization.svc")
        Config.Credentials = New ClientCredentials
        If Domain.Length > 0 Then
            Config.Credentials.Windows.ClientCredential = New NetworkCredential(Username, Password, Domain)
        Else
            Config.Credentials.UserName.UserName = Username
            Config.Credentials.UserName.Password = Password
        End If
        Return Config
    End Function
End Class
