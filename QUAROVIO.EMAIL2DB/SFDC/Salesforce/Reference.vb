' Defines the data types that XmlSerializer maps to and from elements of the partner SOAP
' namespace, so a web-service proxy can send requests and read replies as plain objects. Each
' class keeps one private backing field per property, and the accessors only read or write that
' field; nothing here validates, defaults or converts, so whatever a caller sets is exactly what
' gets serialized. The wire shape is set by attributes: arrays become repeated sibling elements,
' IsNullable turns Nothing into an xsi:nil element, and XmlInclude on the Email and ProcessRequest
' base classes lets derived messages stand in for them. Several result types repeat the same
' errors/success pair, and sObject holds arbitrary record fields as raw XML elements.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Salesforce
    
    ''' <summary>
    ''' Because the class derives from SoapHeader, a proxy method can attach an instance as a SOAP
    ''' header rather than as body content. AnonymousType gives it no named schema type of its own.
    ''' XmlRoot places its root element in the partner namespace, and IsNullable:=false means a
    ''' Nothing header is not written as an xsi:nil root. DebuggerStepThrough makes the debugger
    ''' step over the trivial accessors. Serializable allows the fields to be copied by runtime
    ''' serialization as well as XML serialization.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="urn:partner.soap.sforce.com"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="urn:partner.soap.sforce.com", IsNullable:=false)>  _
    Public Class LoginScopeHeader
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' Neither field has an XmlElement attribute, so each is written under its property name. A
        ''' Nothing value is left out of the header entirely instead of being sent as nil.
        ''' </summary>
        Private organizationIdField As String
        
        Private portalIdField As String
        
        ''' <summary>
        ''' The getter and setter pass straight through to the backing field, so setting Nothing
        ''' here is the only way to keep the element out of the header.
        ''' </summary>
        Public Property organizationId() As String
            Get
                Return Me.organizationIdField
            End Get
            Set
                Me.organizationIdField = value
            End Set
        End Property
        
        Public Property portalId() As String
            Get
                Return Me.portalIdField
            End Get
            Set
                Me.portalIdField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds one failure reported inside a SendEmailResult. It has the same fields, message and
    ''' statusCode members as [Error], plus targetObjectId, but the two classes share no base type.
    ''' Code that handles errors from both kinds of result must treat them as separate types.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Class SendEmailError
        
        ''' <summary>
        ''' Stores the raw array that the fields property exposes; assigning a new array replaces it
        ''' wholesale, and nothing copies the array.
        ''' </summary>
        Private fieldsField() As String
        
        Private messageField As String
        
        Private statusCodeField As StatusCode
        
        Private targetObjectIdField As String
        
        ''' <summary>
        ''' Naming the array element "fields" flattens it: each string becomes its own
        ''' &lt;fields&gt; sibling, with no wrapper element. For example, {"Subject", "Body"} is
        ''' written as two &lt;fields&gt; elements. IsNullable:=true makes a Nothing entry inside
        ''' the array appear as an xsi:nil &lt;fields&gt; element instead of being dropped.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("fields", IsNullable:=true)>  _
        Public Property fields() As String()
            Get
                Return Me.fieldsField
            End Get
            Set
                Me.fieldsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' With no XmlElement attribute, a Nothing message is omitted on write. On read it stays
        ''' Nothing if the reply carries no message element.
        ''' </summary>
        Public Property message() As String
            Get
                Return Me.messageField
            End Get
            Set
                Me.messageField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The statusCode value is passed through unchanged; the set of values it can hold comes
        ''' entirely from the StatusCode type, not from anything in this class.
        ''' </summary>
        Public Property statusCode() As StatusCode
            Get
                Return Me.statusCodeField
            End Get
            Set
                Me.statusCodeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' IsNullable:=true means a Nothing targetObjectId is still written, as an empty element
        ''' marked xsi:nil, so the element is present in every serialized SendEmailError.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property targetObjectId() As String
            Get
                Return Me.targetObjectIdField
            End Get
            Set
                Me.targetObjectIdField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Pairs a success flag with the errors for one sent message. A new instance starts with
    ''' success False and errors Nothing, so a default object reads as a failure with no error
    ''' details.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Class SendEmailResult
        
        ''' <summary>
        ''' The errors array is exposed by reference; code that changes its entries after reading a
        ''' result changes what this object reports.
        ''' </summary>
        Private errorsField() As SendEmailError
        
        Private successField As Boolean
        
        ''' <summary>
        ''' The errors are flattened into repeated &lt;errors&gt; siblings. Without IsNullable, a
        ''' Nothing array writes no elements at all. Callers should not assume errors is non-Nothing
        ''' when success is True, or even when it is False, because nothing here fills it in.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("errors")>  _
        Public Property errors() As SendEmailError()
            Get
                Return Me.errorsField
            End Get
            Set
                Me.errorsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Boolean is a value type with no matching Specified member, so success is always
        ''' serialized, even when it was never set. Unset, it is written as false.
        ''' </summary>
        Public Property success() As Boolean
            Get
                Return Me.successField
            End Get
            Set
                Me.successField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Describes one file sent with a SingleEmailMessage through its fileAttachments array. It is
    ''' the only class here that uses the Specified pattern, and the only one with an optional
    ''' value-type member that needs it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Class EmailFileAttachment
        
        ''' <summary>
        ''' Holds the file content exactly as given. The array is kept by reference, so later
        ''' changes to the caller's byte array change what gets sent.
        ''' </summary>
        Private bodyField() As Byte
        
        Private contentTypeField As String
        
        Private fileNameField As String
        
        Private inlineField As Boolean
        
        Private inlineFieldSpecified As Boolean
        
        ''' <summary>
        ''' DataType base64Binary makes the serializer write the whole byte array as one base64 text
        ''' element and decode it back on read. For example, three bytes become four base64
        ''' characters. IsNullable:=true sends a Nothing body as an xsi:nil element rather than
        ''' omitting it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary", IsNullable:=true)>  _
        Public Property body() As Byte()
            Get
                Return Me.bodyField
            End Get
            Set
                Me.bodyField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A Nothing contentType is still written, as a nil element, so the element is always
        ''' present. The value is passed on unchecked.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property contentType() As String
            Get
                Return Me.contentTypeField
            End Get
            Set
                Me.contentTypeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' There is no XmlElement attribute, so a Nothing fileName is omitted from the attachment
        ''' element instead of being sent as nil.
        ''' </summary>
        Public Property fileName() As String
            Get
                Return Me.fileNameField
            End Get
            Set
                Me.fileNameField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The serializer writes inline only when inlineSpecified is True. Setting inline to True
        ''' alone sends nothing: a caller must set both, or the element is left out and the receiver
        ''' sees no inline value at all.
        ''' </summary>
        Public Property inline() As Boolean
            Get
                Return Me.inlineField
            End Get
            Set
                Me.inlineField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps this flag off the wire. The serializer recognizes the name pattern,
        ''' reads the flag before writing inline, and sets it to True on read when an inline element
        ''' was present. Renaming either property breaks the pairing silently.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property inlineSpecified() As Boolean
            Get
                Return Me.inlineFieldSpecified
            End Get
            Set
                Me.inlineFieldSpecified = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Acts as the shared base for SingleEmailMessage and MassEmailMessage. The two XmlInclude
    ''' attributes register those subclasses with the serializer, so a derived instance passed where
    ''' Email is declared is written with an xsi:type attribute and read back as the right subclass.
    ''' Adding another subclass without adding an XmlInclude here makes serialization of that
    ''' subclass fail.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SingleEmailMessage)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(MassEmailMessage))>  _
    Public Class Email
        
        ''' <summary>
        ''' Nullable(Of Boolean) gives three states: Nothing, True or False. This lets a caller tell
        ''' "not given" apart from an explicit False, which a plain Boolean field cannot do.
        ''' </summary>
        Private bccSenderField As System.Nullable(Of Boolean)
        
        ''' <summary>
        ''' Nullable(Of EmailPriority) requires EmailPriority to be a value type. The field starts
        ''' as Nothing, meaning no priority has been chosen.
        ''' </summary>
        Private emailPriorityField As System.Nullable(Of EmailPriority)
        
        Private replyToField As String
        
        Private saveAsActivityField As System.Nullable(Of Boolean)
        
        Private senderDisplayNameField As String
        
        Private subjectField As String
        
        Private useSignatureField As System.Nullable(Of Boolean)
        
        ''' <summary>
        ''' With IsNullable:=true, a Nothing bccSender is written as an xsi:nil element, while a set
        ''' value is written as true or false. A reply that carries a nil element reads back as
        ''' Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property bccSender() As System.Nullable(Of Boolean)
            Get
                Return Me.bccSenderField
            End Get
            Set
                Me.bccSenderField = value
            End Set
        End Property
        
        ''' <summary>
        ''' emailPriority follows the same nil rule: the element is always written, either as nil or
        ''' as the chosen value.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property emailPriority() As System.Nullable(Of EmailPriority)
            Get
                Return Me.emailPriorityField
            End Get
            Set
                Me.emailPriorityField = value
            End Set
        End Property
        
        ''' <summary>
        ''' replyTo is sent as nil when it is Nothing, so the element appears even when no address
        ''' is given. No format check happens here.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property replyTo() As String
            Get
                Return Me.replyToField
            End Get
            Set
                Me.replyToField = value
            End Set
        End Property
        
        ''' <summary>
        ''' saveAsActivity has the same three-state behavior as bccSender: Nothing means nil on the
        ''' wire, not false.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property saveAsActivity() As System.Nullable(Of Boolean)
            Get
                Return Me.saveAsActivityField
            End Get
            Set
                Me.saveAsActivityField = value
            End Set
        End Property
        
        ''' <summary>
        ''' senderDisplayName is passed through unchanged; it is written as an xsi:nil element when
        ''' it is Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property senderDisplayName() As String
            Get
                Return Me.senderDisplayNameField
            End Get
            Set
                Me.senderDisplayNameField = value
            End Set
        End Property
        
        ''' <summary>
        ''' subject is passed through unchanged. Nothing becomes nil, and an empty string becomes an
        ''' empty element that is not marked nil.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property subject() As String
            Get
                Return Me.subjectField
            End Get
            Set
                Me.subjectField = value
            End Set
        End Property
        
        ''' <summary>
        ''' useSignature is three-state like the other Nullable(Of Boolean) members; leaving it
        ''' unset sends nil rather than false.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property useSignature() As System.Nullable(Of Boolean)
            Get
                Return Me.useSignatureField
            End Get
            Set
                Me.useSignatureField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Extends Email with the members for a single message. The serializer writes the inherited
    ''' Email members first, then these in their declaration order. Reordering the properties below
    ''' therefore changes the order of the elements inside the message.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Class SingleEmailMessage
        Inherits Email
        
        ''' <summary>
        ''' The address arrays are kept by reference; nothing here copies them, removes duplicates
        ''' or checks that an entry is a valid address.
        ''' </summary>
        Private bccAddressesField() As String
        
        Private ccAddressesField() As String
        
        Private charsetField As String
        
        Private documentAttachmentsField() As String
        
        Private htmlBodyField As String
        
        Private inReplyToField As String
        
        Private fileAttachmentsField() As EmailFileAttachment
        
        Private orgWideEmailAddressIdField As String
        
        Private plainTextBodyField As String
        
        Private referencesField As String
        
        Private targetObjectIdField As String
        
        Private templateIdField As String
        
        Private toAddressesField() As String
        
        Private whatIdField As String
        
        ''' <summary>
        ''' Flattened into repeated &lt;bccAddresses&gt; elements. A Nothing entry becomes a nil
        ''' element, and a Nothing array writes nothing. For example, {"a@x", Nothing} yields one
        ''' address element followed by one nil element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("bccAddresses", IsNullable:=true)>  _
        Public Property bccAddresses() As String()
            Get
                Return Me.bccAddressesField
            End Get
            Set
                Me.bccAddressesField = value
            End Set
        End Property
        
        ''' <summary>
        ''' ccAddresses is flattened the same way as bccAddresses, with nil elements for Nothing
        ''' entries.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("ccAddresses", IsNullable:=true)>  _
        Public Property ccAddresses() As String()
            Get
                Return Me.ccAddressesField
            End Get
            Set
                Me.ccAddressesField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A Nothing charset is written as nil, so the element is always present. The string is
        ''' sent unchecked.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property charset() As String
            Get
                Return Me.charsetField
            End Get
            Set
                Me.charsetField = value
            End Set
        End Property
        
        ''' <summary>
        ''' There is no IsNullable here, unlike the address arrays. Nothing entries in
        ''' documentAttachments are skipped on write instead of being sent as nil elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("documentAttachments")>  _
        Public Property documentAttachments() As String()
            Get
                Return Me.documentAttachmentsField
            End Get
            Set
                Me.documentAttachmentsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' htmlBody and plainTextBody are independent. Nothing here requires either one, or
        ''' prevents setting both; each is written as nil when it is Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property htmlBody() As String
            Get
                Return Me.htmlBodyField
            End Get
            Set
                Me.htmlBodyField = value
            End Set
        End Property
        
        ''' <summary>
        ''' inReplyTo is written as nil when it is Nothing; the text is sent without any parsing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property inReplyTo() As String
            Get
                Return Me.inReplyToField
            End Get
            Set
                Me.inReplyToField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Each EmailFileAttachment becomes its own &lt;fileAttachments&gt; sibling. With no
        ''' IsNullable, Nothing entries are skipped rather than sent as nil.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("fileAttachments")>  _
        Public Property fileAttachments() As EmailFileAttachment()
            Get
                Return Me.fileAttachmentsField
            End Get
            Set
                Me.fileAttachmentsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A Nothing orgWideEmailAddressId is written as an xsi:nil element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property orgWideEmailAddressId() As String
            Get
                Return Me.orgWideEmailAddressIdField
            End Get
            Set
                Me.orgWideEmailAddressIdField = value
            End Set
        End Property
        
        ''' <summary>
        ''' plainTextBody follows the same nil rule as htmlBody.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property plainTextBody() As String
            Get
                Return Me.plainTextBodyField
            End Get
            Set
                Me.plainTextBodyField = value
            End Set
        End Property
        
        ''' <summary>
        ''' references is a single string, not an array, so any list it holds has to be joined by
        ''' the caller before it is set.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property references() As String
            Get
                Return Me.referencesField
            End Get
            Set
                Me.referencesField = value
            End Set
        End Property
        
        ''' <summary>
        ''' This targetObjectId belongs to SingleEmailMessage alone. SendEmailError has its own
        ''' separate member of the same name, and nothing connects the two.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property targetObjectId() As String
            Get
                Return Me.targetObjectIdField
            End Get
            Set
                Me.targetObjectIdField = value
            End Set
        End Property
        
        ''' <summary>
        ''' templateId here carries IsNullable:=true, so Nothing is sent as nil. The templateId on
        ''' MassEmailMessage is omitted instead, because it lacks that attribute.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property templateId() As String
            Get
                Return Me.templateIdField
            End Get
            Set
                Me.templateIdField = value
            End Set
        End Property
        
        ''' <summary>
        ''' toAddresses is flattened into &lt;toAddresses&gt; siblings, with nil elements for
        ''' Nothing entries; a Nothing array adds no elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("toAddresses", IsNullable:=true)>  _
        Public Property toAddresses() As String()
            Get
                Return Me.toAddressesField
            End Get
            Set
                Me.toAddressesField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A Nothing whatId is written as nil.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property whatId() As String
            Get
                Return Me.whatIdField
            End Get
            Set
                Me.whatIdField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Extends Email with the members for a bulk message. The inherited Email members are written
    ''' first, then description, targetObjectIds, templateId and whatIds, in that order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Class MassEmailMessage
        Inherits Email
        
        ''' <summary>
        ''' A Nothing description is sent as an xsi:nil element.
        ''' </summary>
        Private descriptionField As String
        
        Private targetObjectIdsField() As String
        
        Private templateIdField As String
        
        Private whatIdsField() As String
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property description() As String
            Get
                Return Me.descriptionField
            End Get
            Set
                Me.descriptionField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Each ID becomes its own &lt;targetObjectIds&gt; element. Without IsNullable, Nothing
        ''' entries are dropped. Nothing here checks that whatIds lines up with targetObjectIds,
        ''' either in length or in position.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("targetObjectIds")>  _
        Public Property targetObjectIds() As String()
            Get
                Return Me.targetObjectIdsField
            End Get
            Set
                Me.targetObjectIdsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Because this property has no XmlElement attribute, a Nothing templateId is simply left
        ''' out of the message, unlike the nil element that SingleEmailMessage.templateId produces.
        ''' </summary>
        Public Property templateId() As String
            Get
                Return Me.templateIdField
            End Get
            Set
                Me.templateIdField = value
            End Set
        End Property
        
        ''' <summary>
        ''' whatIds is flattened like targetObjectIds, and Nothing entries are dropped.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("whatIds")>  _
        Public Property whatIds() As String()
            Get
                Return Me.whatIdsField
            End Get
            Set
                Me.whatIdsField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds the single string returned in a reply. The value is held in memory as plain text for
    ''' as long as the instance lives.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Class ResetPasswordResult
        
        ''' <summary>
        ''' The backing string is written as a &lt;password&gt; element when it is set, and is
        ''' omitted when it is Nothing.
        ''' </summary>
        Private passwordField As String
        
        Public Property password() As String
            Get
                Return Me.passwordField
            End Get
            Set
                Me.passwordField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' An instance has no members, so it serializes as an empty element. The only thing a caller
    ''' can observe is whether one was returned.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Class SetPasswordResult
    End Class
    
    ''' <summary>
    ''' Wraps one Date value read from a reply.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Class GetServerTimestampResult
        
        ''' <summary>
        ''' Date is a value type, so an unset timestamp holds Date.MinValue rather than Nothing. A
        ''' reply without this element would therefore read back as the minimum date, not as
        ''' "missing".
        ''' </summary>
        Private timestampField As Date
        
        ''' <summary>
        ''' The serializer writes a Date as xs:dateTime, and the value's Kind decides whether a
        ''' time-zone offset or a trailing Z is included. Converting the value's Kind before setting
        ''' it changes the text that is sent.
        ''' </summary>
        Public Property timestamp() As Date
            Get
                Return Me.timestampField
            End Get
            Set
                Me.timestampField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Wraps one sObject so that a SearchResult can hold a list of matches.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Class SearchRecord
        
        Private recordField As sObject
        
        ''' <summary>
        ''' The record property has no XmlElement attribute, so a Nothing record is omitted. A reply
        ''' with no record element reads back as Nothing.
        ''' </summary>
        Public Property record() As sObject
            Get
                Return Me.recordField
            End Get
            Set
                Me.recordField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Describes a generic record. Unlike every other type here, its XmlType uses the sobject
    ''' partner namespace, so its type name is distinct from the partner-namespace types. Fields
    ''' specific to each record are not declared; they are held as raw XML in Any.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:sobject.partner.soap.sforce.com")>  _
    Public Class sObject
        
        ''' <summary>
        ''' typeField is serialized as a plain &lt;type&gt; element, and it is omitted when it is
        ''' Nothing.
        ''' </summary>
        Private typeField As String
        
        ''' <summary>
        ''' Stores the names listed in fieldsToNull exactly as the caller supplied them; nothing
        ''' here checks that each name also appears, or is absent, in Any.
        ''' </summary>
        Private fieldsToNullField() As String
        
        Private idField As String
        
        ''' <summary>
        ''' Holds the record's own field elements. On read, XmlAnyElement collects every child
        ''' element that did not match type, fieldsToNull or Id into this array; on write, the
        ''' elements go back out unchanged.
        ''' </summary>
        Private anyField() As System.Xml.XmlElement
        
        ''' <summary>
        ''' Written as a single &lt;type&gt; element when it is set.
        ''' </summary>
        Public Property type() As String
            Get
                Return Me.typeField
            End Get
            Set
                Me.typeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' fieldsToNull is flattened into repeated siblings, with nil elements for Nothing entries.
        ''' A Nothing array writes none.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("fieldsToNull", IsNullable:=true)>  _
        Public Property fieldsToNull() As String()
            Get
                Return Me.fieldsToNullField
            End Get
            Set
                Me.fieldsToNullField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property Id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        ''' <summary>
        ''' To read a field value, look it up by element name in Any. For example, a reply holding
        ''' &lt;Subject&gt;Hello&lt;/Subject&gt; yields one XmlElement whose LocalName is "Subject"
        ''' and whose InnerText is "Hello". Changing the XmlElement objects in place changes what a
        ''' later write sends.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyElementAttribute()>  _
        Public Property Any() As System.Xml.XmlElement()
            Get
                Return Me.anyField
            End Get
            Set
                Me.anyField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds the matches returned for a search.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Class SearchResult
        
        ''' <summary>
        ''' Stores the SearchRecord array by reference; its length is whatever the reply carried.
        ''' </summary>
        Private searchRecordsField() As SearchRecord
        
        Private sforceReservedField As String
        
        ''' <summary>
        ''' Each match becomes its own &lt;searchRecords&gt; sibling, with no wrapper element. A
        ''' reply with no such elements should not be assumed to give an empty array.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("searchRecords")>  _
        Public Property searchRecords() As SearchRecord()
            Get
                Return Me.searchRecordsField
            End Get
            Set
                Me.searchRecordsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' sforceReserved is an ordinary string: it is omitted when Nothing, and read back
        ''' unchanged.
        ''' </summary>
        Public Property sforceReserved() As String
            Get
                Return Me.sforceReservedField
            End Get
            Set
                Me.sforceReservedField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds one batch of records together with its done, queryLocator and size values, exactly as
    ''' a reply supplied them. The class does no fetching of its own, and nothing here keeps size
    ''' equal to records.Length.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Class QueryResult
        
        ''' <summary>
        ''' A value-type Boolean, so done is always written and starts as False on a new instance.
        ''' </summary>
        Private doneField As Boolean
        
        ''' <summary>
        ''' Kept as an opaque string. Code that continues from this result has to pass it on
        ''' unchanged.
        ''' </summary>
        Private queryLocatorField As String
        
        Private recordsField() As sObject
        
        ''' <summary>
        ''' size is an Integer that is always serialized, and it is 0 when unset. It is separate
        ''' from the length of the records array.
        ''' </summary>
        Private sizeField As Integer
        
        Public Property done() As Boolean
            Get
                Return Me.doneField
            End Get
            Set
                Me.doneField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A Nothing queryLocator is written as an xsi:nil element, so the element is present even
        ''' when no locator exists.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property queryLocator() As String
            Get
                Return Me.queryLocatorField
            End Get
            Set
                Me.queryLocatorField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Records become repeated &lt;records&gt; siblings. IsNullable:=true turns a Nothing
        ''' record in the array into a nil element, so the reply keeps every position.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("records", IsNullable:=true)>  _
        Public Property records() As sObject()
            Get
                Return Me.recordsField
            End Get
            Set
                Me.recordsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Nothing checks the value; a negative or mismatched size is stored as given.
        ''' </summary>
        Public Property size() As Integer
            Get
                Return Me.sizeField
            End Get
            Set
                Me.sizeField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds a list of IDs together with the latest date the reply covered.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Class GetUpdatedResult
        
        ''' <summary>
        ''' idsField keeps the array by reference; no sorting or removal of duplicates is done.
        ''' </summary>
        Private idsField() As String
        
        Private latestDateCoveredField As Date
        
        Private sforceReservedField As String
        
        ''' <summary>
        ''' Each ID becomes its own &lt;ids&gt; element. Without IsNullable, Nothing entries are
        ''' dropped and a Nothing array writes nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("ids")>  _
        Public Property ids() As String()
            Get
                Return Me.idsField
            End Get
            Set
                Me.idsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' As a Date value type, latestDateCovered is always written and holds Date.MinValue until
        ''' it is set.
        ''' </summary>
        Public Property latestDateCovered() As Date
            Get
                Return Me.latestDateCoveredField
            End Get
            Set
                Me.latestDateCoveredField = value
            End Set
        End Property
        
        ''' <summary>
        ''' sforceReserved is omitted when it is Nothing.
        ''' </summary>
        Public Property sforceReserved() As String
            Get
                Return Me.sforceReservedField
            End Get
            Set
                Me.sforceReservedField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Pairs a date with an identifier for one entry in a GetDeletedResult.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Class DeletedRecord
        
        ''' <summary>
        ''' deletedDateField starts at Date.MinValue, and the property is serialized whether or not
        ''' it was set.
        ''' </summary>
        Private deletedDateField As Date
        
        Private idField As String
        
        ''' <summary>
        ''' The Date's Kind controls which time-zone suffix is written, in the same way as for the
        ''' other Date members.
        ''' </summary>
        Public Property deletedDate() As Date
            Get
                Return Me.deletedDateField
            End Get
            Set
                Me.deletedDateField = value
            End Set
        End Property
        
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds the deleted entries together with two boundary dates taken from the reply.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Class GetDeletedResult
        
        ''' <summary>
        ''' Stores the DeletedRecord array by reference.
        ''' </summary>
        Private deletedRecordsField() As DeletedRecord
        
        Private earliestDateAvailableField As Date
        
        Private latestDateCoveredField As Date
        
        Private sforceReservedField As String
        
        ''' <summary>
        ''' Flattened into &lt;deletedRecords&gt; siblings. Nothing entries are dropped, since there
        ''' is no IsNullable.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("deletedRecords")>  _
        Public Property deletedRecords() As DeletedRecord()
            Get
                Return Me.deletedRecordsField
            End Get
            Set
                Me.deletedRecordsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' earliestDateAvailable and latestDateCovered are independent Date values; nothing here
        ''' checks that the first is not later than the second, and either is Date.MinValue when
        ''' unset.
        ''' </summary>
        Public Property earliestDateAvailable() As Date
            Get
                Return Me.earliestDateAvailableField
            End Get
            Set
                Me.earliestDateAvailableField = value
            End Set
        End Property
        
        Public Property latestDateCovered() As Date
            Get
                Return Me.latestDateCoveredField
            End Get
            Set
                Me.latestDateCoveredField = value
            End Set
        End Property
        
        ''' <summary>
        ''' sforceReserved is omitted when it is Nothing.
        ''' </summary>
        Public Property sforceReserved() As String
            Get
                Return Me.sforceReservedField
            End Get
            Set
                Me.sforceReservedField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Has the same errors/success shape as SendEmailResult, but uses [Error] instead of
    ''' SendEmailError.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Class InvalidateSessionsResult
        
        ''' <summary>
        ''' Declared with brackets because Error is a Visual Basic keyword; the brackets only escape
        ''' the name, so the XML type is still named Error.
        ''' </summary>
        Private errorsField() As [Error]
        
        Private successField As Boolean
        
        ''' <summary>
        ''' Flattened into &lt;errors&gt; siblings; a Nothing array adds nothing to the output.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("errors")>  _
        Public Property errors() As [Error]()
            Get
                Return Me.errorsField
            End Get
            Set
                Me.errorsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' success is always serialized and defaults to False.
        ''' </summary>
        Public Property success() As Boolean
            Get
                Return Me.successField
            End Get
            Set
                Me.successField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' A general error entry shared by several results. Brackets around the name are required
    ''' because Error is reserved in Visual Basic; callers refer to it as [Error] or with its full
    ''' name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Class [Error]
        
        ''' <summary>
        ''' Stores the string array that the fields property exposes; nothing copies it.
        ''' </summary>
        Private fieldsField() As String
        
        Private messageField As String
        
        Private statusCodeField As StatusCode
        
        ''' <summary>
        ''' Each name becomes a separate &lt;fields&gt; element, and a Nothing entry becomes a nil
        ''' element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("fields", IsNullable:=true)>  _
        Public Property fields() As String()
            Get
                Return Me.fieldsField
            End Get
            Set
                Me.fieldsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A Nothing message is omitted.
        ''' </summary>
        Public Property message() As String
            Get
                Return Me.messageField
            End Get
            Set
                Me.messageField = value
            End Set
        End Property
        
        ''' <summary>
        ''' statusCode is passed through unchanged; its range is whatever StatusCode defines.
        ''' </summary>
        Public Property statusCode() As StatusCode
            Get
                Return Me.statusCodeField
            End Get
            Set
                Me.statusCodeField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds the outcome of one conversion: four string IDs, the errors array and the success flag.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Class LeadConvertResult
        
        ''' <summary>
        ''' The four ID fields are independent; nothing here requires any of them to be set when
        ''' success is True.
        ''' </summary>
        Private accountIdField As String
        
        Private contactIdField As String
        
        Private errorsField() As [Error]
        
        Private leadIdField As String
        
        Private opportunityIdField As String
        
        Private successField As Boolean
        
        ''' <summary>
        ''' accountId, contactId, leadId and opportunityId all use IsNullable:=true, so Nothing is
        ''' written as nil and each element is always present.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property accountId() As String
            Get
                Return Me.accountIdField
            End Get
            Set
                Me.accountIdField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property contactId() As String
            Get
                Return Me.contactIdField
            End Get
            Set
                Me.contactIdField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Flattened into &lt;errors&gt; siblings; the array may be Nothing after a read.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("errors")>  _
        Public Property errors() As [Error]()
            Get
                Return Me.errorsField
            End Get
            Set
                Me.errorsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property leadId() As String
            Get
                Return Me.leadIdField
            End Get
            Set
                Me.leadIdField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property opportunityId() As String
            Get
                Return Me.opportunityIdField
            End Get
            Set
                Me.opportunityIdField = value
            End Set
        End Property
        
        ''' <summary>
        ''' success is always written, and it is False until set.
        ''' </summary>
        Public Property success() As Boolean
            Get
                Return Me.successField
            End Get
            Set
                Me.successField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Describes one conversion request. For example, an instance with only leadId set writes nil
    ''' for accountId, contactId, opportunityName and ownerId, and false for doNotCreateOpportunity,
    ''' overwriteLeadSource and sendNotificationEmail. It leaves out convertedStatus altogether,
    ''' because that string has no IsNullable.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Class LeadConvert
        
        Private accountIdField As String
        
        Private contactIdField As String
        
        Private convertedStatusField As String
        
        ''' <summary>
        ''' doNotCreateOpportunityField is a plain Boolean with no Specified companion, so it is
        ''' always sent and defaults to False. A caller cannot leave it unstated.
        ''' </summary>
        Private doNotCreateOpportunityField As Boolean
        
        Private leadIdField As String
        
        Private opportunityNameField As String
        
        ''' <summary>
        ''' overwriteLeadSourceField and sendNotificationEmailField behave the same way: each is
        ''' always serialized, and is False unless set.
        ''' </summary>
        Private overwriteLeadSourceField As Boolean
        
        Private ownerIdField As String
        
        Private sendNotificationEmailField As Boolean
        
        ''' <summary>
        ''' A Nothing accountId is still written, as an xsi:nil element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property accountId() As String
            Get
                Return Me.accountIdField
            End Get
            Set
                Me.accountIdField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property contactId() As String
            Get
                Return Me.contactIdField
            End Get
            Set
                Me.contactIdField = value
            End Set
        End Property
        
        ''' <summary>
        ''' convertedStatus has no XmlElement attribute, so a Nothing value drops the element
        ''' instead of sending nil.
        ''' </summary>
        Public Property convertedStatus() As String
            Get
                Return Me.convertedStatusField
            End Get
            Set
                Me.convertedStatusField = value
            End Set
        End Property
        
        Public Property doNotCreateOpportunity() As Boolean
            Get
                Return Me.doNotCreateOpportunityField
            End Get
            Set
                Me.doNotCreateOpportunityField = value
            End Set
        End Property
        
        ''' <summary>
        ''' leadId is also omitted when it is Nothing; nothing here requires it to be set before
        ''' serialization.
        ''' </summary>
        Public Property leadId() As String
            Get
                Return Me.leadIdField
            End Get
            Set
                Me.leadIdField = value
            End Set
        End Property
        
        ''' <summary>
        ''' opportunityName is written as nil when it is Nothing. Nothing here cross-checks it
        ''' against doNotCreateOpportunity.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property opportunityName() As String
            Get
                Return Me.opportunityNameField
            End Get
            Set
                Me.opportunityNameField = value
            End Set
        End Property
        
        Public Property overwriteLeadSource() As Boolean
            Get
                Return Me.overwriteLeadSourceField
            End Get
            Set
                Me.overwriteLeadSourceField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A Nothing ownerId is sent as nil.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ownerId() As String
            Get
                Return Me.ownerIdField
            End Get
            Set
                Me.ownerIdField = value
            End Set
        End Property
        
        Public Property sendNotificationEmail() As Boolean
            Get
                Return Me.sendNotificationEmailField
            End Get
            Set
                Me.sendNotificationEmailField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds the result of one request of the ProcessRequest kind: ID arrays, instance details,
    ''' errors and a success flag.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Class ProcessResult
        
        ''' <summary>
        ''' actorIdsField keeps its array by reference, like the other array fields.
        ''' </summary>
        Private actorIdsField() As String
        
        Private entityIdField As String
        
        Private errorsField() As [Error]
        
        Private instanceIdField As String
        
        Private instanceStatusField As String
        
        Private newWorkitemIdsField() As String
        
        Private successField As Boolean
        
        ''' <summary>
        ''' actorIds is flattened into &lt;actorIds&gt; elements; Nothing entries are dropped, since
        ''' there is no IsNullable.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("actorIds")>  _
        Public Property actorIds() As String()
            Get
                Return Me.actorIdsField
            End Get
            Set
                Me.actorIdsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' entityId, instanceId and instanceStatus are all written as nil when they are Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property entityId() As String
            Get
                Return Me.entityIdField
            End Get
            Set
                Me.entityIdField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute("errors")>  _
        Public Property errors() As [Error]()
            Get
                Return Me.errorsField
            End Get
            Set
                Me.errorsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property instanceId() As String
            Get
                Return Me.instanceIdField
            End Get
            Set
                Me.instanceIdField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property instanceStatus() As String
            Get
                Return Me.instanceStatusField
            End Get
            Set
                Me.instanceStatusField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Unlike actorIds, newWorkitemIds has IsNullable:=true, so a Nothing entry becomes a nil
        ''' element and keeps its place in the sequence.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("newWorkitemIds", IsNullable:=true)>  _
        Public Property newWorkitemIds() As String()
            Get
                Return Me.newWorkitemIdsField
            End Get
            Set
                Me.newWorkitemIdsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' success is always serialized, and it defaults to False.
        ''' </summary>
        Public Property success() As Boolean
            Get
                Return Me.successField
            End Get
            Set
                Me.successField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Acts as the shared base for ProcessWorkitemRequest and ProcessSubmitRequest. XmlInclude
    ''' registers both subclasses, so a derived instance sent where ProcessRequest is declared
    ''' carries an xsi:type attribute. The base members comments and nextApproverIds are written
    ''' before the subclass members.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ProcessWorkitemRequest)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ProcessSubmitRequest))>  _
    Public Class ProcessRequest
        
        ''' <summary>
        ''' commentsField is stored as given; there is no check on its length.
        ''' </summary>
        Private commentsField As String
        
        Private nextApproverIdsField() As String
        
        ''' <summary>
        ''' A Nothing comments value is written as an xsi:nil element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property comments() As String
            Get
                Return Me.commentsField
            End Get
            Set
                Me.commentsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' nextApproverIds is flattened into repeated siblings, with nil elements for Nothing
        ''' entries.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("nextApproverIds", IsNullable:=true)>  _
        Public Property nextApproverIds() As String()
            Get
                Return Me.nextApproverIdsField
            End Get
            Set
                Me.nextApproverIdsField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Adds action and workitemId to the base request; both are plain strings that are omitted when
    ''' they are Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Class ProcessWorkitemRequest
        Inherits ProcessRequest
        
        Private actionField As String
        
        Private workitemIdField As String
        
        ''' <summary>
        ''' action is passed through unchecked, so any string is accepted here.
        ''' </summary>
        Public Property action() As String
            Get
                Return Me.actionField
            End Get
            Set
                Me.actionField = value
            End Set
        End Property
        
        ''' <summary>
        ''' workitemId has no XmlElement attribute, so it is left out when it is Nothing rather than
        ''' sent as nil.
        ''' </summary>
        Public Property workitemId() As String
            Get
                Return Me.workitemIdField
            End Get
            Set
                Me.workitemIdField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Adds a single objectId to the base request members.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Class ProcessSubmitRequest
        Inherits ProcessRequest
        
        Private objectIdField As String
        
        ''' <summary>
        ''' A Nothing objectId is omitted on write. Nothing here requires it to be set before
        ''' sending.
        ''' </summary>
        Public Property objectId() As String
            Get
                Return Me.objectIdField
            End Get
            Set
                Me.objectIdField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Has the same errors, id and success shape as UndeleteResult. The two classes are separate,
    ''' though, so an instance of one cannot be used where the other is expected.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Class EmptyRecycleBinResult
        
        Private errorsField() As [Error]
        
        Private idField As String
        
        Private successField As Boolean
        
        ''' <summary>
        ''' Flattened into &lt;errors&gt; siblings; the array can come back as Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("errors")>  _
        Public Property errors() As [Error]()
            Get
                Return Me.errorsField
            End Get
            Set
                Me.errorsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        ''' <summary>
        ''' success is always written, and it is False when unset.
        ''' </summary>
        Public Property success() As Boolean
            Get
                Return Me.successField
            End Get
            Set
                Me.successField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds the errors, id and success values for one entry, in the same layout as
    ''' EmptyRecycleBinResult.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Class UndeleteResult
        
        Private errorsField() As [Error]
        
        Private idField As String
        
        Private successField As Boolean
        
        ''' <summary>
        ''' Each [Error] becomes its own &lt;errors&gt; element, and a Nothing array writes none.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("errors")>  _
        Public Property errors() As [Error]()
            Get
                Return Me.errorsField
            End Get
            Set
                Me.errorsField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Because success is a plain Boolean, it is always present in the output, and it starts as
        ''' False.
        ''' </summary>
        Public Property success() As Boolean
            Get
                Return Me.successField
            End Get
            Set
                Me.successField = value
            End Set
        End Property
    End Class
    
End Namespace
