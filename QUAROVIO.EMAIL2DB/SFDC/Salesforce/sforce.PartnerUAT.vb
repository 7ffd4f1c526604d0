' Defines plain data classes that XmlSerializer maps to and from elements in the partner SOAP
' namespace declared on each class. They cover result records for delete, merge, upsert and save
' calls, one merge request, and nested description trees for tabs, softphone layouts, page
' layouts, picklists and data categories. Each class keeps private backing fields behind get/set
' properties that only store and return values, so all mapping behaviour comes from the
' serialization attributes. Outer types reach inner ones through array properties, for example
' DescribeLayoutResult to DescribeLayout to DescribeLayoutSection to DescribeLayoutRow to
' DescribeLayoutItem to DescribeLayoutComponent, and the serializer walks that chain in both
' directions. Instances share no state, and the only ordering need is that a request object is
' filled before it is serialized.
Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Salesforce
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Partial Public Class DeleteResult
        
        ''' <summary>
        ''' The field has no initializer, so a new DeleteResult holds Nothing here until the
        ''' serializer or a caller assigns an array. Elements named errors are read as a flat
        ''' repeated list, one array entry per element, with no wrapper element around them.
        ''' </summary>
        Private errorsField() As [Error]
        
        Private idField As String
        
        Private successField As Boolean
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("errors", IsNullable:=true)>  _
        Public Property errors() As [Error]()
            Get
                ' Returns the stored array reference itself, so a caller who changes an entry
                ' changes what this result holds. Because IsNullable is set on this element, a
                ' Nothing entry inside the array is written as an errors element marked xsi:nil
                ' rather than being dropped.
                Return Me.errorsField
            End Get
            Set
                Me.errorsField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property id() As String
            Get
                ' With IsNullable set, a Nothing id is written as an empty element marked xsi:nil
                ' instead of being left out. A nil id element in a reply reads back as Nothing, so
                ' callers must test for Nothing before using the value.
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property success() As Boolean
            Get
                ' No attribute is applied, so the element name is the property name. A Boolean
                ' cannot be Nothing: if the reply has no success element, the field keeps its
                ' default False, and a caller testing this flag treats that result as a failure.
                Return Me.successField
            End Get
            Set
                Me.successField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Partial Public Class MergeResult
        
        ''' <summary>
        ''' Unlike DeleteResult.errors, the errors element here has no IsNullable setting. Nothing
        ''' entries in the array are therefore skipped on write rather than sent as nil elements, so
        ''' the count of written elements can be lower than the array length.
        ''' </summary>
        Private errorsField() As [Error]
        
        Private idField As String
        
        ''' <summary>
        ''' Each merged id is its own mergedRecordIds element with no wrapper. For example, two such
        ''' elements in a reply become a two-entry array in document order. The field starts as
        ''' Nothing, so check it before looping.
        ''' </summary>
        Private mergedRecordIdsField() As String
        
        Private successField As Boolean
        
        ''' <summary>
        ''' Same flat shape as mergedRecordIds. Nothing in this class ties the length of this array
        ''' to the length of mergedRecordIds or to the success flag; each array is kept exactly as
        ''' read.
        ''' </summary>
        Private updatedRelatedIdsField() As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("errors")>  _
        Public Property errors() As [Error]()
            Get
                Return Me.errorsField
            End Get
            Set
                Me.errorsField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("mergedRecordIds")>  _
        Public Property mergedRecordIds() As String()
            Get
                Return Me.mergedRecordIdsField
            End Get
            Set
                Me.mergedRecordIdsField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property success() As Boolean
            Get
                ' The success flag is stored apart from errors, and nothing here enforces that
                ' False comes with a non-empty errors array or that True comes with an empty one.
                ' Both must be checked separately.
                Return Me.successField
            End Get
            Set
                Me.successField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("updatedRelatedIds")>  _
        Public Property updatedRelatedIds() As String()
            Get
                Return Me.updatedRelatedIdsField
            End Get
            Set
                Me.updatedRelatedIdsField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Partial Public Class MergeRequest
        
        ''' <summary>
        ''' Written as one nested masterRecord element whose content comes from the sObject type's
        ''' own serialization mapping. If it is left as Nothing, no masterRecord element is written,
        ''' because no IsNullable setting is applied.
        ''' </summary>
        Private masterRecordField As sObject
        
        ''' <summary>
        ''' The caller fills this before the request is serialized. Each string becomes its own
        ''' recordToMergeIds element, in array order. A Nothing array writes no elements at all, and
        ''' an empty array also writes none.
        ''' </summary>
        Private recordToMergeIdsField() As String
        
        '''<remarks/>
        Public Property masterRecord() As sObject
            Get
                Return Me.masterRecordField
            End Get
            Set
                Me.masterRecordField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("recordToMergeIds")>  _
        Public Property recordToMergeIds() As String()
            Get
                ' Returns the live array. Edits made to its entries after assignment and before
                ' serialization still reach the outgoing message, because no copy is taken.
                Return Me.recordToMergeIdsField
            End Get
            Set
                Me.recordToMergeIdsField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Partial Public Class UpsertResult
        
        ''' <summary>
        ''' The created flag is separate from success. Both default to False, so a reply that lacks
        ''' both elements reads as neither created nor successful. The two flags must be read
        ''' together to tell an insert from an update.
        ''' </summary>
        Private createdField As Boolean
        
        Private errorsField() As [Error]
        
        Private idField As String
        
        Private successField As Boolean
        
        '''<remarks/>
        Public Property created() As Boolean
            Get
                Return Me.createdField
            End Get
            Set
                Me.createdField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("errors")>  _
        Public Property errors() As [Error]()
            Get
                ' The errors elements form a flat list. No IsNullable is set, so Nothing entries
                ' are skipped when writing. An UpsertResult with no errors elements keeps whatever
                ' value the field held before, which is Nothing for a fresh instance.
                Return Me.errorsField
            End Get
            Set
                Me.errorsField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property id() As String
            Get
                ' A nil id element reads back as Nothing, and a Nothing id is written as a nil
                ' element rather than being omitted. Both effects come from IsNullable.
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property success() As Boolean
            Get
                ' Without a success element the field stays False. No link to created or errors is
                ' enforced here.
                Return Me.successField
            End Get
            Set
                Me.successField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Partial Public Class SaveResult
        
        ''' <summary>
        ''' Same shape as UpsertResult without the created flag. Errors are a flat list in which
        ''' Nothing entries are skipped on write.
        ''' </summary>
        Private errorsField() As [Error]
        
        Private idField As String
        
        Private successField As Boolean
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("errors")>  _
        Public Property errors() As [Error]()
            Get
                Return Me.errorsField
            End Get
            Set
                Me.errorsField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property id() As String
            Get
                ' IsNullable makes a Nothing id appear as a nil element. On read, a nil element
                ' gives Nothing rather than an empty string.
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property success() As Boolean
            Get
                ' A Boolean with no attribute: it is mapped to a success element, and it defaults
                ' to False when that element is absent.
                Return Me.successField
            End Get
            Set
                Me.successField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Partial Public Class DescribeTab
        
        ''' <summary>
        ''' Defaults to False, so a tab description that has no custom element reads the same as one
        ''' that explicitly says false.
        ''' </summary>
        Private customField As Boolean
        
        ''' <summary>
        ''' A plain string element. Because IsNullable is not set, a Nothing value is left out of
        ''' the written XML entirely. The value is not checked as a well-formed address.
        ''' </summary>
        Private iconUrlField As String
        
        Private labelField As String
        
        Private miniIconUrlField As String
        
        Private sobjectNameField As String
        
        Private urlField As String
        
        '''<remarks/>
        Public Property custom() As Boolean
            Get
                Return Me.customField
            End Get
            Set
                Me.customField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property iconUrl() As String
            Get
                Return Me.iconUrlField
            End Get
            Set
                Me.iconUrlField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property label() As String
            Get
                ' The label is stored as received. An absent element leaves it as Nothing rather
                ' than an empty string.
                Return Me.labelField
            End Get
            Set
                Me.labelField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property miniIconUrl() As String
            Get
                Return Me.miniIconUrlField
            End Get
            Set
                Me.miniIconUrlField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property sobjectName() As String
            Get
                ' This is the only member of DescribeTab marked IsNullable. A Nothing sobjectName
                ' is written as a nil element, while the other string members are simply omitted
                ' when Nothing.
                Return Me.sobjectNameField
            End Get
            Set
                Me.sobjectNameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property url() As String
            Get
                Return Me.urlField
            End Get
            Set
                ' Stored unchecked, like iconUrl and miniIconUrl. All three are independent
                ' strings, and no relation between them is enforced.
                Me.urlField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Partial Public Class DescribeTabSetResult
        
        Private labelField As String
        
        Private logoUrlField As String
        
        ''' <summary>
        ''' Backs the bracketed namespace property. The element read and written is named namespace.
        ''' </summary>
        Private namespaceField As String
        
        Private selectedField As Boolean
        
        ''' <summary>
        ''' Holds the DescribeTab entries of this set. Each tabs element in the XML becomes one
        ''' entry, in order, with no wrapper element.
        ''' </summary>
        Private tabsField() As DescribeTab
        
        '''<remarks/>
        Public Property label() As String
            Get
                Return Me.labelField
            End Get
            Set
                Me.labelField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property logoUrl() As String
            Get
                Return Me.logoUrlField
            End Get
            Set
                Me.logoUrlField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property [namespace]() As String
            Get
                ' The property name is bracketed because Namespace is a reserved word in Visual
                ' Basic. The brackets let it serve as an identifier while the element name stays
                ' namespace.
                Return Me.namespaceField
            End Get
            Set
                Me.namespaceField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property selected() As Boolean
            Get
                ' Defaults to False. Nothing in this class checks that at most one tab set in a
                ' reply has selected set to True.
                Return Me.selectedField
            End Get
            Set
                Me.selectedField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("tabs")>  _
        Public Property tabs() As DescribeTab()
            Get
                ' Returns the stored array of tabs, which is Nothing until assigned. Loops over it
                ' need a Nothing check.
                Return Me.tabsField
            End Get
            Set
                Me.tabsField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Partial Public Class DescribeSoftphoneLayoutItem
        
        ''' <summary>
        ''' The only member of DescribeSoftphoneLayoutItem. It maps to a single itemApiName child
        ''' element.
        ''' </summary>
        Private itemApiNameField As String
        
        '''<remarks/>
        Public Property itemApiName() As String
            Get
                Return Me.itemApiNameField
            End Get
            Set
                Me.itemApiNameField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Partial Public Class DescribeSoftphoneLayoutSection
        
        Private entityApiNameField As String
        
        ''' <summary>
        ''' Each items element becomes one DescribeSoftphoneLayoutItem, in document order, with no
        ''' wrapper. The field is Nothing until assigned.
        ''' </summary>
        Private itemsField() As DescribeSoftphoneLayoutItem
        
        '''<remarks/>
        Public Property entityApiName() As String
            Get
                Return Me.entityApiNameField
            End Get
            Set
                Me.entityApiNameField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("items")>  _
        Public Property items() As DescribeSoftphoneLayoutItem()
            Get
                ' Returns the live array, so changes to its entries are seen by every holder of
                ' this section.
                Return Me.itemsField
            End Get
            Set
                Me.itemsField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Partial Public Class DescribeSoftphoneScreenPopOption
        
        ''' <summary>
        ''' matchType, screenPopData and screenPopType are free strings. None of them is checked
        ''' against a fixed set of values, so any text in the reply is kept as is.
        ''' </summary>
        Private matchTypeField As String
        
        Private screenPopDataField As String
        
        Private screenPopTypeField As String
        
        '''<remarks/>
        Public Property matchType() As String
            Get
                Return Me.matchTypeField
            End Get
            Set
                Me.matchTypeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property screenPopData() As String
            Get
                Return Me.screenPopDataField
            End Get
            Set
                Me.screenPopDataField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property screenPopType() As String
            Get
                Return Me.screenPopTypeField
            End Get
            Set
                Me.screenPopTypeField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Partial Public Class DescribeSoftphoneLayoutInfoField
        
        Private nameField As String
        
        '''<remarks/>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Partial Public Class DescribeSoftphoneLayoutCallType
        
        ''' <summary>
        ''' DescribeSoftphoneLayoutCallType groups three flat arrays, infoFields, screenPopOptions
        ''' and sections, plus two strings. Each array is filled from its own repeated element name,
        ''' and an absent name leaves that array as Nothing.
        ''' </summary>
        Private infoFieldsField() As DescribeSoftphoneLayoutInfoField
        
        Private nameField As String
        
        Private screenPopOptionsField() As DescribeSoftphoneScreenPopOption
        
        ''' <summary>
        ''' A plain string that is not checked here. A Nothing value is omitted on write.
        ''' </summary>
        Private screenPopsOpenWithinField As String
        
        Private sectionsField() As DescribeSoftphoneLayoutSection
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("infoFields")>  _
        Public Property infoFields() As DescribeSoftphoneLayoutInfoField()
            Get
                Return Me.infoFieldsField
            End Get
            Set
                Me.infoFieldsField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("screenPopOptions")>  _
        Public Property screenPopOptions() As DescribeSoftphoneScreenPopOption()
            Get
                Return Me.screenPopOptionsField
            End Get
            Set
                Me.screenPopOptionsField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property screenPopsOpenWithin() As String
            Get
                Return Me.screenPopsOpenWithinField
            End Get
            Set
                Me.screenPopsOpenWithinField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("sections")>  _
        Public Property sections() As DescribeSoftphoneLayoutSection()
            Get
                ' Sections lead on to items, and this call type sits under
                ' DescribeSoftphoneLayoutResult.callTypes. That chain is how a reply's softphone
                ' layout tree is rebuilt.
                Return Me.sectionsField
            End Get
            Set
                Me.sectionsField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Partial Public Class DescribeSoftphoneLayoutResult
        
        ''' <summary>
        ''' The root of the softphone layout tree: callTypes, then sections, then items. Each level
        ''' is a flat repeated element holding the next type down.
        ''' </summary>
        Private callTypesField() As DescribeSoftphoneLayoutCallType
        
        Private idField As String
        
        Private nameField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("callTypes")>  _
        Public Property callTypes() As DescribeSoftphoneLayoutCallType()
            Get
                Return Me.callTypesField
            End Get
            Set
                Me.callTypesField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Partial Public Class PicklistForRecordType
        
        ''' <summary>
        ''' Names the picklist that the entries in picklistValues belong to. The pairing exists only
        ''' because both live in the same PicklistForRecordType instance.
        ''' </summary>
        Private picklistNameField As String
        
        ''' <summary>
        ''' Entries come from repeated picklistValues elements. IsNullable means a nil element
        ''' becomes a Nothing entry in the array, and a Nothing entry is written back as nil, so
        ''' loops over these entries must allow for Nothing.
        ''' </summary>
        Private picklistValuesField() As PicklistEntry
        
        '''<remarks/>
        Public Property picklistName() As String
            Get
                Return Me.picklistNameField
            End Get
            Set
                Me.picklistNameField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("picklistValues", IsNullable:=true)>  _
        Public Property picklistValues() As PicklistEntry()
            Get
                Return Me.picklistValuesField
            End Get
            Set
                Me.picklistValuesField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Partial Public Class PicklistEntry
        
        ''' <summary>
        ''' active and defaultValue both default to False when their elements are absent, so a
        ''' missing element cannot be told apart from an explicit false.
        ''' </summary>
        Private activeField As Boolean
        
        Private defaultValueField As Boolean
        
        Private labelField As String
        
        ''' <summary>
        ''' Marked base64Binary, so the bytes travel as base64 text inside one validFor element and
        ''' are decoded back to a byte array on read. This class stores the bytes without
        ''' interpreting them.
        ''' </summary>
        Private validForField() As Byte
        
        Private valueField As String
        
        '''<remarks/>
        Public Property active() As Boolean
            Get
                Return Me.activeField
            End Get
            Set
                Me.activeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property defaultValue() As Boolean
            Get
                Return Me.defaultValueField
            End Get
            Set
                Me.defaultValueField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property label() As String
            Get
                ' IsNullable makes a Nothing label go out as a nil element. A nil element in a
                ' reply comes back as Nothing.
                Return Me.labelField
            End Get
            Set
                Me.labelField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")>  _
        Public Property validFor() As Byte()
            Get
                ' Returns the stored byte array itself. Changing a byte in it changes this entry's
                ' data.
                Return Me.validForField
            End Get
            Set
                Me.validForField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property value() As String
            Get
                Return Me.valueField
            End Get
            Set
                ' Inside this Set block, value refers to the implicit setter parameter rather than
                ' to the property of the same name. The line therefore stores the incoming
                ' argument instead of calling the property again.
                Me.valueField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Partial Public Class RecordTypeMapping
        
        Private availableField As Boolean
        
        ''' <summary>
        ''' Defaults to False. No code here checks that exactly one mapping in
        ''' DescribeLayoutResult.recordTypeMappings has this set.
        ''' </summary>
        Private defaultRecordTypeMappingField As Boolean
        
        Private layoutIdField As String
        
        Private nameField As String
        
        ''' <summary>
        ''' Each picklistsForRecordType element becomes one entry. With IsNullable, nil elements are
        ''' kept as Nothing entries, so callers must skip those before reading picklistName.
        ''' </summary>
        Private picklistsForRecordTypeField() As PicklistForRecordType
        
        Private recordTypeIdField As String
        
        '''<remarks/>
        Public Property available() As Boolean
            Get
                Return Me.availableField
            End Get
            Set
                Me.availableField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property defaultRecordTypeMapping() As Boolean
            Get
                Return Me.defaultRecordTypeMappingField
            End Get
            Set
                Me.defaultRecordTypeMappingField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property layoutId() As String
            Get
                ' Stored as plain text. A Nothing value is omitted on write because no IsNullable
                ' is set.
                Return Me.layoutIdField
            End Get
            Set
                Me.layoutIdField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("picklistsForRecordType", IsNullable:=true)>  _
        Public Property picklistsForRecordType() As PicklistForRecordType()
            Get
                Return Me.picklistsForRecordTypeField
            End Get
            Set
                Me.picklistsForRecordTypeField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property recordTypeId() As String
            Get
                ' IsNullable means a Nothing recordTypeId is sent as a nil element and read back
                ' as Nothing, which is different from an empty string.
                Return Me.recordTypeIdField
            End Get
            Set
                Me.recordTypeIdField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Partial Public Class RelatedListSort
        
        ''' <summary>
        ''' Defaults to False when the ascending element is absent.
        ''' </summary>
        Private ascendingField As Boolean
        
        Private columnField As String
        
        '''<remarks/>
        Public Property ascending() As Boolean
            Get
                Return Me.ascendingField
            End Get
            Set
                Me.ascendingField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property column() As String
            Get
                ' The column name is held as a plain string. It is not checked against the columns
                ' array of the owning RelatedList.
                Return Me.columnField
            End Get
            Set
                Me.columnField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Partial Public Class RelatedListColumn
        
        Private fieldField As String
        
        Private formatField As String
        
        Private labelField As String
        
        Private nameField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property field() As String
            Get
                ' field and format are both IsNullable, so Nothing values are written as nil
                ' elements. label and name in this class are simply left out when Nothing.
                Return Me.fieldField
            End Get
            Set
                Me.fieldField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property format() As String
            Get
                Return Me.formatField
            End Get
            Set
                Me.formatField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property label() As String
            Get
                ' Only label and name of RelatedListColumn drop out of the written XML when
                ' Nothing. That behaviour differs from field and format.
                Return Me.labelField
            End Get
            Set
                Me.labelField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Partial Public Class RelatedList
        
        ''' <summary>
        ''' Each columns element becomes one RelatedListColumn. This array property shares its name
        ''' with the Integer columns property of DescribeLayoutSection but has a different shape.
        ''' </summary>
        Private columnsField() As RelatedListColumn
        
        Private customField As Boolean
        
        Private fieldField As String
        
        Private labelField As String
        
        ''' <summary>
        ''' An Integer that defaults to 0 when the limitRows element is absent, so a missing value
        ''' reads the same as an explicit 0.
        ''' </summary>
        Private limitRowsField As Integer
        
        Private nameField As String
        
        Private sobjectField As String
        
        ''' <summary>
        ''' Each sort element becomes one RelatedListSort, kept in document order. With two sort
        ''' elements, sort(0) is the first one read.
        ''' </summary>
        Private sortField() As RelatedListSort
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("columns")>  _
        Public Property columns() As RelatedListColumn()
            Get
                Return Me.columnsField
            End Get
            Set
                Me.columnsField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property custom() As Boolean
            Get
                Return Me.customField
            End Get
            Set
                Me.customField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property field() As String
            Get
                Return Me.fieldField
            End Get
            Set
                Me.fieldField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property label() As String
            Get
                Return Me.labelField
            End Get
            Set
                Me.labelField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property limitRows() As Integer
            Get
                Return Me.limitRowsField
            End Get
            Set
                Me.limitRowsField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property sobject() As String
            Get
                ' IsNullable sends a Nothing sobject as a nil element. The sobject property of
                ' DescribeDataCategoryGroupStructureResult is instead omitted when Nothing.
                Return Me.sobjectField
            End Get
            Set
                Me.sobjectField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("sort")>  _
        Public Property sort() As RelatedListSort()
            Get
                Return Me.sortField
            End Get
            Set
                Me.sortField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Partial Public Class DescribeLayoutComponent
        
        ''' <summary>
        ''' displayLines and tabOrder are Integers that default to 0 when their elements are absent.
        ''' </summary>
        Private displayLinesField As Integer
        
        Private tabOrderField As Integer
        
        ''' <summary>
        ''' Holds a layoutComponentType enum value. XmlSerializer matches the element text to an
        ''' enum member name, and text that matches no member makes deserialization throw instead of
        ''' storing a default.
        ''' </summary>
        Private typeField As layoutComponentType
        
        Private valueField As String
        
        '''<remarks/>
        Public Property displayLines() As Integer
            Get
                Return Me.displayLinesField
            End Get
            Set
                Me.displayLinesField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property tabOrder() As Integer
            Get
                Return Me.tabOrderField
            End Get
            Set
                Me.tabOrderField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property type() As layoutComponentType
            Get
                ' Returns the enum value as stored. A fresh instance holds the enum's zero value
                ' until it is assigned.
                Return Me.typeField
            End Get
            Set
                Me.typeField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property value() As String
            Get
                Return Me.valueField
            End Get
            Set
                ' As in PicklistEntry.value, the value named inside Set is the implicit parameter,
                ' so this assignment stores the incoming text.
                Me.valueField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Partial Public Class DescribeLayoutItem
        
        ''' <summary>
        ''' editable, placeholder and required default to False, so an absent element leaves each of
        ''' them False.
        ''' </summary>
        Private editableField As Boolean
        
        Private labelField As String
        
        ''' <summary>
        ''' Each layoutComponents element becomes one DescribeLayoutComponent. The array is the
        ''' bottom level of the page layout tree.
        ''' </summary>
        Private layoutComponentsField() As DescribeLayoutComponent
        
        Private placeholderField As Boolean
        
        Private requiredField As Boolean
        
        '''<remarks/>
        Public Property editable() As Boolean
            Get
                Return Me.editableField
            End Get
            Set
                Me.editableField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property label() As String
            Get
                ' IsNullable keeps a nil label as Nothing and writes Nothing back as nil.
                Return Me.labelField
            End Get
            Set
                Me.labelField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("layoutComponents")>  _
        Public Property layoutComponents() As DescribeLayoutComponent()
            Get
                Return Me.layoutComponentsField
            End Get
            Set
                Me.layoutComponentsField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property placeholder() As Boolean
            Get
                Return Me.placeholderField
            End Get
            Set
                Me.placeholderField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property required() As Boolean
            Get
                Return Me.requiredField
            End Get
            Set
                Me.requiredField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Partial Public Class DescribeLayoutRow
        
        Private layoutItemsField() As DescribeLayoutItem
        
        ''' <summary>
        ''' The count is stored apart from layoutItems and is not recomputed. For example, if
        ''' numItems reads 2 and three layoutItems elements arrive, both values stay as read.
        ''' </summary>
        Private numItemsField As Integer
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("layoutItems")>  _
        Public Property layoutItems() As DescribeLayoutItem()
            Get
                ' Returns the live array of items for this row. A row with no layoutItems elements
                ' keeps Nothing here.
                Return Me.layoutItemsField
            End Get
            Set
                Me.layoutItemsField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property numItems() As Integer
            Get
                Return Me.numItemsField
            End Get
            Set
                Me.numItemsField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Partial Public Class DescribeLayoutSection
        
        ''' <summary>
        ''' columns and rows are Integers kept apart from layoutRows. If rows reads 2 while three
        ''' layoutRows elements arrive, nothing here reconciles them.
        ''' </summary>
        Private columnsField As Integer
        
        Private headingField As String
        
        Private layoutRowsField() As DescribeLayoutRow
        
        Private rowsField As Integer
        
        ''' <summary>
        ''' useCollapsibleSection and useHeading both default to False when their elements are
        ''' missing.
        ''' </summary>
        Private useCollapsibleSectionField As Boolean
        
        Private useHeadingField As Boolean
        
        '''<remarks/>
        Public Property columns() As Integer
            Get
                Return Me.columnsField
            End Get
            Set
                Me.columnsField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property heading() As String
            Get
                ' A Nothing heading is omitted on write, since no IsNullable is set.
                Return Me.headingField
            End Get
            Set
                Me.headingField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("layoutRows")>  _
        Public Property layoutRows() As DescribeLayoutRow()
            Get
                ' Each layoutRows element becomes one DescribeLayoutRow, in document order,
                ' forming the middle level of the layout tree.
                Return Me.layoutRowsField
            End Get
            Set
                Me.layoutRowsField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property rows() As Integer
            Get
                Return Me.rowsField
            End Get
            Set
                Me.rowsField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property useCollapsibleSection() As Boolean
            Get
                Return Me.useCollapsibleSectionField
            End Get
            Set
                Me.useCollapsibleSectionField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property useHeading() As Boolean
            Get
                Return Me.useHeadingField
            End Get
            Set
                Me.useHeadingField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Partial Public Class DescribeLayoutButton
        
        ''' <summary>
        ''' Defaults to False, so a button with no custom element reads as not custom.
        ''' </summary>
        Private customField As Boolean
        
        Private labelField As String
        
        Private nameField As String
        
        '''<remarks/>
        Public Property custom() As Boolean
            Get
                Return Me.customField
            End Get
            Set
                Me.customField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property label() As String
            Get
                ' Both label and name of a button are IsNullable, so each is written as a nil
                ' element when Nothing.
                Return Me.labelField
            End Get
            Set
                Me.labelField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Partial Public Class DescribeLayout
        
        ''' <summary>
        ''' Unlike the other arrays in this file, this one uses XmlArrayItemAttribute, so it is
        ''' serialized as a wrapped list.
        ''' </summary>
        Private buttonLayoutSectionField() As DescribeLayoutButton
        
        ''' <summary>
        ''' detailLayoutSections and editLayoutSections use the same section type but are filled
        ''' from different element names, so each keeps its own sections.
        ''' </summary>
        Private detailLayoutSectionsField() As DescribeLayoutSection
        
        Private editLayoutSectionsField() As DescribeLayoutSection
        
        Private idField As String
        
        Private relatedListsField() As RelatedList
        
        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("detailButtons", IsNullable:=false)>  _
        Public Property buttonLayoutSection() As DescribeLayoutButton()
            Get
                ' Two buttons are written as one buttonLayoutSection element containing two
                ' detailButtons elements. Item IsNullable is False, so Nothing entries are
                ' skipped, and a Nothing array writes no wrapper.
                Return Me.buttonLayoutSectionField
            End Get
            Set
                Me.buttonLayoutSectionField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("detailLayoutSections")>  _
        Public Property detailLayoutSections() As DescribeLayoutSection()
            Get
                Return Me.detailLayoutSectionsField
            End Get
            Set
                Me.detailLayoutSectionsField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("editLayoutSections")>  _
        Public Property editLayoutSections() As DescribeLayoutSection()
            Get
                ' The edit sections are read independently of detailLayoutSections. An absent
                ' element name leaves this array as Nothing even when the detail array is filled.
                Return Me.editLayoutSectionsField
            End Get
            Set
                Me.editLayoutSectionsField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("relatedLists")>  _
        Public Property relatedLists() As RelatedList()
            Get
                ' Each relatedLists element becomes one RelatedList carrying its own columns and
                ' sort arrays.
                Return Me.relatedListsField
            End Get
            Set
                Me.relatedListsField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Partial Public Class DescribeLayoutResult
        
        ''' <summary>
        ''' The top of the page layout tree. Each layouts element becomes one DescribeLayout, in
        ''' document order.
        ''' </summary>
        Private layoutsField() As DescribeLayout
        
        ''' <summary>
        ''' Mappings are stored as a separate flat list beside layouts. No link between a mapping
        ''' and a layout is made by this class.
        ''' </summary>
        Private recordTypeMappingsField() As RecordTypeMapping
        
        ''' <summary>
        ''' Defaults to False when the element is absent.
        ''' </summary>
        Private recordTypeSelectorRequiredField As Boolean
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("layouts")>  _
        Public Property layouts() As DescribeLayout()
            Get
                Return Me.layoutsField
            End Get
            Set
                Me.layoutsField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("recordTypeMappings")>  _
        Public Property recordTypeMappings() As RecordTypeMapping()
            Get
                Return Me.recordTypeMappingsField
            End Get
            Set
                Me.recordTypeMappingsField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property recordTypeSelectorRequired() As Boolean
            Get
                Return Me.recordTypeSelectorRequiredField
            End Get
            Set
                Me.recordTypeSelectorRequiredField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Partial Public Class DataCategory
        
        ''' <summary>
        ''' DataCategory refers to its own type, which builds a tree of unbounded depth. Code that
        ''' walks it recursively must stop where childCategories is Nothing.
        ''' </summary>
        Private childCategoriesField() As DataCategory
        
        Private labelField As String
        
        Private nameField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("childCategories")>  _
        Public Property childCategories() As DataCategory()
            Get
                ' Returns the live child array. Each childCategories element nested inside a
                ' category element becomes one child, in document order.
                Return Me.childCategoriesField
            End Get
            Set
                Me.childCategoriesField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property label() As String
            Get
                Return Me.labelField
            End Get
            Set
                Me.labelField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property name() As String
            Get
                ' name and label are plain strings, and both are omitted on write when Nothing.
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Partial Public Class DescribeDataCategoryGroupStructureResult
        
        Private descriptionField As String
        
        Private labelField As String
        
        Private nameField As String
        
        ''' <summary>
        ''' A plain string with no IsNullable, so a Nothing value drops out of the written XML.
        ''' </summary>
        Private sobjectField As String
        
        ''' <summary>
        ''' Holds the root categories of the group. Each topCategories element is one root, and
        ''' deeper levels hang from it through DataCategory.childCategories.
        ''' </summary>
        Private topCategoriesField() As DataCategory
        
        '''<remarks/>
        Public Property description() As String
            Get
                Return Me.descriptionField
            End Get
            Set
                Me.descriptionField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property label() As String
            Get
                Return Me.labelField
            End Get
            Set
                Me.labelField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
        
        '''<remarks/>
        Public Property sobject() As String
            Get
                Return Me.sobjectField
            End Get
            Set
                Me.sobjectField = value
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("topCategories")>  _
        Public Property topCategories() As DataCategory()
            Get
                Return Me.topCategoriesField
            End Get
            Set
                ' Stores the caller's array reference directly, so later edits to that array show
                ' through this result.
                Me.topCategoriesField = value
            End Set
        End Property
    End Class
    
End Namespace
