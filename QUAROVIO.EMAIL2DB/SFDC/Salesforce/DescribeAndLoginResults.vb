Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Salesforce
    
    ''' <summary>
    ''' Each public property name is the XML element name, and the XmlType namespace must equal the
    ''' service's namespace. Renaming a property or changing the namespace stops the serializer from
    ''' matching incoming elements. Unmatched elements are skipped without error, so the property
    ''' just keeps its default.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Class DataCategoryGroupSobjectTypePair
        Inherits Object
        
        ''' <summary>
        ''' Holds the text for dataCategoryGroupName. It starts as Nothing, and because the property
        ''' has no IsNullable setting, a Nothing value is left out of the XML on write rather than
        ''' sent as xsi:nil.
        ''' </summary>
        Private dataCategoryGroupNameField As String
        
        ''' <summary>
        ''' Holds the sobject text paired with the group name. The two strings are independent, so
        ''' one can be set while the other stays Nothing, and only the set one goes on the wire.
        ''' </summary>
        Private sobjectField As String
        
        ''' <summary>
        ''' The accessors pass values straight through with no trimming or checks, so an empty
        ''' string and Nothing stay different. The empty string is written as an empty element;
        ''' Nothing is not written at all.
        ''' </summary>
        Public Property dataCategoryGroupName() As String
            Get
                Return Me.dataCategoryGroupNameField
            End Get
            Set
                Me.dataCategoryGroupNameField = value
            End Set
        End Property
        
        ''' <summary>
        ''' With no XmlElement attribute, the element name comes from the property name as written,
        ''' so "sobject" must keep this exact casing to match the incoming element.
        ''' </summary>
        Public Property sobject() As String
            Get
                Return Me.sobjectField
            End Get
            Set
                Me.sobjectField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Plain result holder. A missing categoryCount reads back as 0, the same as a real zero.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Class DescribeDataCategoryGroupResult
        Inherits Object
        
        ''' <summary>
        ''' An Integer, so a new instance already holds 0 and keeps it if the element is missing.
        ''' The class has no categoryCountSpecified member to record whether the count was actually
        ''' present.
        ''' </summary>
        Private categoryCountField As Integer
        
        ''' <summary>
        ''' description, label, name and sobject are plain, non-nillable strings. Each reads back as
        ''' Nothing when its element is absent and is dropped from the output when it is Nothing.
        ''' </summary>
        Private descriptionField As String
        
        Private labelField As String
        
        Private nameField As String
        
        Private sobjectField As String
        
        ''' <summary>
        ''' categoryCount is a 32-bit Integer. A value outside -2147483648..2147483647, or one that
        ''' is not a whole number, makes deserialization throw rather than clamp.
        ''' </summary>
        Public Property categoryCount() As Integer
            Get
                Return Me.categoryCountField
            End Get
            Set
                ' The setter accepts any Integer, negative values included. Nothing in this class
                ' checks the count against anything else in the result.
                Me.categoryCountField = value
            End Set
        End Property
        
        Public Property description() As String
            Get
                Return Me.descriptionField
            End Get
            Set
                Me.descriptionField = value
            End Set
        End Property
        
        Public Property label() As String
            Get
                Return Me.labelField
            End Get
            Set
                Me.labelField = value
            End Set
        End Property
        
        ''' <summary>
        ''' name and label are separate elements with separate backing fields. Setting one never
        ''' changes the other, and neither starts as anything but Nothing.
        ''' </summary>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
        
        Public Property sobject() As String
            Get
                Return Me.sobjectField
            End Get
            Set
                Me.sobjectField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' None of these flags has a Specified companion. They are always written, and a missing
    ''' element reads back as False, never as "unknown".
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Class DescribeGlobalSObjectResult
        Inherits Object
        
        ''' <summary>
        ''' Every Boolean field in this class is a plain value with its own element. A new instance
        ''' holds False in each, which is also what a missing element leaves behind.
        ''' </summary>
        Private activateableField As Boolean
        
        Private createableField As Boolean
        
        Private customField As Boolean
        
        Private customSettingField As Boolean
        
        Private deletableField As Boolean
        
        Private deprecatedAndHiddenField As Boolean
        
        Private feedEnabledField As Boolean
        
        ''' <summary>
        ''' Backing store for keyPrefix, the one string in this class whose element can arrive as
        ''' xsi:nil. It holds Nothing both for a nil element and for a missing one.
        ''' </summary>
        Private keyPrefixField As String
        
        ''' <summary>
        ''' label, labelPlural and name have no IsNullable setting. When they are Nothing, the
        ''' writer leaves their elements out instead of sending them as nil.
        ''' </summary>
        Private labelField As String
        
        Private labelPluralField As String
        
        Private layoutableField As Boolean
        
        Private mergeableField As Boolean
        
        Private nameField As String
        
        Private queryableField As Boolean
        
        Private replicateableField As Boolean
        
        Private retrieveableField As Boolean
        
        Private searchableField As Boolean
        
        Private triggerableField As Boolean
        
        Private undeletableField As Boolean
        
        Private updateableField As Boolean
        
        ''' <summary>
        ''' On read, XmlSerializer converts the element text with the XML Schema Boolean forms.
        ''' "true" and "1" give True, "false" and "0" give False, and any other text makes
        ''' deserialization fail rather than default.
        ''' </summary>
        Public Property activateable() As Boolean
            Get
                Return Me.activateableField
            End Get
            Set
                Me.activateableField = value
            End Set
        End Property
        
        ''' <summary>
        ''' No code here links createable, updateable, deletable and the other permission flags to
        ''' one another. Each is copied from its own element, so a caller must not infer one flag
        ''' from another.
        ''' </summary>
        Public Property createable() As Boolean
            Get
                Return Me.createableField
            End Get
            Set
                Me.createableField = value
            End Set
        End Property
        
        Public Property custom() As Boolean
            Get
                Return Me.customField
            End Get
            Set
                Me.customField = value
            End Set
        End Property
        
        Public Property customSetting() As Boolean
            Get
                Return Me.customSettingField
            End Get
            Set
                Me.customSettingField = value
            End Set
        End Property
        
        Public Property deletable() As Boolean
            Get
                Return Me.deletableField
            End Get
            Set
                Me.deletableField = value
            End Set
        End Property
        
        ''' <summary>
        ''' deprecatedAndHidden is stored like any other flag. The class does not filter such
        ''' entries out, so code listing objects from this result has to test the flag itself.
        ''' </summary>
        Public Property deprecatedAndHidden() As Boolean
            Get
                Return Me.deprecatedAndHiddenField
            End Get
            Set
                Me.deprecatedAndHiddenField = value
            End Set
        End Property
        
        Public Property feedEnabled() As Boolean
            Get
                Return Me.feedEnabledField
            End Get
            Set
                Me.feedEnabledField = value
            End Set
        End Property
        
        ''' <summary>
        ''' IsNullable sends a Nothing value as an element with xsi:nil="true" instead of leaving it
        ''' out. On read, xsi:nil gives Nothing and an empty element gives an empty string.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property keyPrefix() As String
            Get
                Return Me.keyPrefixField
            End Get
            Set
                Me.keyPrefixField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The getter returns whatever the setter last stored. There is no fallback to name or
        ''' labelPlural when label is Nothing.
        ''' </summary>
        Public Property label() As String
            Get
                Return Me.labelField
            End Get
            Set
                Me.labelField = value
            End Set
        End Property
        
        Public Property labelPlural() As String
            Get
                Return Me.labelPluralField
            End Get
            Set
                Me.labelPluralField = value
            End Set
        End Property
        
        Public Property layoutable() As Boolean
            Get
                Return Me.layoutableField
            End Get
            Set
                Me.layoutableField = value
            End Set
        End Property
        
        Public Property mergeable() As Boolean
            Get
                Return Me.mergeableField
            End Get
            Set
                Me.mergeableField = value
            End Set
        End Property
        
        ''' <summary>
        ''' name is a non-nillable string, so if the response leaves it out it stays Nothing.
        ''' Lookups keyed on it should skip or reject Nothing before use.
        ''' </summary>
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
        
        ''' <summary>
        ''' queryable reads False when its element is absent, so code that picks objects to query
        ''' treats a missing element exactly like an object marked not queryable.
        ''' </summary>
        Public Property queryable() As Boolean
            Get
                Return Me.queryableField
            End Get
            Set
                Me.queryableField = value
            End Set
        End Property
        
        Public Property replicateable() As Boolean
            Get
                Return Me.replicateableField
            End Get
            Set
                Me.replicateableField = value
            End Set
        End Property
        
        Public Property retrieveable() As Boolean
            Get
                Return Me.retrieveableField
            End Get
            Set
                Me.retrieveableField = value
            End Set
        End Property
        
        Public Property searchable() As Boolean
            Get
                Return Me.searchableField
            End Get
            Set
                Me.searchableField = value
            End Set
        End Property
        
        Public Property triggerable() As Boolean
            Get
                Return Me.triggerableField
            End Get
            Set
                Me.triggerableField = value
            End Set
        End Property
        
        Public Property undeletable() As Boolean
            Get
                Return Me.undeletableField
            End Get
            Set
                Me.undeletableField = value
            End Set
        End Property
        
        Public Property updateable() As Boolean
            Get
                Return Me.updateableField
            End Get
            Set
                Me.updateableField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Top-level answer listing object summaries. Both scalars fall back to their defaults when
    ''' absent.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Class DescribeGlobalResult
        Inherits Object
        
        ''' <summary>
        ''' Starts as Nothing. Because the element is nillable, Nothing results both when the
        ''' element is sent as xsi:nil and when it is missing, so those two cases cannot be told
        ''' apart from this field.
        ''' </summary>
        Private encodingField As String
        
        ''' <summary>
        ''' Backing store for maxBatchSize. The setter takes any Integer, so code that splits work
        ''' into batches of this size has to handle 0 or negative values before dividing or looping
        ''' by it.
        ''' </summary>
        Private maxBatchSizeField As Integer
        
        ''' <summary>
        ''' Holds the array of object summaries. It stays Nothing until a setter call or the
        ''' serializer assigns it.
        ''' </summary>
        Private sobjectsField() As DescribeGlobalSObjectResult
        
        ''' <summary>
        ''' Nothing goes out as xsi:nil, not as an omitted element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property encoding() As String
            Get
                Return Me.encodingField
            End Get
            Set
                Me.encodingField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Reads as 0 when the element is missing, so 0 cannot be told apart from "not sent".
        ''' </summary>
        Public Property maxBatchSize() As Integer
            Get
                Return Me.maxBatchSizeField
            End Get
            Set
                Me.maxBatchSizeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlElement on an array writes each item as a repeated sibling "sobjects" element with no
        ''' wrapper. When none arrive the property stays Nothing, not an empty array, so check for
        ''' Nothing before iterating.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("sobjects")>  _
        Public Property sobjects() As DescribeGlobalSObjectResult()
            Get
                ' The getter hands back the stored array itself rather than a copy. Changing an
                ' element through the returned reference changes this result and what it would
                ' write next.
                Return Me.sobjectsField
            End Get
            Set
                ' Assigning Nothing clears the list. On write, a Nothing array produces no
                ' "sobjects" elements at all.
                Me.sobjectsField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' One record type entry. Only recordTypeId is nillable; the two flags read False when absent.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Class RecordTypeInfo
        Inherits Object
        
        ''' <summary>
        ''' available and defaultRecordTypeMapping are plain Booleans with no Specified companion,
        ''' so each is written even when False.
        ''' </summary>
        Private availableField As Boolean
        
        Private defaultRecordTypeMappingField As Boolean
        
        ''' <summary>
        ''' name is a plain string, so a Nothing name is omitted on write. recordTypeId, by
        ''' contrast, goes out as xsi:nil.
        ''' </summary>
        Private nameField As String
        
        Private recordTypeIdField As String
        
        Public Property available() As Boolean
            Get
                Return Me.availableField
            End Get
            Set
                Me.availableField = value
            End Set
        End Property
        
        Public Property defaultRecordTypeMapping() As Boolean
            Get
                Return Me.defaultRecordTypeMappingField
            End Get
            Set
                Me.defaultRecordTypeMappingField = value
            End Set
        End Property
        
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A nil recordTypeId comes back as Nothing, which is distinct from an empty string.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property recordTypeId() As String
            Get
                ' Returns the stored id unchanged. Code matching record types by id should compare
                ' with Nothing first, since a nil element leaves this field Nothing.
                Return Me.recordTypeIdField
            End Get
            Set
                Me.recordTypeIdField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Describes one field of an object. Seven of its flags come in pairs with a Specified
    ''' property, and only those can report that the element was absent.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Class Field
        Inherits Object
        
        ''' <summary>
        ''' Holds one flag or value per element of the field description. Only the members with a
        ''' Specified companion further down record whether their element was present at all.
        ''' </summary>
        Private autoNumberField As Boolean
        
        ''' <summary>
        ''' byteLength, digits, length, precision and scale are Integers without a Specified
        ''' companion. Each reads 0 when its element is missing, and a genuine 0 looks the same.
        ''' </summary>
        Private byteLengthField As Integer
        
        Private calculatedField As Boolean
        
        ''' <summary>
        ''' calculatedFormula, defaultValueFormula, controllerName, inlineHelpText, label and
        ''' relationshipName are plain strings. Each is Nothing when absent and is omitted on write
        ''' when Nothing.
        ''' </summary>
        Private calculatedFormulaField As String
        
        Private caseSensitiveField As Boolean
        
        Private controllerNameField As String
        
        Private createableField As Boolean
        
        Private customField As Boolean
        
        Private defaultValueFormulaField As String
        
        Private defaultedOnCreateField As Boolean
        
        Private dependentPicklistField As Boolean
        
        ''' <summary>
        ''' Starts False on a new instance. That is why dependentPicklist is not written unless this
        ''' flag is also set True.
        ''' </summary>
        Private dependentPicklistFieldSpecified As Boolean
        
        Private deprecatedAndHiddenField As Boolean
        
        Private digitsField As Integer
        
        Private externalIdField As Boolean
        
        Private externalIdFieldSpecified As Boolean
        
        Private filterableField As Boolean
        
        Private groupableField As Boolean
        
        Private htmlFormattedField As Boolean
        
        Private htmlFormattedFieldSpecified As Boolean
        
        Private idLookupField As Boolean
        
        Private inlineHelpTextField As String
        
        Private labelField As String
        
        Private lengthField As Integer
        
        ''' <summary>
        ''' Backing store for name. The plain name nameField is taken by the Boolean property
        ''' nameField below, so renaming this to nameField gives a duplicate member error.
        ''' </summary>
        Private nameField1 As String
        
        ''' <summary>
        ''' Backing store for the Boolean property nameField, not for name.
        ''' </summary>
        Private nameFieldField As Boolean
        
        ''' <summary>
        ''' Backing store for namePointing. Its value is read together with
        ''' namePointingFieldSpecified, which records whether the element arrived.
        ''' </summary>
        Private namePointingField As Boolean
        
        Private namePointingFieldSpecified As Boolean
        
        Private nillableField As Boolean
        
        Private permissionableField As Boolean
        
        ''' <summary>
        ''' Holds the picklist entries. It stays Nothing until the serializer sees at least one
        ''' "picklistValues" element or a caller assigns an array.
        ''' </summary>
        Private picklistValuesField() As PicklistEntry
        
        Private precisionField As Integer
        
        ''' <summary>
        ''' An array of strings whose items can each be Nothing, because the element is nillable.
        ''' Code walking referenceTo should test each item as well as the array.
        ''' </summary>
        Private referenceToField() As String
        
        Private relationshipNameField As String
        
        ''' <summary>
        ''' Holds the order value. Read it together with relationshipOrderFieldSpecified, which is
        ''' False on a new instance.
        ''' </summary>
        Private relationshipOrderField As Integer
        
        Private relationshipOrderFieldSpecified As Boolean
        
        Private restrictedPicklistField As Boolean
        
        Private scaleField As Integer
        
        ''' <summary>
        ''' Enum-typed fields start at the enum's zero value. With no Specified companion, a missing
        ''' soapType or type element leaves that zero value in place rather than marking the field
        ''' unknown.
        ''' </summary>
        Private soapTypeField As soapType
        
        Private sortableField As Boolean
        
        Private sortableFieldSpecified As Boolean
        
        Private typeField As fieldType
        
        Private uniqueField As Boolean
        
        Private updateableField As Boolean
        
        Private writeRequiresMasterReadField As Boolean
        
        Private writeRequiresMasterReadFieldSpecified As Boolean
        
        ''' <summary>
        ''' autoNumber, calculated, caseSensitive and the other flags without a Specified companion
        ''' are written even when False, and they read False when absent.
        ''' </summary>
        Public Property autoNumber() As Boolean
            Get
                Return Me.autoNumberField
            End Get
            Set
                Me.autoNumberField = value
            End Set
        End Property
        
        Public Property byteLength() As Integer
            Get
                Return Me.byteLengthField
            End Get
            Set
                Me.byteLengthField = value
            End Set
        End Property
        
        ''' <summary>
        ''' calculated and calculatedFormula are stored separately. Nothing in the class requires a
        ''' formula when calculated is True, or clears the formula when it is False.
        ''' </summary>
        Public Property calculated() As Boolean
            Get
                Return Me.calculatedField
            End Get
            Set
                Me.calculatedField = value
            End Set
        End Property
        
        Public Property calculatedFormula() As String
            Get
                Return Me.calculatedFormulaField
            End Get
            Set
                Me.calculatedFormulaField = value
            End Set
        End Property
        
        Public Property caseSensitive() As Boolean
            Get
                Return Me.caseSensitiveField
            End Get
            Set
                Me.caseSensitiveField = value
            End Set
        End Property
        
        Public Property controllerName() As String
            Get
                Return Me.controllerNameField
            End Get
            Set
                Me.controllerNameField = value
            End Set
        End Property
        
        Public Property createable() As Boolean
            Get
                Return Me.createableField
            End Get
            Set
                Me.createableField = value
            End Set
        End Property
        
        Public Property custom() As Boolean
            Get
                Return Me.customField
            End Get
            Set
                Me.customField = value
            End Set
        End Property
        
        Public Property defaultValueFormula() As String
            Get
                Return Me.defaultValueFormulaField
            End Get
            Set
                Me.defaultValueFormulaField = value
            End Set
        End Property
        
        Public Property defaultedOnCreate() As Boolean
            Get
                Return Me.defaultedOnCreateField
            End Get
            Set
                Me.defaultedOnCreateField = value
            End Set
        End Property
        
        ''' <summary>
        ''' When dependentPicklistSpecified is False, this reads False, which may only mean the
        ''' element was missing. Check the Specified property first.
        ''' </summary>
        Public Property dependentPicklist() As Boolean
            Get
                Return Me.dependentPicklistField
            End Get
            Set
                Me.dependentPicklistField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlSerializer pairs a Boolean named &lt;member&gt;Specified with &lt;member&gt;. On
        ''' write, dependentPicklist is emitted only when this is True. On read, this is set True
        ''' only if the element was present. XmlIgnore keeps the flag itself off the wire. It
        ''' defaults to False, so setting dependentPicklist alone sends nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property dependentPicklistSpecified() As Boolean
            Get
                ' Returns the presence flag the serializer set while reading. On a Field built by
                ' hand it stays False until set explicitly.
                Return Me.dependentPicklistFieldSpecified
            End Get
            Set
                Me.dependentPicklistFieldSpecified = value
            End Set
        End Property
        
        Public Property deprecatedAndHidden() As Boolean
            Get
                Return Me.deprecatedAndHiddenField
            End Get
            Set
                Me.deprecatedAndHiddenField = value
            End Set
        End Property
        
        Public Property digits() As Integer
            Get
                Return Me.digitsField
            End Get
            Set
                Me.digitsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' externalId follows the same rule as dependentPicklist: its value means something only
        ''' when externalIdSpecified is True.
        ''' </summary>
        Public Property externalId() As Boolean
            Get
                Return Me.externalIdField
            End Get
            Set
                Me.externalIdField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same pairing as dependentPicklistSpecified, for externalId.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property externalIdSpecified() As Boolean
            Get
                Return Me.externalIdFieldSpecified
            End Get
            Set
                Me.externalIdFieldSpecified = value
            End Set
        End Property
        
        Public Property filterable() As Boolean
            Get
                Return Me.filterableField
            End Get
            Set
                Me.filterableField = value
            End Set
        End Property
        
        Public Property groupable() As Boolean
            Get
                Return Me.groupableField
            End Get
            Set
                Me.groupableField = value
            End Set
        End Property
        
        ''' <summary>
        ''' htmlFormatted reads False both for a sent False and for a missing element.
        ''' htmlFormattedSpecified tells the two apart.
        ''' </summary>
        Public Property htmlFormatted() As Boolean
            Get
                Return Me.htmlFormattedField
            End Get
            Set
                Me.htmlFormattedField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same pairing as dependentPicklistSpecified, for htmlFormatted.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property htmlFormattedSpecified() As Boolean
            Get
                Return Me.htmlFormattedFieldSpecified
            End Get
            Set
                Me.htmlFormattedFieldSpecified = value
            End Set
        End Property
        
        Public Property idLookup() As Boolean
            Get
                Return Me.idLookupField
            End Get
            Set
                Me.idLookupField = value
            End Set
        End Property
        
        Public Property inlineHelpText() As String
            Get
                Return Me.inlineHelpTextField
            End Get
            Set
                Me.inlineHelpTextField = value
            End Set
        End Property
        
        Public Property label() As String
            Get
                Return Me.labelField
            End Get
            Set
                Me.labelField = value
            End Set
        End Property
        
        ''' <summary>
        ''' length is independent of byteLength. The class computes neither from the other, so each
        ''' shows only what its own element held.
        ''' </summary>
        Public Property length() As Integer
            Get
                Return Me.lengthField
            End Get
            Set
                Me.lengthField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Element "name" carries the text name. The Boolean element "nameField" is a separate
        ''' member.
        ''' </summary>
        Public Property name() As String
            Get
                ' Reads nameField1. The accessors of name and of nameField touch different backing
                ' fields, so the two properties never affect each other.
                Return Me.nameField1
            End Get
            Set
                Me.nameField1 = value
            End Set
        End Property
        
        ''' <summary>
        ''' The Boolean element is named "nameField" on the wire because the property name is used
        ''' as is. Its value lives in nameFieldField and is unrelated to the text in name.
        ''' </summary>
        Public Property nameField() As Boolean
            Get
                Return Me.nameFieldField
            End Get
            Set
                Me.nameFieldField = value
            End Set
        End Property
        
        ''' <summary>
        ''' namePointing pairs with namePointingSpecified, so a missing element can be told apart
        ''' from a sent False.
        ''' </summary>
        Public Property namePointing() As Boolean
            Get
                Return Me.namePointingField
            End Get
            Set
                Me.namePointingField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same pairing as dependentPicklistSpecified, for namePointing.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property namePointingSpecified() As Boolean
            Get
                Return Me.namePointingFieldSpecified
            End Get
            Set
                Me.namePointingFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' nillable has no Specified companion, so a missing element reads False, the same as an
        ''' explicit False.
        ''' </summary>
        Public Property nillable() As Boolean
            Get
                Return Me.nillableField
            End Get
            Set
                Me.nillableField = value
            End Set
        End Property
        
        Public Property permissionable() As Boolean
            Get
                Return Me.permissionableField
            End Get
            Set
                Me.permissionableField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Each entry is its own "picklistValues" element. A Nothing entry inside the array goes
        ''' out as a nil element. If no entries arrive, the property stays Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("picklistValues", IsNullable:=true)>  _
        Public Property picklistValues() As PicklistEntry()
            Get
                ' The getter returns the stored array without copying it, so edits made through
                ' the returned array show up in this Field.
                Return Me.picklistValuesField
            End Get
            Set
                Me.picklistValuesField = value
            End Set
        End Property
        
        ''' <summary>
        ''' precision and scale are separate Integers. Neither is checked against the other or
        ''' against digits.
        ''' </summary>
        Public Property precision() As Integer
            Get
                Return Me.precisionField
            End Get
            Set
                Me.precisionField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same layout as picklistValues: repeated "referenceTo" elements, nil for a Nothing item,
        ''' and Nothing when none arrive.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("referenceTo", IsNullable:=true)>  _
        Public Property referenceTo() As String()
            Get
                ' Shares its array the same way as picklistValues: the caller gets the stored
                ' array, not a copy.
                Return Me.referenceToField
            End Get
            Set
                Me.referenceToField = value
            End Set
        End Property
        
        Public Property relationshipName() As String
            Get
                Return Me.relationshipNameField
            End Get
            Set
                Me.relationshipNameField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A relationshipOrder of 0 is a legal value. relationshipOrderSpecified is the only way to
        ''' tell a sent zero from a missing element.
        ''' </summary>
        Public Property relationshipOrder() As Integer
            Get
                ' Reads 0 both for a missing element and for a sent 0. Only
                ' relationshipOrderSpecified distinguishes the two.
                Return Me.relationshipOrderField
            End Get
            Set
                Me.relationshipOrderField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same pairing as dependentPicklistSpecified, for relationshipOrder.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property relationshipOrderSpecified() As Boolean
            Get
                Return Me.relationshipOrderFieldSpecified
            End Get
            Set
                Me.relationshipOrderFieldSpecified = value
            End Set
        End Property
        
        Public Property restrictedPicklist() As Boolean
            Get
                Return Me.restrictedPicklistField
            End Get
            Set
                Me.restrictedPicklistField = value
            End Set
        End Property
        
        Public Property scale() As Integer
            Get
                Return Me.scaleField
            End Get
            Set
                Me.scaleField = value
            End Set
        End Property
        
        ''' <summary>
        ''' soapType has no IsNullable or Specified setting, so its element is written even when it
        ''' holds the zero value.
        ''' </summary>
        Public Property soapType() As soapType
            Get
                Return Me.soapTypeField
            End Get
            Set
                Me.soapTypeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' sortable pairs with sortableSpecified. When that flag is False, this value came from the
        ''' default, not from the response.
        ''' </summary>
        Public Property sortable() As Boolean
            Get
                Return Me.sortableField
            End Get
            Set
                Me.sortableField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same pairing as dependentPicklistSpecified, for sortable.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property sortableSpecified() As Boolean
            Get
                Return Me.sortableFieldSpecified
            End Get
            Set
                Me.sortableFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same as soapType: with no Specified companion, a missing type element leaves the enum's
        ''' zero value, which reads like a real type.
        ''' </summary>
        Public Property type() As fieldType
            Get
                Return Me.typeField
            End Get
            Set
                Me.typeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' unique and updateable are plain flags that read False when absent.
        ''' </summary>
        Public Property unique() As Boolean
            Get
                Return Me.uniqueField
            End Get
            Set
                Me.uniqueField = value
            End Set
        End Property
        
        Public Property updateable() As Boolean
            Get
                Return Me.updateableField
            End Get
            Set
                Me.updateableField = value
            End Set
        End Property
        
        ''' <summary>
        ''' writeRequiresMasterRead pairs with writeRequiresMasterReadSpecified. When building a
        ''' Field to send, set both, or the flag is left out.
        ''' </summary>
        Public Property writeRequiresMasterRead() As Boolean
            Get
                Return Me.writeRequiresMasterReadField
            End Get
            Set
                Me.writeRequiresMasterReadField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same pairing as dependentPicklistSpecified, for writeRequiresMasterRead.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property writeRequiresMasterReadSpecified() As Boolean
            Get
                Return Me.writeRequiresMasterReadFieldSpecified
            End Get
            Set
                Me.writeRequiresMasterReadFieldSpecified = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' One child relationship entry. Strings read as Nothing and flags as False when absent.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Class ChildRelationship
        Inherits Object
        
        ''' <summary>
        ''' cascadeDelete and deprecatedAndHidden are written even when False, and they read False
        ''' when missing.
        ''' </summary>
        Private cascadeDeleteField As Boolean
        
        ''' <summary>
        ''' childSObject, field and relationshipName are non-nillable strings, and each is Nothing
        ''' when its element is absent.
        ''' </summary>
        Private childSObjectField As String
        
        Private deprecatedAndHiddenField As Boolean
        
        ''' <summary>
        ''' Named fieldField because the property it backs is called field. The suffixed name is the
        ''' store; the bare name is the element.
        ''' </summary>
        Private fieldField As String
        
        Private relationshipNameField As String
        
        Public Property cascadeDelete() As Boolean
            Get
                Return Me.cascadeDeleteField
            End Get
            Set
                Me.cascadeDeleteField = value
            End Set
        End Property
        
        Public Property childSObject() As String
            Get
                Return Me.childSObjectField
            End Get
            Set
                Me.childSObjectField = value
            End Set
        End Property
        
        Public Property deprecatedAndHidden() As Boolean
            Get
                Return Me.deprecatedAndHiddenField
            End Get
            Set
                Me.deprecatedAndHiddenField = value
            End Set
        End Property
        
        Public Property field() As String
            Get
                Return Me.fieldField
            End Get
            Set
                Me.fieldField = value
            End Set
        End Property
        
        ''' <summary>
        ''' relationshipName can be Nothing here too, so code that builds names from child
        ''' relationships should skip entries where it is missing.
        ''' </summary>
        Public Property relationshipName() As String
            Get
                Return Me.relationshipNameField
            End Get
            Set
                Me.relationshipNameField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Full description of one object, holding its fields, child relationships and record types as
    ''' repeated elements.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Class DescribeSObjectResult
        Inherits Object
        
        ''' <summary>
        ''' The Boolean flags here match those of DescribeGlobalSObjectResult by name, but the two
        ''' classes share no code. A change to one is not carried to the other.
        ''' </summary>
        Private activateableField As Boolean
        
        ''' <summary>
        ''' Holds the child relationship entries. It is Nothing until assigned, and the getter
        ''' returns it without copying.
        ''' </summary>
        Private childRelationshipsField() As ChildRelationship
        
        Private createableField As Boolean
        
        Private customField As Boolean
        
        Private customSettingField As Boolean
        
        Private deletableField As Boolean
        
        Private deprecatedAndHiddenField As Boolean
        
        Private feedEnabledField As Boolean
        
        ''' <summary>
        ''' Holds the field descriptions. Because items are nillable, an entry can be Nothing even
        ''' when the array is not, so code iterating fields should check both.
        ''' </summary>
        Private fieldsField() As Field
        
        ''' <summary>
        ''' Backing store for keyPrefix. As in the global summary, it is Nothing both for a nil
        ''' element and for a missing one.
        ''' </summary>
        Private keyPrefixField As String
        
        Private labelField As String
        
        Private labelPluralField As String
        
        Private layoutableField As Boolean
        
        Private mergeableField As Boolean
        
        ''' <summary>
        ''' name is a plain string, so a missing name stays Nothing and is left out on write.
        ''' </summary>
        Private nameField As String
        
        Private queryableField As Boolean
        
        ''' <summary>
        ''' Holds the record type entries. It is Nothing until the serializer or a caller assigns an
        ''' array, and callers share the array through the getter.
        ''' </summary>
        Private recordTypeInfosField() As RecordTypeInfo
        
        Private replicateableField As Boolean
        
        Private retrieveableField As Boolean
        
        Private searchableField As Boolean
        
        Private triggerableField As Boolean
        
        ''' <summary>
        ''' Starts False. The serializer sets it True only when a triggerable element was read.
        ''' </summary>
        Private triggerableFieldSpecified As Boolean
        
        Private undeletableField As Boolean
        
        Private updateableField As Boolean
        
        ''' <summary>
        ''' urlDetail, urlEdit and urlNew are stored as plain strings. Nothing here checks that they
        ''' form valid or absolute URLs.
        ''' </summary>
        Private urlDetailField As String
        
        Private urlEditField As String
        
        Private urlNewField As String
        
        Public Property activateable() As Boolean
            Get
                Return Me.activateableField
            End Get
            Set
                Me.activateableField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Repeated "childRelationships" elements with no wrapper. Unlike fields, the items are not
        ''' nillable. With no elements the property is Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("childRelationships")>  _
        Public Property childRelationships() As ChildRelationship()
            Get
                Return Me.childRelationshipsField
            End Get
            Set
                Me.childRelationshipsField = value
            End Set
        End Property
        
        Public Property createable() As Boolean
            Get
                Return Me.createableField
            End Get
            Set
                Me.createableField = value
            End Set
        End Property
        
        Public Property custom() As Boolean
            Get
                Return Me.customField
            End Get
            Set
                Me.customField = value
            End Set
        End Property
        
        Public Property customSetting() As Boolean
            Get
                Return Me.customSettingField
            End Get
            Set
                Me.customSettingField = value
            End Set
        End Property
        
        Public Property deletable() As Boolean
            Get
                Return Me.deletableField
            End Get
            Set
                Me.deletableField = value
            End Set
        End Property
        
        Public Property deprecatedAndHidden() As Boolean
            Get
                Return Me.deprecatedAndHiddenField
            End Get
            Set
                Me.deprecatedAndHiddenField = value
            End Set
        End Property
        
        Public Property feedEnabled() As Boolean
            Get
                Return Me.feedEnabledField
            End Get
            Set
                Me.feedEnabledField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Repeated "fields" elements. A Nothing item goes out as xsi:nil. With no elements the
        ''' property is Nothing, not an empty array.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("fields", IsNullable:=true)>  _
        Public Property fields() As Field()
            Get
                Return Me.fieldsField
            End Get
            Set
                Me.fieldsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Same nillable treatment as keyPrefix in DescribeGlobalSObjectResult. Nothing goes out as
        ''' xsi:nil, and both a nil and a missing element read back as Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property keyPrefix() As String
            Get
                Return Me.keyPrefixField
            End Get
            Set
                Me.keyPrefixField = value
            End Set
        End Property
        
        Public Property label() As String
            Get
                Return Me.labelField
            End Get
            Set
                Me.labelField = value
            End Set
        End Property
        
        Public Property labelPlural() As String
            Get
                Return Me.labelPluralField
            End Get
            Set
                Me.labelPluralField = value
            End Set
        End Property
        
        Public Property layoutable() As Boolean
            Get
                Return Me.layoutableField
            End Get
            Set
                Me.layoutableField = value
            End Set
        End Property
        
        Public Property mergeable() As Boolean
            Get
                Return Me.mergeableField
            End Get
            Set
                Me.mergeableField = value
            End Set
        End Property
        
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property
        
        Public Property queryable() As Boolean
            Get
                Return Me.queryableField
            End Get
            Set
                Me.queryableField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Repeated "recordTypeInfos" elements. The property is Nothing when the object has none in
        ''' the response.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("recordTypeInfos")>  _
        Public Property recordTypeInfos() As RecordTypeInfo()
            Get
                Return Me.recordTypeInfosField
            End Get
            Set
                Me.recordTypeInfosField = value
            End Set
        End Property
        
        Public Property replicateable() As Boolean
            Get
                Return Me.replicateableField
            End Get
            Set
                Me.replicateableField = value
            End Set
        End Property
        
        Public Property retrieveable() As Boolean
            Get
                Return Me.retrieveableField
            End Get
            Set
                Me.retrieveableField = value
            End Set
        End Property
        
        Public Property searchable() As Boolean
            Get
                Return Me.searchableField
            End Get
            Set
                Me.searchableField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Read this together with triggerableSpecified. A False here with that flag also False
        ''' means no triggerable element arrived.
        ''' </summary>
        Public Property triggerable() As Boolean
            Get
                Return Me.triggerableField
            End Get
            Set
                Me.triggerableField = value
            End Set
        End Property
        
        ''' <summary>
        ''' triggerable is the only flag in this class with a Specified pair. Here its absence can
        ''' be detected, unlike the same flag in DescribeGlobalSObjectResult.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property triggerableSpecified() As Boolean
            Get
                Return Me.triggerableFieldSpecified
            End Get
            Set
                Me.triggerableFieldSpecified = value
            End Set
        End Property
        
        Public Property undeletable() As Boolean
            Get
                Return Me.undeletableField
            End Get
            Set
                Me.undeletableField = value
            End Set
        End Property
        
        Public Property updateable() As Boolean
            Get
                Return Me.updateableField
            End Get
            Set
                Me.updateableField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The three URL properties are nillable. A nil element reads as Nothing, so check before
        ''' building a link.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property urlDetail() As String
            Get
                Return Me.urlDetailField
            End Get
            Set
                Me.urlDetailField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Like the other URLs, urlEdit is written as xsi:nil when Nothing, so the element appears
        ''' in the output even if no value was set.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property urlEdit() As String
            Get
                Return Me.urlEditField
            End Get
            Set
                Me.urlEditField = value
            End Set
        End Property
        
        ''' <summary>
        ''' urlNew is independent of urlEdit and urlDetail. Any of the three can be Nothing while
        ''' the others hold values.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property urlNew() As String
            Get
                Return Me.urlNewField
            End Get
            Set
                Me.urlNewField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Version entry for a namespace. Missing numbers read as 0, so a version of 0.0 may simply
    ''' mean nothing was sent.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Class PackageVersion
        Inherits Object
        
        ''' <summary>
        ''' majorNumber and minorNumber are separate Integers, and the class neither combines nor
        ''' compares them. Code ordering versions compares majorNumber first, then minorNumber; for
        ''' example, 2.0 ranks above 1.9 because 2 is greater than 1.
        ''' </summary>
        Private majorNumberField As Integer
        
        Private minorNumberField As Integer
        
        ''' <summary>
        ''' namespace is a plain string, so it is Nothing when missing and omitted on write when
        ''' Nothing.
        ''' </summary>
        Private namespaceField As String
        
        Public Property majorNumber() As Integer
            Get
                Return Me.majorNumberField
            End Get
            Set
                Me.majorNumberField = value
            End Set
        End Property
        
        Public Property minorNumber() As Integer
            Get
                Return Me.minorNumberField
            End Get
            Set
                Me.minorNumberField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The brackets escape the Visual Basic keyword Namespace. The element name on the wire
        ''' stays "namespace".
        ''' </summary>
        Public Property [namespace]() As String
            Get
                Return Me.namespaceField
            End Get
            Set
                Me.namespaceField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Details of the current user and organization. Only the five nillable strings are sent as
    ''' xsi:nil when Nothing; the other strings are left out.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Class GetUserInfoResult
        Inherits Object
        
        ''' <summary>
        ''' accessibilityMode and the org flags are written even when False, and they read False
        ''' when absent.
        ''' </summary>
        Private accessibilityModeField As Boolean
        
        ''' <summary>
        ''' currencySymbol is nillable, so a nil element gives Nothing. Code formatting amounts with
        ''' it needs a fallback for that case.
        ''' </summary>
        Private currencySymbolField As String
        
        ''' <summary>
        ''' A 32-bit Integer. A value above 2147483647 in the response makes deserialization throw
        ''' instead of wrapping.
        ''' </summary>
        Private orgAttachmentFileSizeLimitField As Integer
        
        ''' <summary>
        ''' orgDefaultCurrencyIsoCode is independent of userDefaultCurrencyIsoCode. The class does
        ''' not default one from the other.
        ''' </summary>
        Private orgDefaultCurrencyIsoCodeField As String
        
        Private orgDisallowHtmlAttachmentsField As Boolean
        
        Private orgHasPersonAccountsField As Boolean
        
        ''' <summary>
        ''' organizationId, organizationName and profileId are plain strings. Each is Nothing when
        ''' missing and omitted on write when Nothing.
        ''' </summary>
        Private organizationIdField As String
        
        Private organizationMultiCurrencyField As Boolean
        
        Private organizationNameField As String
        
        Private profileIdField As String
        
        ''' <summary>
        ''' roleId is nillable, so a nil element reads as Nothing while an empty element reads as an
        ''' empty string.
        ''' </summary>
        Private roleIdField As String
        
        ''' <summary>
        ''' A 32-bit Integer that reads as 0 when absent. Treat 0 as "not reported" rather than as
        ''' an already expired value.
        ''' </summary>
        Private sessionSecondsValidField As Integer
        
        Private userDefaultCurrencyIsoCodeField As String
        
        ''' <summary>
        ''' userEmail through userUiSkin have no IsNullable setting, and each reads Nothing when its
        ''' element is absent.
        ''' </summary>
        Private userEmailField As String
        
        Private userFullNameField As String
        
        Private userIdField As String
        
        Private userLanguageField As String
        
        Private userLocaleField As String
        
        Private userNameField As String
        
        Private userTimeZoneField As String
        
        Private userTypeField As String
        
        Private userUiSkinField As String
        
        Public Property accessibilityMode() As Boolean
            Get
                Return Me.accessibilityModeField
            End Get
            Set
                Me.accessibilityModeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property currencySymbol() As String
            Get
                Return Me.currencySymbolField
            End Get
            Set
                Me.currencySymbolField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Reads 0 when absent. Code that rejects any attachment larger than this limit would,
        ''' taking 0 literally, reject a 10-byte file because 10 is greater than 0.
        ''' </summary>
        Public Property orgAttachmentFileSizeLimit() As Integer
            Get
                Return Me.orgAttachmentFileSizeLimitField
            End Get
            Set
                Me.orgAttachmentFileSizeLimitField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property orgDefaultCurrencyIsoCode() As String
            Get
                Return Me.orgDefaultCurrencyIsoCodeField
            End Get
            Set
                Me.orgDefaultCurrencyIsoCodeField = value
            End Set
        End Property
        
        Public Property orgDisallowHtmlAttachments() As Boolean
            Get
                Return Me.orgDisallowHtmlAttachmentsField
            End Get
            Set
                Me.orgDisallowHtmlAttachmentsField = value
            End Set
        End Property
        
        Public Property orgHasPersonAccounts() As Boolean
            Get
                Return Me.orgHasPersonAccountsField
            End Get
            Set
                Me.orgHasPersonAccountsField = value
            End Set
        End Property
        
        Public Property organizationId() As String
            Get
                Return Me.organizationIdField
            End Get
            Set
                Me.organizationIdField = value
            End Set
        End Property
        
        Public Property organizationMultiCurrency() As Boolean
            Get
                Return Me.organizationMultiCurrencyField
            End Get
            Set
                Me.organizationMultiCurrencyField = value
            End Set
        End Property
        
        Public Property organizationName() As String
            Get
                Return Me.organizationNameField
            End Get
            Set
                Me.organizationNameField = value
            End Set
        End Property
        
        Public Property profileId() As String
            Get
                Return Me.profileIdField
            End Get
            Set
                Me.profileIdField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property roleId() As String
            Get
                Return Me.roleIdField
            End Get
            Set
                Me.roleIdField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Returns the stored seconds unchanged. To get an expiry time, add the value to the moment
        ''' the result was received; 7200 received at time T gives T plus two hours.
        ''' </summary>
        Public Property sessionSecondsValid() As Integer
            Get
                Return Me.sessionSecondsValidField
            End Get
            Set
                Me.sessionSecondsValidField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property userDefaultCurrencyIsoCode() As String
            Get
                Return Me.userDefaultCurrencyIsoCodeField
            End Get
            Set
                Me.userDefaultCurrencyIsoCodeField = value
            End Set
        End Property
        
        Public Property userEmail() As String
            Get
                Return Me.userEmailField
            End Get
            Set
                Me.userEmailField = value
            End Set
        End Property
        
        Public Property userFullName() As String
            Get
                Return Me.userFullNameField
            End Get
            Set
                Me.userFullNameField = value
            End Set
        End Property
        
        ''' <summary>
        ''' This userId is a plain string, while the userId in LoginResult is nillable. The two are
        ''' separate fields and are not kept in step.
        ''' </summary>
        Public Property userId() As String
            Get
                Return Me.userIdField
            End Get
            Set
                Me.userIdField = value
            End Set
        End Property
        
        Public Property userLanguage() As String
            Get
                Return Me.userLanguageField
            End Get
            Set
                Me.userLanguageField = value
            End Set
        End Property
        
        Public Property userLocale() As String
            Get
                Return Me.userLocaleField
            End Get
            Set
                Me.userLocaleField = value
            End Set
        End Property
        
        Public Property userName() As String
            Get
                Return Me.userNameField
            End Get
            Set
                Me.userNameField = value
            End Set
        End Property
        
        Public Property userTimeZone() As String
            Get
                Return Me.userTimeZoneField
            End Get
            Set
                Me.userTimeZoneField = value
            End Set
        End Property
        
        Public Property userType() As String
            Get
                Return Me.userTypeField
            End Get
            Set
                Me.userTypeField = value
            End Set
        End Property
        
        Public Property userUiSkin() As String
            Get
                Return Me.userUiSkinField
            End Get
            Set
                Me.userUiSkinField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Result of a login call. userInfo nests a full GetUserInfoResult.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:partner.soap.sforce.com")>  _
    Public Class LoginResult
        Inherits Object
        
        ''' <summary>
        ''' metadataServerUrl, serverUrl, sessionId and userId are nillable strings. Each reads
        ''' Nothing when sent as nil and when missing.
        ''' </summary>
        Private metadataServerUrlField As String
        
        ''' <summary>
        ''' passwordExpired and sandbox are plain Booleans, so a missing element reads False, the
        ''' same as an explicit False.
        ''' </summary>
        Private passwordExpiredField As Boolean
        
        Private sandboxField As Boolean
        
        Private serverUrlField As String
        
        Private sessionIdField As String
        
        Private userIdField As String
        
        ''' <summary>
        ''' Holds the nested user details. It stays Nothing unless a userInfo element is read or a
        ''' caller assigns an instance.
        ''' </summary>
        Private userInfoField As GetUserInfoResult
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property metadataServerUrl() As String
            Get
                Return Me.metadataServerUrlField
            End Get
            Set
                Me.metadataServerUrlField = value
            End Set
        End Property
        
        ''' <summary>
        ''' passwordExpired has no Specified companion, so code that stops on an expired password
        ''' sees False, not an error, when the element is absent.
        ''' </summary>
        Public Property passwordExpired() As Boolean
            Get
                Return Me.passwordExpiredField
            End Get
            Set
                Me.passwordExpiredField = value
            End Set
        End Property
        
        Public Property sandbox() As Boolean
            Get
                Return Me.sandboxField
            End Get
            Set
                Me.sandboxField = value
            End Set
        End Property
        
        ''' <summary>
        ''' serverUrl is stored exactly as received. Nothing here checks it or combines it with
        ''' metadataServerUrl.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property serverUrl() As String
            Get
                Return Me.serverUrlField
            End Get
            Set
                Me.serverUrlField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A nil sessionId reads as Nothing. Test for it before using the value to build a session
        ''' header.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property sessionId() As String
            Get
                Return Me.sessionIdField
            End Get
            Set
                Me.sessionIdField = value
            End Set
        End Property
        
        ''' <summary>
        ''' This userId is separate from userInfo.userId, and the class does not copy one into the
        ''' other, so they can differ if only one was sent.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property userId() As String
            Get
                Return Me.userIdField
            End Get
            Set
                Me.userIdField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Not nillable. Nothing omits the element on write, and a missing element leaves Nothing
        ''' on read, so check it before reading nested values.
        ''' </summary>
        Public Property userInfo() As GetUserInfoResult
            Get
                Return Me.userInfoField
            End Get
            Set
                Me.userInfoField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Deriving from SoapHeader puts this class in the SOAP Header rather than the Body.
    ''' AnonymousType with XmlRoot makes the class name the header element name, so renaming the
    ''' class changes the header that is sent.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="urn:partner.soap.sforce.com"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="urn:partner.soap.sforce.com", IsNullable:=false)>  _
    Public Class StreamingEnabledHeader
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' No Specified companion, so the element is always sent, as False unless set.
        ''' </summary>
        Private streamingEnabledField As Boolean
        
        ''' <summary>
        ''' The value travels as the streamingEnabled child element of this header. Setting it
        ''' changes this object and nothing else.
        ''' </summary>
        Public Property streamingEnabled() As Boolean
            Get
                Return Me.streamingEnabledField
            End Get
            Set
                Me.streamingEnabledField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Header carrying client options. Both values are sent as xsi:nil when Nothing, so an unset
    ''' header still lists both elements.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="urn:partner.soap.sforce.com"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="urn:partner.soap.sforce.com", IsNullable:=false)>  _
    Public Class CallOptions
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' client and defaultNamespace are held as plain strings, with no check on their format.
        ''' </summary>
        Private clientField As String
        
        Private defaultNamespaceField As String
        
        ''' <summary>
        ''' client goes out as xsi:nil when Nothing. An empty string goes out as an empty element,
        ''' which is a different value on the wire.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property client() As String
            Get
                Return Me.clientField
            End Get
            Set
                Me.clientField = value
            End Set
        End Property
        
        ''' <summary>
        ''' defaultNamespace is independent of client. Either can be set alone while the other is
        ''' sent as nil.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property defaultNamespace() As String
            Get
                Return Me.defaultNamespaceField
            End Get
            Set
                Me.defaultNamespaceField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Header selecting assignment rule behaviour by rule id or by the default rule.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.233"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=true, [Namespace]:="urn:partner.soap.sforce.com"),  _
     System.Xml.Serialization.XmlRootAttribute([Namespace]:="urn:partner.soap.sforce.com", IsNullable:=false)>  _
    Public Class AssignmentRuleHeader
        Inherits System.Web.Services.Protocols.SoapHeader
        
        ''' <summary>
        ''' assignmentRuleId and useDefaultRule are stored separately, and the class does not stop
        ''' both from being set. Which one is honoured is decided outside this code.
        ''' </summary>
        Private assignmentRuleIdField As String
        
        ''' <summary>
        ''' Nullable(Of Boolean) gives three states: True, False and Nothing.
        ''' </summary>
        Private useDefaultRuleField As System.Nullable(Of Boolean)
        
        ''' <summary>
        ''' Nothing for assignmentRuleId is written as xsi:nil, so the element is present even when
        ''' no rule id is set.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property assignmentRuleId() As String
            Get
                Return Me.assignmentRuleIdField
            End Get
            Set
                Me.assignmentRuleIdField = value
            End Set
        End Property
        
        ''' <summary>
        ''' With IsNullable, Nothing is written as xsi:nil rather than False or an omitted element.
        ''' A nil element reads back as Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property useDefaultRule() As System.Nullable(Of Boolean)
            Get
                ' Returns the Nullable value as stored. Test HasValue or compare with Nothing
                ' before reading Value, which throws InvalidOperationException when no value is
                ' held.
                Return Me.useDefaultRuleField
            End Get
            Set
                ' Assigning a plain Boolean wraps it, so True and False are sent as such and only
                ' Nothing produces the nil element.
                Me.useDefaultRuleField = value
            End Set
        End Property
    End Class
    
End Namespace
