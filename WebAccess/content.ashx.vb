Imports System.Web

''' <summary>
''' The address that viewmessage writes in place of an inline (cid:) image: related item N of the
''' session's message, with its content type.
''' </summary>
Public Class content
    Implements IHttpHandler, System.Web.SessionState.IReadOnlySessionState

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim Item As clsRelatedItem = CType(context.Session("Message"), clsMessage).RelatedItems(Val(context.Request.QueryString("id")))
        context.Response.ContentType = Item.ContentType
        context.Response.BinaryWrite(Item.Content)
    End Sub

    Public ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property
End Class
