''' <summary>
''' Keeps an ordered list of users, builds them from XML User sections, and looks one up by name.
''' </summary>
Public Class COLUsers
    Inherits CollectionBase

    Public Sub New()
    End Sub

    Default Public Property Item(ByVal Index As Integer) As clsUser
        Get
            Return CType(List(Index), clsUser)
        End Get
        Set(ByVal value As clsUser)
            List(Index) = value
        End Set
    End Property

    Function Add(ByVal Item As clsUser) As Integer
        Return List.Add(Item)
    End Function

    WriteOnly Property XML() As String
        Set(ByVal value As String)
            Dim strData As String = ""
            Dim objXML As New clsXML


            objXML.XML = value

            objXML.Extract(strData, "User")

            ' Appends to any users already held; the loop ends when Extract leaves strData empty.
            Do
                If strData.Length > 0 Then
                    Add(New clsUser)
                    ' The new user sits at Count - 1 and parses its own section.
                    Item(Count - 1).XML = strData
                End If
                objXML.Extract(strData, "User")
            Loop Until strData.Length = 0

        End Set
    End Property

    Function UserFromUserName(ByVal UserName As String) As clsUser
        Dim objUser As clsUser
        Dim objReturn As clsUser = Nothing

        For Each objUser In List
            ' The compare is case-insensitive; it returns the first match, or Nothing if none
            ' matches.
            If objUser.UserName.ToLower = UserName.ToLower Then
                objReturn = objUser
                Exit For
            End If
        Next

        Return objReturn
    End Function

End Class
