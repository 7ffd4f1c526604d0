''' <summary>
''' Holds one organization's account details and message limits and converts them to and from XML
''' through clsXML. A new instance starts with a fresh ID and the current time, which the XML setter
''' overwrites with loaded values.
''' </summary>
Public Class clsUserOrganization
    Public ID As String = ""
    Public Name As String = ""
    Public EmailAddress As String = ""
    Public CreatedOn As Date
    Public Enabled As Boolean = True
    Public MaxClients As Integer = 0
    Public MaxMessagesDay As Long = 0
    Public MaxMessagesMonth As Long = 0
    Public Evaluation As Boolean = False
    Public EvaluationExpires As Date
    Public Domain As String = ""

    Public Sub New()
        ' Set here so an organization built in code has an identity and creation time before any
        ' XML is applied.
        ID = UniqueKey()
        CreatedOn = Now()
    End Sub

    Public Property XML() As String
        Get
            Dim objXML As New clsXML

            ' Each field is written under a tag named after it, inside an Organization section.
            objXML.XMLSectionStart("Organization")
            objXML.Append(ID, "ID")
            objXML.Append(Name, "Name")
            objXML.Append(EmailAddress, "EmailAddress")
            objXML.Append(CreatedOn, "CreatedOn")
            objXML.Append(MaxClients, "MaxClients")
            objXML.Append(MaxMessagesDay, "MaxMessagesDay")
            objXML.Append(MaxMessagesMonth, "MaxMessagesMonth")
            objXML.Append(Evaluation, "Evaluation")
            objXML.Append(EvaluationExpires, "EvaluationExpires")
            objXML.Append(Enabled, "Enabled")
            objXML.Append(Domain, "Domain")
            objXML.XMLSectionEnd("Organization")


            Return objXML.GetXML()
        End Get
        Set(ByVal value As String)
            Dim objXML As New clsXML

            objXML.XML = value
            ' Reads back the same tags the getter writes, so a new field needs both an Append and
            ' a matching Extract to survive a round trip.
            objXML.Extract(ID, "ID")
            objXML.Extract(Name, "Name")
            objXML.Extract(EmailAddress, "EmailAddress")
            objXML.Extract(CreatedOn, "CreatedOn")
            objXML.Extract(MaxClients, "MaxClients")
            objXML.Extract(MaxMessagesDay, "MaxMessagesDay")
            objXML.Extract(MaxMessagesMonth, "MaxMessagesMonth")
            objXML.Extract(Evaluation, "Evaluation")
            objXML.Extract(EvaluationExpires, "EvaluationExpires")
            objXML.Extract(Enabled, "Enabled")
            objXML.Extract(Domain, "Domain")
        End Set
    End Property

End Class
