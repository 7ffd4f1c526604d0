' Declares the message headers and the asynchronous-completion argument types used for SOAP calls
' in the partner namespace. Each header class derives from SoapHeader and is serialized by
' XmlSerializer as a root element in that namespace, holding one to three values that travel in
' the SOAP header block. Each CompletedEventArgs class derives from AsyncCompletedEventArgs and is
' built by code in the same assembly with the call's result array, any exception, the cancelled
' flag and the caller's user state. Its Result property first rethrows a failure or cancellation
' and only then casts element 0 of that array to the operation's return type, so Result yields a
' value only for a call that finished without error or cancellation.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Salesforce

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="urn:partner.soap.sforce.com"),  _
     System.Xml.Serialization.XmlRootAttribute(Namespace:="urn:partner.soap.sforce.com", IsNullable:=false)>  _
    Partial Public Class LocaleOptions
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' Starts as Nothing, and XmlSerializer leaves a Nothing string out, so a LocaleOptions
        ''' header that is sent with no language set is written as an empty element with no language
        ''' child.
        ''' </summary>
        Private languageField As String
        
        ''' <summary>
        ''' Written as a child element named language in the header's namespace; the text is stored
        ''' and sent as given, with no check of its format here.
        ''' </summary>
        Public Property language() As String
            Get
                Return Me.languageField
            End Get
            Set
                Me.languageField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="urn:partner.soap.sforce.com"),  _
     System.Xml.Serialization.XmlRootAttribute(Namespace:="urn:partner.soap.sforce.com", IsNullable:=false)>  _
    Partial Public Class EmailHeader
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' The three Boolean fields default to False and have no Specified companions, so
        ''' XmlSerializer writes every one of them whenever an EmailHeader is sent; a flag that is
        ''' never set goes out as an explicit false rather than being left out.
        ''' </summary>
        Private triggerAutoResponseEmailField As Boolean
        
        Private triggerOtherEmailField As Boolean
        
        Private triggerUserEmailField As Boolean
        
        ''' <summary>
        ''' Each trigger property maps to a child element of the same name. For example, setting
        ''' only triggerUserEmail to True sends triggerAutoResponseEmail false, triggerOtherEmail
        ''' false and triggerUserEmail true.
        ''' </summary>
        Public Property triggerAutoResponseEmail() As Boolean
            Get
                Return Me.triggerAutoResponseEmailField
            End Get
            Set
                Me.triggerAutoResponseEmailField = value
            End Set
        End Property
        
        ''' <summary>
        ''' No setter here reads or changes another field, so any combination of the three flags can
        ''' be sent, including all false.
        ''' </summary>
        Public Property triggerOtherEmail() As Boolean
            Get
                Return Me.triggerOtherEmailField
            End Get
            Set
                Me.triggerOtherEmailField = value
            End Set
        End Property
        
        Public Property triggerUserEmail() As Boolean
            Get
                Return Me.triggerUserEmailField
            End Get
            Set
                Me.triggerUserEmailField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="urn:partner.soap.sforce.com"),  _
     System.Xml.Serialization.XmlRootAttribute(Namespace:="urn:partner.soap.sforce.com", IsNullable:=false)>  _
    Partial Public Class AllOrNoneHeader
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' Defaults to False, and because a Boolean is always written, an attached AllOrNoneHeader
        ''' whose flag was never set still sends allOrNone false.
        ''' </summary>
        Private allOrNoneField As Boolean
        
        Public Property allOrNone() As Boolean
            Get
                Return Me.allOrNoneField
            End Get
            Set
                Me.allOrNoneField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="urn:partner.soap.sforce.com"),  _
     System.Xml.Serialization.XmlRootAttribute(Namespace:="urn:partner.soap.sforce.com", IsNullable:=false)>  _
    Partial Public Class DisableFeedTrackingHeader
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' The only state in this header, so the instance's whole effect on a message is this value
        ''' plus the SoapHeader base members such as MustUnderstand and Actor.
        ''' </summary>
        Private disableFeedTrackingField As Boolean
        
        Public Property disableFeedTracking() As Boolean
            Get
                Return Me.disableFeedTrackingField
            End Get
            Set
                Me.disableFeedTrackingField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="urn:partner.soap.sforce.com"),  _
     System.Xml.Serialization.XmlRootAttribute(Namespace:="urn:partner.soap.sforce.com", IsNullable:=false)>  _
    Partial Public Class UserTerritoryDeleteHeader
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' Unlike the other string headers in this file, a Nothing value here is written out rather
        ''' than dropped; see the attribute on the property.
        ''' </summary>
        Private transferToUserIdField As String
        
        ''' <summary>
        ''' IsNullable:=true makes XmlSerializer write a Nothing value as an empty transferToUserId
        ''' element marked xsi:nil="true" instead of omitting it, so a receiver can tell an explicit
        ''' null from a missing element. An empty string is written as an ordinary empty element,
        ''' not as nil.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property transferToUserId() As String
            Get
                Return Me.transferToUserIdField
            End Get
            Set
                Me.transferToUserIdField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="urn:partner.soap.sforce.com"),  _
     System.Xml.Serialization.XmlRootAttribute(Namespace:="urn:partner.soap.sforce.com", IsNullable:=false)>  _
    Partial Public Class SessionHeader
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' The session identifier text is stored without validation. A Nothing value leaves the
        ''' sessionId element out of the header entirely, so the header is then sent empty.
        ''' </summary>
        Private sessionIdField As String
        
        Public Property sessionId() As String
            Get
                Return Me.sessionIdField
            End Get
            Set
                Me.sessionIdField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="urn:partner.soap.sforce.com"),  _
     System.Xml.Serialization.XmlRootAttribute(Namespace:="urn:partner.soap.sforce.com", IsNullable:=false)>  _
    Partial Public Class AllowFieldTruncationHeader
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' Defaults to False and has no Specified flag, so it is written on every send of this
        ''' header, whether or not it was assigned.
        ''' </summary>
        Private allowFieldTruncationField As Boolean
        
        Public Property allowFieldTruncation() As Boolean
            Get
                Return Me.allowFieldTruncationField
            End Get
            Set
                Me.allowFieldTruncationField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="urn:partner.soap.sforce.com"),  _
     System.Xml.Serialization.XmlRootAttribute(Namespace:="urn:partner.soap.sforce.com", IsNullable:=false)>  _
    Partial Public Class DebuggingHeader
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' Typed as the DebugLevel enumeration, which starts at its zero value. An enum is a value
        ''' type with no Specified flag, so that default member is written whenever the header is
        ''' sent.
        ''' </summary>
        Private debugLevelField As DebugLevel
        
        ''' <summary>
        ''' XmlSerializer writes the member's XML enumeration name, not its numeric value, so the
        ''' text on the wire follows how DebugLevel declares its members.
        ''' </summary>
        Public Property debugLevel() As DebugLevel
            Get
                Return Me.debugLevelField
            End Get
            Set
                Me.debugLevelField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="urn:partner.soap.sforce.com"),  _
     System.Xml.Serialization.XmlRootAttribute(Namespace:="urn:partner.soap.sforce.com", IsNullable:=false)>  _
    Partial Public Class MruHeader
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' Defaults to False and is written on every send, like the other unpaired Boolean headers
        ''' here.
        ''' </summary>
        Private updateMruField As Boolean
        
        Public Property updateMru() As Boolean
            Get
                Return Me.updateMruField
            End Get
            Set
                Me.updateMruField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="urn:partner.soap.sforce.com"),  _
     System.Xml.Serialization.XmlRootAttribute(Namespace:="urn:partner.soap.sforce.com", IsNullable:=false)>  _
    Partial Public Class QueryOptions
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' The integer starts at 0. It reaches the XML only while batchSizeFieldSpecified is True,
        ''' because XmlSerializer pairs the batchSize property with batchSizeSpecified by name.
        ''' </summary>
        Private batchSizeField As Integer
        
        Private batchSizeFieldSpecified As Boolean
        
        ''' <summary>
        ''' For example, batchSize = 200 with batchSizeSpecified left False sends a QueryOptions
        ''' element with no batchSize child. Setting batchSizeSpecified = True as well sends
        ''' batchSize 200. This setter does not raise the flag, so both must be set. No range check
        ''' is made, so 0 or a negative value is sent as given once it is specified.
        ''' </summary>
        Public Property batchSize() As Integer
            Get
                Return Me.batchSizeField
            End Get
            Set
                Me.batchSizeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML. When a QueryOptions element is read, the
        ''' serializer sets the flag to True only if a batchSize element was present, so the flag
        ''' also tells a reader whether a 0 came from the message or is only the default.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property batchSizeSpecified() As Boolean
            Get
                Return Me.batchSizeFieldSpecified
            End Get
            Set
                Me.batchSizeFieldSpecified = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="urn:partner.soap.sforce.com"),  _
     System.Xml.Serialization.XmlRootAttribute(Namespace:="urn:partner.soap.sforce.com", IsNullable:=false)>  _
    Partial Public Class DebuggingInfo
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' Holds the debugLog text as one string, stored whole with no trimming or size limit in
        ''' this class. A Nothing value leaves the element out.
        ''' </summary>
        Private debugLogField As String
        
        Public Property debugLog() As String
            Get
                Return Me.debugLogField
            End Get
            Set
                Me.debugLogField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, Namespace:="urn:partner.soap.sforce.com"),  _
     System.Xml.Serialization.XmlRootAttribute(Namespace:="urn:partner.soap.sforce.com", IsNullable:=false)>  _
    Partial Public Class PackageVersionHeader
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' Holds a reference to the assigned array, not a copy, so changes a caller makes to that
        ''' array after assigning it appear the next time the header is serialized.
        ''' </summary>
        Private packageVersionsField() As PackageVersion
        
        ''' <summary>
        ''' Naming the element on an array property makes XmlSerializer flatten it: each item
        ''' becomes its own packageVersions element directly under the header, with no wrapper
        ''' element. For example, two items give two sibling packageVersions elements, and a Nothing
        ''' array writes none.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("packageVersions")>  _
        Public Property packageVersions() As PackageVersion()
            Get
                Return Me.packageVersionsField
            End Get
            Set
                Me.packageVersionsField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class loginCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Stores the reference handed in by the completing call, not a copy; Result reads only
        ''' element 0, and any later elements are kept but never exposed.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly can build these arguments. The base constructor
        ''' stores exception, cancelled and userState, which back the inherited Error, Cancelled and
        ''' UserState properties.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As LoginResult
            Get
                ' Throws before any cast is tried: a TargetInvocationException wrapping Error when
                ' Error is set, otherwise an InvalidOperationException when the call was
                ' cancelled. A failed login therefore never hands back whatever results happens to
                ' hold.
                Me.RaiseExceptionIfNecessary
                ' If element 0 is Nothing the property returns Nothing. If it holds another type,
                ' an InvalidCastException follows. A Nothing results array gives a
                ' NullReferenceException instead.
                Return CType(Me.results(0),LoginResult)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class describeSObjectCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Reading Result is the intended way to get the typed value; the untyped array is private,
        ''' and no other member of this class exposes it.
        ''' </summary>
        Public ReadOnly Property Result() As DescribeSObjectResult
            Get
                Me.RaiseExceptionIfNecessary
                ' Nothing is cached: every read repeats the error check and the cast, so each read
                ' sees the current contents of the stored array.
                Return CType(Me.results(0),DescribeSObjectResult)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class describeSObjectsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Returns an array type, unlike the single DescribeSObjectResult of
        ''' describeSObjectCompletedEventArgs, so handlers for the two operations are not
        ''' interchangeable.
        ''' </summary>
        Public ReadOnly Property Result() As DescribeSObjectResult()
            Get
                Me.RaiseExceptionIfNecessary
                ' The cast target is an array type. Through array covariance, an array whose
                ' element type derives from DescribeSObjectResult also passes, while an Object()
                ' holding such items fails with InvalidCastException.
                Return CType(Me.results(0),DescribeSObjectResult())
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class describeGlobalCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class checks Error before Cancelled, so for a call that has both an
            ' exception and the cancelled flag, Result reports the exception.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As DescribeGlobalResult
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),DescribeGlobalResult)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class describeDataCategoryGroupsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' A results array of length zero passes the error check, and the read of element 0 then
        ''' throws IndexOutOfRangeException.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As DescribeDataCategoryGroupResult()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),DescribeDataCategoryGroupResult())
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class describeDataCategoryGroupStructuresCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As DescribeDataCategoryGroupStructureResult()
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the same array instance that sits in results(0), not a copy, so a
                ' handler that changes its elements changes what later readers of Result see.
                Return CType(Me.results(0),DescribeDataCategoryGroupStructureResult())
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class describeLayoutCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' userState is whatever object the caller supplied when it started the call. It is passed
        ''' through untouched, so a handler can match this completion to the request that began it.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As DescribeLayoutResult
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),DescribeLayoutResult)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class describeSoftphoneLayoutCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As DescribeSoftphoneLayoutResult
            Get
                ' Only Result enforces the error check. Error, Cancelled and UserState from the
                ' base class can be read freely after a failure, so a handler should inspect those
                ' to handle a failed call without catching an exception.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),DescribeSoftphoneLayoutResult)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class describeTabsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As DescribeTabSetResult()
            Get
                Me.RaiseExceptionIfNecessary
                ' Worked case: results = {tabs} with no error and no cancellation returns tabs,
                ' while results = {Nothing} returns Nothing without any exception. A read that
                ' does not throw is therefore no promise of a non-Nothing array.
                Return CType(Me.results(0),DescribeTabSetResult())
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class createCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' updateCompletedEventArgs returns the same SaveResult() type. The two classes differ only
        ''' in which operation raises them, so the result type alone does not tell the operations
        ''' apart.
        ''' </summary>
        Public ReadOnly Property Result() As SaveResult()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),SaveResult())
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class updateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' VB requires MyBase.New as the first statement, so the array is stored afterwards.
            ' The field is never reassigned, so Result always reads the array given here.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As SaveResult()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),SaveResult())
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class upsertCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As UpsertResult()
            Get
                Me.RaiseExceptionIfNecessary
                ' UpsertResult() is a separate type from the SaveResult() used by create and
                ' update, so a results(0) holding a SaveResult() would fail this cast with
                ' InvalidCastException.
                Return CType(Me.results(0),UpsertResult())
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class mergeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As MergeResult()
            Get
                ' The class carries DebuggerStepThrough, so the debugger does not step into this
                ' getter, and an exception rethrown here shows up at the handler's read of Result.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),MergeResult())
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class deleteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' exception is Nothing for a call that succeeded. When it is set, results may hold
        ''' anything, because Result throws before it reads the array.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As DeleteResult()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),DeleteResult())
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class undeleteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As UndeleteResult()
            Get
                ' The check runs in the getter, not in the constructor, so building arguments for
                ' a failed call never throws. The failure surfaces only when a handler asks for
                ' the result.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),UndeleteResult())
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class emptyRecycleBinCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Typed as Object(), so nothing checks the element type when the arguments are built; a
        ''' mismatch appears only when Result casts element 0.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As EmptyRecycleBinResult()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),EmptyRecycleBinResult())
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class retrieveCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As sObject()
            Get
                Me.RaiseExceptionIfNecessary
                ' The sObject() array is returned as stored, and its entries are not inspected
                ' here, so any Nothing entries reach the caller unchanged.
                Return CType(Me.results(0),sObject())
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class processCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Like the other array-returning Result properties here, this yields the whole array in
        ''' one read. Its length and order are whatever the completing call placed in results(0).
        ''' </summary>
        Public ReadOnly Property Result() As ProcessResult()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ProcessResult())
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class convertLeadCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' This class keeps no reference to the object that raised the event; apart from the
            ' base-class values, it holds only the results array.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As LeadConvertResult()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),LeadConvertResult())
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class invalidateSessionsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As InvalidateSessionsResult()
            Get
                Me.RaiseExceptionIfNecessary
                ' An empty InvalidateSessionsResult() array in element 0 is returned as an empty
                ' array, not as Nothing, since the cast leaves the value unchanged.
                Return CType(Me.results(0),InvalidateSessionsResult())
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class getDeletedCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Returns a single GetDeletedResult, not an array, so the cast fails with
        ''' InvalidCastException if element 0 holds an array of that type.
        ''' </summary>
        Public ReadOnly Property Result() As GetDeletedResult
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),GetDeletedResult)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class getUpdatedCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As GetUpdatedResult
            Get
                Me.RaiseExceptionIfNecessary
                ' Same shape as getDeletedCompletedEventArgs, but with its own result type, so a
                ' handler cannot reuse the other class's Result cast.
                Return CType(Me.results(0),GetUpdatedResult)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class queryCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' query, queryAll and queryMore all expose a QueryResult, so code that only reads Result
        ''' can treat the three completions alike, although their argument classes are distinct
        ''' types.
        ''' </summary>
        Public ReadOnly Property Result() As QueryResult
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),QueryResult)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class queryAllCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Identical in behavior to queryCompletedEventArgs.Result: the error check first, then a
        ''' cast of element 0 to QueryResult.
        ''' </summary>
        Public ReadOnly Property Result() As QueryResult
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),QueryResult)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class queryMoreCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' The value is returned the same way as for query and queryAll; nothing here links it to
        ''' the QueryResult of an earlier completion.
        ''' </summary>
        Public ReadOnly Property Result() As QueryResult
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),QueryResult)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class searchCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Returns one SearchResult object. A Nothing element 0 gives Nothing rather than an empty
        ''' result.
        ''' </summary>
        Public ReadOnly Property Result() As SearchResult
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),SearchResult)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class getServerTimestampCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' The timestamp result is returned as stored. This class performs no time-zone or clock
        ''' conversion on it.
        ''' </summary>
        Public ReadOnly Property Result() As GetServerTimestampResult
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),GetServerTimestampResult)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class setPasswordCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Like the other Result getters, this throws on error or cancellation before it touches
        ''' results, so a failed call never yields a stale or partial SetPasswordResult.
        ''' </summary>
        Public ReadOnly Property Result() As SetPasswordResult
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),SetPasswordResult)
            End Get
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class resetPasswordCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Last of the completion types here; it follows the same pattern, rethrowing failure or
        ''' cancellation and then casting element 0 to ResetPasswordResult.
        ''' </summary>
        Public ReadOnly Property Result() As ResetPasswordResult
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ResetPasswordResult)
            End Get
        End Property
    End Class
End Namespace
