' Stand-in for the Chilkat email component: only the members of Chilkat.Email that the web
' service and the pages call. The MIME parsing and writing is MimeKit's.
Imports System.Collections.Generic
Imports System.IO
Imports System.Linq
Imports MimeKit

Namespace Chilkat
    Public Class Email
        Private Message As New MimeMessage

        Public Function SetFromMimeText(ByVal MimeText As String) As Boolean
            Try
                Message = MimeMessage.Load(New MemoryStream(System.Text.Encoding.UTF8.GetBytes(MimeText)))
                Return True
            Catch
                Return False
            End Try
        End Function

        ' The MIME text with CR LF line ends, 8-bit text read as UTF-8 as SetFromMimeText writes it.
        Public Function GetMime() As String
            Dim Options As FormatOptions = FormatOptions.Default.Clone()
            Options.NewLineFormat = NewLineFormat.Dos
            Using Stream As New MemoryStream
                Message.WriteTo(Options, Stream)
                Return System.Text.Encoding.UTF8.GetString(Stream.ToArray())
            End Using
        End Function

        ' Headers: an absent header reads as Nothing, as its callers test for.
        Public Function GetHeaderField(ByVal Name As String) As String
            Dim Value As String = Message.Headers(Name)
            If Value Is Nothing AndAlso Message.Body IsNot Nothing Then Value = Message.Body.Headers(Name)
            If Value Is Nothing Then Return Nothing
            Return Value.Trim()
        End Function

        ''' <summary>
        ''' Replaces the header when it is there, else adds it; the value stays in the text as given.
        ''' </summary>
        Public Sub AddHeaderField(ByVal Name As String, ByVal Value As String)
            If Message.Headers.IndexOf(Name) < 0 Then Message.Headers.Add(Name, "")
            Message.Headers(Message.Headers.IndexOf(Name)).SetRawValue(System.Text.Encoding.UTF8.GetBytes(" " & Value & vbCrLf))
        End Sub

        Public Sub RemoveHeaderField(ByVal Name As String)
            Message.Headers.RemoveAll(Name)
        End Sub

        Public ReadOnly Property NumHeaderFields() As Integer
            Get
                Return Message.Headers.Count
            End Get
        End Property

        Public Function GetHeaderFieldName(ByVal Index As Integer) As String
            Return Message.Headers(Index).Field
        End Function

        Public Function GetHeaderFieldValue(ByVal Index As Integer) As String
            Return Message.Headers(Index).Value.Trim()
        End Function

        Public Property Subject() As String
            Get
                If Message.Subject Is Nothing Then Return ""
                Return Message.Subject
            End Get
            Set(ByVal Value As String)
                Message.Subject = Value
            End Set
        End Property

        ''' <summary>
        ''' Setting the body makes it the message's plain text.
        ''' </summary>
        Public WriteOnly Property Body() As String
            Set(ByVal Value As String)
                Dim Part As New TextPart("plain")
                Part.Text = Value
                Message.Body = Part
            End Set
        End Property

        Public ReadOnly Property LocalDate() As Date
            Get
                If Message.Headers(HeaderId.Date) Is Nothing Then Return Now
                Return Message.Date.LocalDateTime
            End Get
        End Property

        ' Addresses.
        Private Function Mailbox(ByVal List As InternetAddressList, ByVal Index As Integer) As MailboxAddress
            Return List.Mailboxes.ElementAt(Index)
        End Function

        Public ReadOnly Property FromName() As String
            Get
                If Message.From.Mailboxes.Count = 0 Then Return ""
                Return If(Mailbox(Message.From, 0).Name, "")
            End Get
        End Property

        Public ReadOnly Property FromAddress() As String
            Get
                If Message.From.Mailboxes.Count = 0 Then Return ""
                Return Mailbox(Message.From, 0).Address
            End Get
        End Property

        Public ReadOnly Property NumTo() As Integer
            Get
                Return Message.To.Mailboxes.Count
            End Get
        End Property

        Public Sub AddTo(ByVal FriendlyName As String, ByVal EmailAddress As String)
            Message.To.Add(New MailboxAddress(FriendlyName, EmailAddress))
        End Sub

        Public Function GetToName(ByVal Index As Integer) As String
            Return If(Mailbox(Message.To, Index).Name, "")
        End Function

        Public Function GetToAddr(ByVal Index As Integer) As String
            Return Mailbox(Message.To, Index).Address
        End Function

        Public ReadOnly Property NumCC() As Integer
            Get
                Return Message.Cc.Mailboxes.Count
            End Get
        End Property

        Public Function GetCcName(ByVal Index As Integer) As String
            Return If(Mailbox(Message.Cc, Index).Name, "")
        End Function

        Public Function GetCcAddr(ByVal Index As Integer) As String
            Return Mailbox(Message.Cc, Index).Address
        End Function

        Public ReadOnly Property NumBcc() As Integer
            Get
                Return Message.Bcc.Mailboxes.Count
            End Get
        End Property

        Public Function GetBccName(ByVal Index As Integer) As String
            Return If(Mailbox(Message.Bcc, Index).Name, "")
        End Function

        Public Function GetBccAddr(ByVal Index As Integer) As String
            Return Mailbox(Message.Bcc, Index).Address
        End Function

        ' Bodies.
        Public ReadOnly Property HasPlainTextBody() As Boolean
            Get
                Return Message.TextBody IsNot Nothing
            End Get
        End Property

        Public Function GetPlainTextBody() As String
            Return Message.TextBody
        End Function

        Public ReadOnly Property HasHtmlBody() As Boolean
            Get
                Return Message.HtmlBody IsNot Nothing
            End Get
        End Property

        Public Function GetHtmlBody() As String
            Return Message.HtmlBody
        End Function

        ''' <summary>
        ''' Each leaf part with its parent: related items are the parts of a multipart/related
        ''' other than its root; attachments are the other parts with an attachment disposition
        ''' or a file name.
        ''' </summary>
        Private Sub Collect(ByVal Entity As MimeEntity, ByVal Parent As Multipart, ByVal Attachments As List(Of KeyValuePair(Of Multipart, MimePart)), ByVal Related As List(Of KeyValuePair(Of Multipart, MimePart)))
            If TypeOf Entity Is Multipart Then
                Dim Multi As Multipart = CType(Entity, Multipart)
                For Each Child As MimeEntity In Multi
                    Collect(Child, Multi, Attachments, Related)
                Next
            ElseIf TypeOf Entity Is MimePart Then
                Dim Part As MimePart = CType(Entity, MimePart)
                If TypeOf Parent Is MultipartRelated AndAlso Parent.IndexOf(Part) > 0 Then
                    Related.Add(New KeyValuePair(Of Multipart, MimePart)(Parent, Part))
                ElseIf Part.IsAttachment OrElse Not String.IsNullOrEmpty(Part.FileName) Then
                    Attachments.Add(New KeyValuePair(Of Multipart, MimePart)(Parent, Part))
                End If
            End If
        End Sub

        Private Function Parts(ByVal WantRelated As Boolean) As List(Of KeyValuePair(Of Multipart, MimePart))
            Dim Attachments As New List(Of KeyValuePair(Of Multipart, MimePart))
            Dim Related As New List(Of KeyValuePair(Of Multipart, MimePart))
            If Message.Body IsNot Nothing Then Collect(Message.Body, Nothing, Attachments, Related)
            Return If(WantRelated, Related, Attachments)
        End Function

        Private Shared Function Data(ByVal Part As MimePart) As Byte()
            Dim Stream As New MemoryStream
            If Part.Content IsNot Nothing Then Part.Content.DecodeTo(Stream)
            Return Stream.ToArray()
        End Function

        ' Attachments.
        Public ReadOnly Property NumAttachments() As Integer
            Get
                Return Parts(False).Count
            End Get
        End Property

        Public Function GetAttachmentFilename(ByVal Index As Integer) As String
            Return If(Parts(False)(Index).Value.FileName, "")
        End Function

        Public Function GetAttachmentSize(ByVal Index As Integer) As Integer
            Return Data(Parts(False)(Index).Value).Length
        End Function

        Public Function GetAttachmentData(ByVal Index As Integer) As Byte()
            Return Data(Parts(False)(Index).Value)
        End Function

        Public Function GetAttachmentContentType(ByVal Index As Integer) As String
            Return Parts(False)(Index).Value.ContentType.MimeType
        End Function

        Public Function GetAttachmentHeader(ByVal Index As Integer, ByVal FieldName As String) As String
            Return If(Parts(False)(Index).Value.Headers(FieldName), "").Trim()
        End Function

        ''' <summary>
        ''' The message becomes multipart/mixed when it is not, with the old body as its first part.
        ''' </summary>
        Public Sub AddDataAttachment2(ByVal FileName As String, ByVal Content As Byte(), ByVal ContentType As String)
            Dim Part As New MimePart(ContentType)
            Part.Content = New MimeContent(New MemoryStream(Content))
            Part.ContentDisposition = New ContentDisposition(ContentDisposition.Attachment)
            Part.ContentTransferEncoding = ContentEncoding.Base64
            Part.FileName = FileName
            Dim Mixed As Multipart = TryCast(Message.Body, Multipart)
            If Mixed Is Nothing OrElse Mixed.ContentType.MediaSubtype.ToLower <> "mixed" Then
                Mixed = New Multipart("mixed")
                If Message.Body IsNot Nothing Then Mixed.Add(Message.Body)
                Message.Body = Mixed
            End If
            Mixed.Add(Part)
        End Sub

        Public Sub DropAttachments()
            For Each Pair As KeyValuePair(Of Multipart, MimePart) In Parts(False)
                If Pair.Key Is Nothing Then Message.Body = New TextPart("plain") Else Pair.Key.Remove(Pair.Value)
            Next
        End Sub

        ' Related items.
        Public ReadOnly Property NumRelatedItems() As Integer
            Get
                Return Parts(True).Count
            End Get
        End Property

        Public Function GetRelatedContentID(ByVal Index As Integer) As String
            Return If(Parts(True)(Index).Value.ContentId, "")
        End Function

        Public Function GetRelatedFilename(ByVal Index As Integer) As String
            Return If(Parts(True)(Index).Value.FileName, "")
        End Function

        Public Function GetRelatedData(ByVal Index As Integer) As Byte()
            Return Data(Parts(True)(Index).Value)
        End Function

        Public Function GetRelatedContentType(ByVal Index As Integer) As String
            Return Parts(True)(Index).Value.ContentType.MimeType
        End Function

        Public Sub DropRelatedItems()
            For Each Pair As KeyValuePair(Of Multipart, MimePart) In Parts(True)
                Pair.Key.Remove(Pair.Value)
            Next
        End Sub
    End Class
End Namespace
