''' <summary>
''' Value type pairing a named, typed item with raw bytes.
''' </summary>
Public Structure clsRelatedItem
    Dim Name As String
    Dim ContentType As String
    Dim Content() As Byte
End Structure
