''' <summary>
''' Holds one message's identifiers, plain and HTML content, and its related items with a separate
''' count.
''' </summary>
Public Class clsMessage
    Public RecordNo As Integer = 0
    Public OrgID As String = ""
    Public Guid As String = ""
    Public MessageID As String = ""
    Public AccountID As String = ""
    Public ContentPlain As String = ""
    Public ContentHTML As String = ""
    Public HTMLFile As String = ""
    Public RelatedItems() As clsRelatedItem
    Public NumRelatedItems As Integer
End Class
