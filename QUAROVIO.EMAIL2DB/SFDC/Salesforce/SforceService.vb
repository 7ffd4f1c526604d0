Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Salesforce

    ''' <summary>
    ''' Client for the partner SOAP API v24 (document/literal). Only the calls that SFDC makes are
    ''' here; each sends the headers that the service takes with it.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="SoapBinding", [Namespace]:="urn:partner.soap.sforce.com")>  _
    Partial Public Class SforceService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Filled by the caller and sent as a SOAP header with describeGlobal, describeSObjects,
        ''' create, update and query, the methods whose SoapHeader attribute names this field. login
        ''' has no header attribute, so it sends without this header and can run before the field is
        ''' set.
        ''' </summary>
        Public SessionHeaderValue As SessionHeader

        ''' <summary>
        ''' Sent as a SOAP header only with create and update, the two methods that name this field
        ''' in a SoapHeader attribute; the other calls never carry it.
        ''' </summary>
        Public AssignmentRuleHeaderValue As AssignmentRuleHeader

        ''' <summary>
        ''' Like the assignment-rule header, this is attached only to create and update, so setting
        ''' it has no effect on login, describe or query calls.
        ''' </summary>
        Public EmailHeaderValue As EmailHeader

        ''' <summary>
        ''' The endpoint comes from the application settings at construction. Because Url is an
        ''' ordinary property of the base proxy, code can point one instance at another server by
        ''' setting Url after New and before the first call.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.Url = Global.QUAROVIO.EMAIL2DB.My.MySettings.Default.EM2DBSFDC_Salesforce_SforceService
        End Sub

        ''' <summary>
        ''' The call carries only the user name and password, with no headers. Invoke returns the
        ''' response parts as an object array; with the wrapped parameter style the single "result"
        ''' element sits at index 0 and is cast to LoginResult.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="urn:partner.soap.sforce.com", ResponseNamespace:="urn:partner.soap.sforce.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function login(ByVal username As String, ByVal password As String) As <System.Xml.Serialization.XmlElementAttribute("result")> LoginResult
            Dim results() As Object = Me.Invoke("login", New Object() {username, password})
            Return CType(results(0), LoginResult)
        End Function

        <System.Web.Services.Protocols.SoapHeaderAttribute("SessionHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="urn:partner.soap.sforce.com", ResponseNamespace:="urn:partner.soap.sforce.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function describeGlobal() As <System.Xml.Serialization.XmlElementAttribute("result")> DescribeGlobalResult
            ' New Object(-1) {} is an empty argument array because describeGlobal takes no
            ' parameters, only the session header.
            Dim results() As Object = Me.Invoke("describeGlobal", New Object(-1) {})
            Return CType(results(0), DescribeGlobalResult)
        End Function

        <System.Web.Services.Protocols.SoapHeaderAttribute("SessionHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="urn:partner.soap.sforce.com", ResponseNamespace:="urn:partner.soap.sforce.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function describeSObjects(<System.Xml.Serialization.XmlElementAttribute("sObjectType")> ByVal sObjectType() As String) As <System.Xml.Serialization.XmlElementAttribute("result")> DescribeSObjectResult()
            ' The whole string array is one argument. The XmlElement attribute on the parameter
            ' writes each entry as its own sObjectType element, with no wrapping array element.
            Dim results() As Object = Me.Invoke("describeSObjects", New Object() {sObjectType})
            Return CType(results(0), DescribeSObjectResult())
        End Function

        <System.Web.Services.Protocols.SoapHeaderAttribute("SessionHeaderValue"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AssignmentRuleHeaderValue"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("EmailHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="urn:partner.soap.sforce.com", ResponseNamespace:="urn:partner.soap.sforce.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function create(<System.Xml.Serialization.XmlElementAttribute("sObjects")> ByVal sObjects() As sObject) As <System.Xml.Serialization.XmlElementAttribute("result")> SaveResult()
            ' The sObjects array goes out as repeated sObjects elements, together with the
            ' session, assignment-rule and email headers. The array of SaveResult comes back from
            ' index 0 of the response parts.
            Dim results() As Object = Me.Invoke("create", New Object() {sObjects})
            Return CType(results(0), SaveResult())
        End Function

        <System.Web.Services.Protocols.SoapHeaderAttribute("SessionHeaderValue"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("AssignmentRuleHeaderValue"),  _
         System.Web.Services.Protocols.SoapHeaderAttribute("EmailHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="urn:partner.soap.sforce.com", ResponseNamespace:="urn:partner.soap.sforce.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function update(<System.Xml.Serialization.XmlElementAttribute("sObjects")> ByVal sObjects() As sObject) As <System.Xml.Serialization.XmlElementAttribute("result")> SaveResult()
            ' Same shape as create: one argument holding the whole array, three headers, and a
            ' SaveResult array read from index 0.
            Dim results() As Object = Me.Invoke("update", New Object() {sObjects})
            Return CType(results(0), SaveResult())
        End Function

        <System.Web.Services.Protocols.SoapHeaderAttribute("SessionHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="urn:partner.soap.sforce.com", ResponseNamespace:="urn:partner.soap.sforce.com", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function query(ByVal queryString As String) As <System.Xml.Serialization.XmlElementAttribute("result")> QueryResult
            ' The query text is passed unchanged as the only argument, and index 0 of the response
            ' is cast to QueryResult.
            Dim results() As Object = Me.Invoke("query", New Object() {queryString})
            Return CType(results(0), QueryResult)
        End Function
    End Class

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Enum soapType
        ''' <summary>
        ''' XmlEnum gives each member the exact prefixed text used in the XML, so "xsd:string" reads
        ''' as xsdstring. Text that matches no member makes the XmlSerializer throw while reading
        ''' the response.
        ''' </summary>
        <System.Xml.Serialization.XmlEnumAttribute("tns:ID")> tnsID
        <System.Xml.Serialization.XmlEnumAttribute("xsd:base64Binary")> xsdbase64Binary
        <System.Xml.Serialization.XmlEnumAttribute("xsd:boolean")> xsdboolean
        <System.Xml.Serialization.XmlEnumAttribute("xsd:double")> xsddouble
        <System.Xml.Serialization.XmlEnumAttribute("xsd:int")> xsdint
        <System.Xml.Serialization.XmlEnumAttribute("xsd:string")> xsdstring
        <System.Xml.Serialization.XmlEnumAttribute("xsd:date")> xsddate
        <System.Xml.Serialization.XmlEnumAttribute("xsd:dateTime")> xsddateTime
        <System.Xml.Serialization.XmlEnumAttribute("xsd:time")> xsdtime
        <System.Xml.Serialization.XmlEnumAttribute("xsd:anyType")> xsdanyType
    End Enum

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Enum fieldType
        ''' <summary>
        ''' The brackets only escape VB keywords. Without an XmlEnum attribute, the XML text is the
        ''' member name as written, so "string", "boolean" and "date" map to these members.
        ''' </summary>
        [string]
        picklist
        multipicklist
        combobox
        reference
        base64
        [boolean]
        currency
        textarea
        int
        [double]
        percent
        phone
        id
        [date]
        datetime
        time
        url
        email
        encryptedstring
        datacategorygroupreference
        anyType
    End Enum

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Enum DebugLevel
        ''' <summary>
        ''' These members have no XmlEnum attribute, so the serializer reads and writes their names
        ''' exactly as spelled here.
        ''' </summary>
        None
        DebugOnly
        Db
    End Enum

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Enum EmailPriority
        ''' <summary>
        ''' As with the other plain enums, the member name is the XML text; the declared order only
        ''' sets the numeric values, starting at 0.
        ''' </summary>
        Highest
        High
        Normal
        Low
        Lowest
    End Enum

    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Enum layoutComponentType
        ''' <summary>
        ''' Values are matched by name, so a response carrying a component type not declared here
        ''' fails to deserialize.
        ''' </summary>
        Field
        Separator
        SControl
        EmptySpace
    End Enum

    ''' <summary>
    ''' The status codes of the errors that the create, update and query results carry.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Enum StatusCode
        ''' <summary>
        ''' Each member name is the literal status-code text in the response. Any code returned by
        ''' the service that is not in this list raises an exception when the result is read, rather
        ''' than yielding a default.
        ''' </summary>
        CANNOT_INSERT_UPDATE_ACTIVATE_ENTITY
        DUPLICATE_VALUE
        ENTITY_IS_DELETED
        FIELD_CUSTOM_VALIDATION_EXCEPTION
        FIELD_INTEGRITY_EXCEPTION
        INSUFFICIENT_ACCESS_ON_CROSS_REFERENCE_ENTITY
        INSUFFICIENT_ACCESS_OR_READONLY
        INVALID_CROSS_REFERENCE_KEY
        INVALID_EMAIL_ADDRESS
        INVALID_FIELD
        INVALID_FIELD_FOR_INSERT_UPDATE
        INVALID_ID_FIELD
        INVALID_OR_NULL_FOR_RESTRICTED_PICKLIST
        INVALID_SESSION_ID
        INVALID_TYPE
        INVALID_TYPE_ON_FIELD_IN_RECORD
        MALFORMED_ID
        REQUIRED_FIELD_MISSING
        STORAGE_LIMIT_EXCEEDED
        STRING_TOO_LONG
        UNKNOWN_EXCEPTION
    End Enum
End Namespace
