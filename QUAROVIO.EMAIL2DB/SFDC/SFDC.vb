' Connects a COM-visible CRM adapter to Salesforce through the SforceService SOAP proxy, and holds
' the COM registration hooks that set up its registry entries. Login reads optional registry
' settings and splits the pipe-delimited credentials, then calls DoLogin. DoLogin creates the
' shared SforceService, moves it to the server URL the login returns, and attaches session,
' assignment-rule and email headers. The methods that talk to Salesforce use that service, so
' Login must succeed first, and Status reports whether it has. Create and Update turn a ParamFile
' into an sObject through ToSObject and ToXml, and QuerySingle builds a SOQL statement from one
' through SoqlValue. Results come back as strings starting with "OK", "ERROR:" or "NOT FOUND", and
' exceptions become "ERROR:" text instead of being thrown.
Imports System.IO
Imports System.Text.UTF8Encoding
Imports Microsoft.Win32
Imports QUAROVIO.EMAIL2DB.Salesforce
Imports System.Xml

<System.Runtime.InteropServices.ComVisible(True)> _
<Microsoft.VisualBasic.ComClass(SFDC.ClassId, SFDC.InterfaceId, SFDC.EventsId)>
Partial Public Class SFDC
    Inherits CRM
    'Attach
    'Create
    'DescribeEntity
    'Init
    'ListEntities
    'Login
    'QueryManual
    'QueryMultiple
    'QueryOperatorList
    'QuerySingle
    'Retrieve
    'Status
    'Update
    'Version
    Private CDomain As System.AppDomain
    ''' <summary>
    ''' The GUIDs COM clients use to reference this class and its interfaces.
    ''' </summary>
    Public Const ClassId As String = "9e9433fe-21bd-4991-b80a-87fc7208dcf0"
    Public Const InterfaceId As String = "42520bdb-3859-487f-b997-6e6fa04bdc56"
    Public Const EventsId As String = "5abcff7c-95bb-4808-97f5-8458961eb8e5"
    ''' <summary>
    ''' Filled by InitSettings from the registry. DoLogin sends no assignment rule header when this
    ''' is empty, sets useDefaultRule when it is "default" in any case, and otherwise sends the text
    ''' as the rule id.
    ''' </summary>
    Private SFDCAssignmentRuleId As String = ""
    ''' <summary>
    ''' Lowercased registry value read by DoLogin: "true", "all" or a text whose substrings "user",
    ''' "autoresponse" and "other" pick the email triggers. Empty turns all three triggers off.
    ''' </summary>
    Private SFDCEmailHeader As String = ""
    ''' <summary>
    ''' Nothing until DoLogin succeeds, and set back to Nothing whenever a login fails, so Status
    ''' can test it.
    ''' </summary>
    Private SFDCService As SforceService
    ''' <summary>
    ''' The parameterless UTF8Encoding writes no byte order mark, so the output files of
    ''' DescribeEntity and ListEntities start directly with text.
    ''' </summary>
    Private UTF8 As New System.Text.UTF8Encoding
    ''' <summary>
    ''' Set on each Login from the fourth credential part; when it is True, DoLogin uses the test
    ''' login endpoint.
    ''' </summary>
    Private Sandbox As Boolean
    ''' <summary>
    ''' Credentials are kept from Login so DoLogin can use them; DoLogin sends the password with the
    ''' security token appended.
    ''' </summary>
    Private Username As String
    Private Password As String
    Private SecurityToken As String
#Region "COM Registration Functions"
    ''' <summary>
    '''  Registers the COM information in the Registry.
    ''' </summary>
    ''' <param name="T">Type of the COM object.</param>
    <System.Runtime.InteropServices.ComRegisterFunction()> _
    Public Shared Sub RegisterClass(ByVal t As System.Type)
        Dim Key As String

        ' Shim the basic CLSID value
        Key = "CLSID\\" + t.GUID.ToString("B")
        ' The CLSID key is opened, not created, so it must already exist when this runs. If it
        ' does not, regKey is Nothing and the next call throws.
        Dim regKey As RegistryKey = Registry.ClassesRoot.OpenSubKey(Key, True)

        ' Control value
        regKey.CreateSubKey("Control").Close()

        ' MiscStatus value: OLEMISC_RECOMPOSEONRESIZE | OLEMISC_CANTLINKINSIDE
        '                   | OLEMISC_INSIDEOUT | OLEMISC_ACTIVATEWHENVISIBLE
        '                   | OLEMISC_SETCLIENTSITEFIRST
        Dim subKey As RegistryKey = regKey.CreateSubKey("MiscStatus")
        subKey.SetValue("", "131201")
        subKey.Close()

        ' TypeLib value: TypeLib GUID
        subKey = regKey.CreateSubKey("TypeLib")
        ' The type library GUID is taken from the assembly the type lives in, so it matches the
        ' library exported for that assembly.
        Dim guidTypeLib As Guid = System.Runtime.InteropServices.Marshal.GetTypeLibGuidForAssembly(t.Assembly)
        subKey.SetValue("", guidTypeLib.ToString("B"))
        subKey.Close()

        ' Version: Assembly and Class Version
        subKey = regKey.CreateSubKey("Version")
        Dim assemblyVersion As Version = t.Assembly.GetName.Version
        Dim versionStr As String = assemblyVersion.ToString()

        ' The assembly version string is written as is, except that exactly "0.0" is written as
        ' "1.0".
        If versionStr = "0.0" Then
            versionStr = "1.0"
        End If

        subKey.SetValue("", versionStr)
        subKey.Close()
        regKey.Close()

    End Sub

    ''' <summary>
    ''' Unregisters the COM information in the Registry.
    ''' </summary>
    ''' <param name="T">Type of the COM object.</param>
    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    Public Shared Sub UnregisterClass(ByVal t As System.Type)
        Dim Key As String

        ' deleting the key tree unregisters the type
        Key = "CLSID\\" + t.GUID.ToString("B")
        ' Deleting the whole CLSID tree also removes the Control, MiscStatus, TypeLib and Version
        ' subkeys written by RegisterClass.
        Registry.ClassesRoot.DeleteSubKeyTree(Key)
    End Sub
#End Region

#Region "Helper Functions"
    ''' <summary>
    ''' Returns one XmlElement per ParamFile key, named by the key, with its text formatted by
    ''' FieldData. Keys to be cleared go into the caller's NullFields list instead of the result.
    ''' For example, key Amount with type currency and value "12" becomes
    ''' &lt;Amount&gt;12&lt;/Amount&gt;.
    ''' </summary>
    Private Function ToXml(ByRef P As ParamFile, ByRef NullFields As List(Of String)) As XmlElement()
        Dim Elements As New List(Of XmlElement)
        Dim xdoc As New XmlDocument
        For Each Key As String In P.Keys
            Dim bBadDate As Boolean = False
            ' The literal value "{null}" asks for the field to be cleared on the server, so no
            ' element is built for it.
            If P.Item(Key).Value = "{null}" Then
                NullFields.Add(Key)
            Else
                Dim xele = xdoc.CreateElement(Key)
                Dim dt As Date
                Select Case P(Key).FieldData.ToLower
                    Case "date", "datetime"
                        ' Date.TryParse follows the current culture, so the same text can parse
                        ' differently on machines with other regional settings.
                        Dim result As Boolean = Date.TryParse(P.Item(Key).Value, dt)
                        If result = True Then
                            ' A datetime is given in local time and sent in UTC, as the Z says; a
                            ' date is sent as read. For example, "2012-03-04 14:05" in UTC+1
                            ' becomes "2012-03-04T13:05:00Z".
                            If P(Key).FieldData.ToLower = "datetime" Then dt = dt.ToUniversalTime()
                            xele.InnerText = dt.ToString("yyyy-MM-ddTHH:mm:ssZ")
                        Else
                            ' A date that will not parse is cleared rather than sent as text, and
                            ' bBadDate keeps its element out of the list.
                            NullFields.Add(Key)
                            bBadDate = True
                        End If
                    Case Else
                        xele.InnerText = P.Item(Key).Value
                End Select
                If bBadDate = False Then
                    Elements.Add(xele)
                End If
            End If
        Next
        ' The elements all come from one XmlDocument but are never appended to it; they serve only
        ' as the sObject's Any content.
        Return Elements.ToArray
    End Function

    ''' <summary>
    ''' One sObject of the given type from a ParamFile: its fields as the Any elements, the
    ''' "{null}" values and bad dates in fieldsToNull.
    ''' </summary>
    Private Function ToSObject(ByVal EntityType As String, ByVal P As ParamFile) As sObject
        Dim NullFields As New List(Of String)
        Dim Record As New sObject
        Record.type = EntityType
        Record.Any = ToXml(P, NullFields)
        ' fieldsToNull stays Nothing when nothing is to be cleared, so no empty list is sent.
        If NullFields.Count > 0 Then Record.fieldsToNull = NullFields.ToArray
        Return Record
    End Function

    ''' <summary>
    ''' Only the first error is reported, as status code and message. A failed result with no errors
    ''' gives just "ERROR: ".
    ''' </summary>
    Private Function SaveError(ByVal Result As SaveResult) As String
        If Result.errors Is Nothing OrElse Result.errors.Length = 0 Then
            Return "ERROR: "
        End If
        Return "ERROR: " & Result.errors(0).statusCode.ToString & " " & Result.errors(0).message
    End Function
#End Region

#Region "CRM Interface Functions"
    ''' <summary>
    ''' Writes one line per field of the entity: name|label|type|createable|updateable|always-true
    ''' flag|nillable|options, with the flags rendered by BoolToY. A picklist whose value is "A,B"
    ''' and label "X" gives "options={A%COMMA%B,X}".
    ''' </summary>
    <System.Runtime.InteropServices.DispId(ComDispId.DescribeEntity)> _
    Public Overrides Function DescribeEntity(ByVal EntityName As String, ByVal ToFile As String) As String
        ' The writer is declared outside the Try so that Finally can close it even when the
        ' describe call throws.
        Dim objWriter As StreamWriter = Nothing
        Try
            ' ToFile is checked before EntityName. The file is opened and truncated before the
            ' service is called, so a failed describe leaves an empty or partial file.
            If ToFile.Length = 0 Then
                Return "ERROR: No entity list file specified."
            End If
            If EntityName.Length = 0 Then
                Return "ERROR: No entity name specified."
            End If
            objWriter = New StreamWriter(ToFile, False, UTF8)
            Dim Results() As DescribeSObjectResult = SFDCService.describeSObjects(New String() {EntityName})
            ' Only one name is asked for, so only the first result is read.
            If Results.Length > 0 Then
                For Each entityField As Field In Results(0).fields
                    Dim picklist = entityField.picklistValues
                    Dim picklistStringBuilder As New System.Text.StringBuilder
                    ' When a field has no picklist, the builder stays empty and the line ends in a
                    ' bare "|".
                    If Not picklist Is Nothing Then
                        Dim first As Boolean = True
                        picklistStringBuilder.Append("options={")
                        For Each picklistValue As PicklistEntry In picklist
                            If first = False Then
                                picklistStringBuilder.Append(";")
                            Else
                                first = False
                            End If

                            ' Commas and semicolons in values and labels are replaced with
                            ' markers, because a comma separates value from label and a semicolon
                            ' separates entries.
                            picklistStringBuilder.Append(picklistValue.value.ToString().Replace(",", "%COMMA%").Replace(";", "%SEMICOLON%"))
                            picklistStringBuilder.Append(",")
                            picklistStringBuilder.Append(picklistValue.label.ToString().Replace(",", "%COMMA%").Replace(";", "%SEMICOLON%"))
                        Next
                        picklistStringBuilder.Append("}")
                    End If
                    objWriter.WriteLine(Join(New String() {entityField.name, entityField.label, entityField.type.ToString, BoolToY(entityField.createable), BoolToY(entityField.updateable), BoolToY(True), BoolToY(entityField.nillable), picklistStringBuilder.ToString()}, "|"))
                Next
            End If
            Return "OK"
        Catch ex As Exception
            ' ex.ToString includes the exception type and stack trace, not only the message.
            Return "ERROR: " & ex.ToString
        Finally
            If Not objWriter Is Nothing Then
                objWriter.Close()
                objWriter = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Uploads a local file as an Attachment record whose parent is EntityID. FileName becomes the
    ''' record's Name and picks its ContentType. Returns "OK: " with a space before the new id.
    ''' </summary>
    <System.Runtime.InteropServices.DispId(ComDispId.Attach)> _
    Public Overrides Function Attach(ByVal EntityType As String, ByVal EntityID As String, ByVal FileName As String, ByVal FromFile As String) As String
        Try
            If EntityID.Length = 0 Then
                Return "ERROR: Required Parameter EntityID empty"
            End If
            If EntityType.Length = 0 Then
                Return "ERROR: Required Parameter EntityType empty"
            End If
            If FileName.Length = 0 Then
                Return "ERROR: Required Parameter FileName empty"
            End If
            If FromFile.Length = 0 Then
                Return "ERROR: Required Parameter FromFile empty"
            End If
            ' Dir returns an empty string when no file matches the path, which is how a missing
            ' file is detected.
            If Len(Dir(FromFile)) = 0 Then
                Return "ERROR: File not found " + FromFile
            End If
            Dim xdoc As New XmlDocument
            Dim Fields As New List(Of XmlElement)
            ' The whole file is read into memory and sent base64-encoded as Body, so its size is
            ' limited by memory and the request size the service accepts.
            For Each Pair As String() In New String()() {New String() {"ParentId", EntityID}, New String() {"Name", FileName}, New String() {"ContentType", MimeType(FileName)}, New String() {"Body", System.Convert.ToBase64String(File.ReadAllBytes(FromFile))}}
                Dim xele = xdoc.CreateElement(Pair(0))
                xele.InnerText = Pair(1)
                Fields.Add(xele)
            Next
            Dim Attachment As New sObject
            Attachment.type = "Attachment"
            Attachment.Any = Fields.ToArray
            Dim Results() As SaveResult = SFDCService.create(New sObject() {Attachment})
            ' Only one record is sent, so only the first SaveResult is checked.
            If Not Results(0).success Then
                Return SaveError(Results(0))
            End If
            Return "OK: " & Results(0).id
        Catch ex As Exception
            Return "ERROR: " & ex.ToString
        End Try
    End Function

    ''' <summary>
    ''' Creates one record of EntityType from the ParamFile fields and returns "OK:" with the new id
    ''' and no space.
    ''' </summary>
    <System.Runtime.InteropServices.DispId(ComDispId.Create)> _
    Public Overrides Function Create(ByVal EntityType As String, ByVal FromFile As String) As String
        Try
            If EntityType.Length = 0 Then
                Return "ERROR: Entity Type Not Specified"
            End If
            If FromFile.Length = 0 Then
                Return "ERROR: From File Not Specified"
            End If
            If Dir(FromFile) = "" Then
                Return "ERROR: From File " + FromFile + " Does Not Exist"
            End If
            Dim Results() As SaveResult = SFDCService.create(New sObject() {ToSObject(EntityType, New ParamFile(FromFile))})
            If Not Results(0).success Then
                Return SaveError(Results(0))
            End If
            Return "OK:" & Results(0).id
        Catch ex As Exception
            Return "ERROR: " & ex.ToString
        End Try
    End Function

    ''' <summary>
    ''' Updates the record with the given ID from the ParamFile fields. "{null}" values and bad
    ''' dates clear their fields, and the other fields of the record are left as they are.
    ''' </summary>
    <System.Runtime.InteropServices.DispId(ComDispId.Update)> _
    Public Overrides Function Update(ByVal EntityType As String, ByVal ID As String, ByVal FromFile As String) As String
        Try
            If EntityType.Length = 0 Then
                Return "ERROR: Entity Type Not Specified"
            End If
            If FromFile.Length = 0 Then
                Return "ERROR: From File Not Specified"
            End If
            If Dir(FromFile) = "" Then
                Return "ERROR: From File " + FromFile + " Does Not Exist"
            End If
            Dim Record As sObject = ToSObject(EntityType, New ParamFile(FromFile))
            ' The Id is set after ToSObject, because ToSObject builds only the type and the field
            ' elements.
            Record.Id = ID
            Dim Results() As SaveResult = SFDCService.update(New sObject() {Record})
            If Not Results(0).success Then
                Return SaveError(Results(0))
            End If
            Return "OK"
        Catch ex As Exception
            Return "ERROR: " & ex.ToString
        End Try
    End Function

    <System.Runtime.InteropServices.DispId(ComDispId.QuerySingle)> _
    Public Overrides Function QuerySingle(ByVal EntityType As String, ByVal Columns As String, ByVal UseOr As Boolean, ByVal FromFile As String) As String
        Try
            If EntityType.Length = 0 Then
                Return "ERROR: Entity Type Not Specified"
            End If
            If FromFile.Length = 0 Then
                Return "ERROR: From File Not Specified"
            End If
            If Dir(FromFile) = "" Then
                Return "ERROR: From File " + FromFile + " Does Not Exist"
            End If
            Dim P As New ParamFile(FromFile)
            Dim Conditions As New List(Of String)
            For Each Key As String In P.Keys
                With P(Key)
                    Dim Op As String = .Op
                    ' An entry with no operator is compared with "=".
                    If Op.Length = 0 Then Op = "="
                    Dim Val As String
                    Select Case Op.ToUpper
                        Case "IN", "NOT IN", "INCLUDES", "EXCLUDES"
                            ' For list operators the value is split on commas and each item is
                            ' formatted on its own, so a single item cannot contain a comma.
                            Val = "(" & Join(Array.ConvertAll(.Value.Split(","c), Function(Item) SoqlValue(.FieldData, Item)), ",") & ")"
                        Case Else
                            Val = SoqlValue(.FieldData, .Value)
                    End Select
                    ' The condition uses the entry's Field property, not the ParamFile key.
                    Conditions.Add(.Field & " " & Op & " " & Val)
                End With
            Next
            Dim Soql As String = "SELECT Id"
            If Columns.Length > 0 Then Soql = Soql & "," & Columns
            Soql = Soql & " FROM " & EntityType
            ' UseOr picks one connector for all conditions, with no grouping by parentheses.
            If Conditions.Count > 0 Then Soql = Soql & " WHERE " & Join(Conditions.ToArray, If(UseOr, " OR ", " AND "))
            Soql = Soql & " LIMIT 1"
            Dim Results As QueryResult = SFDCService.query(Soql)
            ' No matching row gives "NOT FOUND" instead of an "ERROR:" result.
            If Results.records Is Nothing OrElse Results.records.Length = 0 Then
                Return "NOT FOUND"
            End If
            Dim Record As sObject = Results.records(0)
            ' With no Columns, only the Id is returned.
            If Columns.Length = 0 Then
                Return "OK:" & Record.Id
            End If
            Dim Values As New List(Of String)
            ' Values come back in the order of Columns. Each column is trimmed and matched
            ' case-insensitively against the element local names, and a column with no match gives
            ' an empty value.
            For Each Col As String In Columns.Split(","c)
                Dim Val As String = ""
                If Record.Any IsNot Nothing Then
                    For Each xele As XmlElement In Record.Any
                        If String.Compare(xele.LocalName, Col.Trim, True) = 0 Then
                            Val = xele.InnerText
                            Exit For
                        End If
                    Next
                End If
                ' As MSCRM2011 writes text: commas as Chr(30), CR LF as Chr(27).
                Values.Add(Val.Replace(",", Chr(30)).Replace(vbCrLf, Chr(27)))
            Next
            ' Commas inside values were replaced above, so callers can split this result on
            ' commas.
            Return "OK:" & Join(Values.ToArray, ",")
        Catch ex As Exception
            Return "ERROR: " & ex.ToString
        End Try
    End Function

    ''' <summary>
    ''' Does nothing; Login does the setup.
    ''' </summary>
    <System.Runtime.InteropServices.DispId(ComDispId.Init)> _
    Public Overrides Sub Init()
        'Not Used
    End Sub

    ''' <summary>
    ''' Writes one "name|label" line for each sObject type the describeGlobal call returns,
    ''' overwriting ToFile.
    ''' </summary>
    <System.Runtime.InteropServices.DispId(ComDispId.ListEntities)> _
    Public Overrides Function ListEntities(ByVal ToFile As String) As String
        Dim objWriter As StreamWriter = Nothing
        Try
            If ToFile.Length = 0 Then
                Return "ERROR: No entity list file specified."
            End If
            objWriter = New StreamWriter(ToFile, False, UTF8)
            Dim Results As DescribeGlobalResult = SFDCService.describeGlobal
            For Each entity In Results.sobjects
                objWriter.WriteLine(entity.name & "|" & entity.label)
            Next
            Return "OK"
        Catch ex As Exception
            Return "ERROR: " & ex.ToString
        Finally
            If Not objWriter Is Nothing Then
                objWriter.Close()
                objWriter = Nothing
            End If
        End Try
    End Function

    ''' <summary>
    ''' Builds a new service on each call, which replaces any earlier session. Returns "OK" or an
    ''' "ERROR:" text, and leaves SFDCService Nothing on failure.
    ''' </summary>
    Private Function DoLogin() As String
        Try
            SFDCService = New SforceService
            ' Without Sandbox, the proxy's built-in login URL is used.
            If Sandbox = True Then
                SFDCService.Url = "https://test.salesforce.com/services/Soap/u/24.0"
            End If
            ' The timeout is in milliseconds, so each call may take up to 60 seconds.
            SFDCService.Timeout = 60000
            Dim Results As LoginResult = SFDCService.login(Username, Password & SecurityToken)
            If Results.passwordExpired = True Then
                SFDCService = Nothing
                Return "ERROR: Salesforce.com password has expired.  You must login to Salesforce.com to reset it."
            Else
                ' After login, every call must go to the serverUrl that login returned and carry
                ' its session id.
                SFDCService.Url = Results.serverUrl
                SFDCService.SessionHeaderValue = New SessionHeader
                SFDCService.SessionHeaderValue.sessionId = Results.sessionId

                If SFDCAssignmentRuleId.Length > 0 Then
                    SFDCService.AssignmentRuleHeaderValue = New AssignmentRuleHeader
                    If SFDCAssignmentRuleId.ToLower = "default" Then
                        SFDCService.AssignmentRuleHeaderValue.useDefaultRule = True
                    Else
                        SFDCService.AssignmentRuleHeaderValue.assignmentRuleId = SFDCAssignmentRuleId
                    End If
                End If

                If SFDCEmailHeader.Length > 0 Then
                    SFDCService.EmailHeaderValue = New EmailHeader
                    ' "true" and "all" must match exactly. Any other text is searched for
                    ' keywords, so "user,other" turns on user and other emails but not
                    ' auto-responses.
                    If SFDCEmailHeader = "true" Then
                        SFDCService.EmailHeaderValue.triggerUserEmail = True
                        SFDCService.EmailHeaderValue.triggerAutoResponseEmail = False
                        SFDCService.EmailHeaderValue.triggerOtherEmail = False
                    ElseIf SFDCEmailHeader = "all" Then
                        SFDCService.EmailHeaderValue.triggerAutoResponseEmail = True
                        SFDCService.EmailHeaderValue.triggerUserEmail = True
                        SFDCService.EmailHeaderValue.triggerOtherEmail = True

                    Else
                        SFDCService.EmailHeaderValue.triggerUserEmail = SFDCEmailHeader.Contains("user")
                        SFDCService.EmailHeaderValue.triggerAutoResponseEmail = SFDCEmailHeader.Contains("autoresponse")
                        SFDCService.EmailHeaderValue.triggerOtherEmail = SFDCEmailHeader.Contains("other")

                    End If
                Else
                    ' With no setting, a header with all three triggers off is still sent, so by
                    ' default no emails are triggered.
                    SFDCService.EmailHeaderValue = New EmailHeader
                    SFDCService.EmailHeaderValue.triggerUserEmail = False
                    SFDCService.EmailHeaderValue.triggerAutoResponseEmail = False
                    SFDCService.EmailHeaderValue.triggerOtherEmail = False

                End If

                Return "OK"
            End If
        Catch ex As Exception
            SFDCService = Nothing
            Return "ERROR: " & ex.ToString
        End Try
    End Function

    ''' <summary>
    ''' Expects "user|password|token|mode". With fewer than four parts the index fails and "ERROR:"
    ''' text is returned; otherwise the result of DoLogin is returned.
    ''' </summary>
    <System.Runtime.InteropServices.DispId(ComDispId.Login)> _
    Public Overrides Function Login(ByVal LoginParams As String) As String
        Try
            ' A failure to read settings is ignored, so login goes on with the values already in
            ' the fields.
            InitSettings()
        Catch ex As Exception

        End Try
        Try
            Dim Params() As String = LoginParams.Split("|"c)
            ' The match is exact and case-sensitive, and each login sets the mode anew.
            If Params(3) = "Sandbox" Then
                Sandbox = True
            Else
                Sandbox = False
            End If
            Username = Params(0)
            Password = Params(1)
            SecurityToken = Params(2)
            Return DoLogin()
        Catch ex As Exception
            Return "ERROR: " & ex.ToString
        End Try
    End Function

    ''' <summary>
    ''' Returns a fixed error text without contacting the service.
    ''' </summary>
    <System.Runtime.InteropServices.DispId(ComDispId.Retrieve)> _
    Public Overrides Function Retrieve(ByVal EntityType As String, ByVal ID As String, ByVal ToFile As String) As String
        Return "ERROR: NOT IMPLEMENTED"
    End Function

    <System.Runtime.InteropServices.DispId(ComDispId.[Status])> _
    Public Overrides Function [Status]() As String
        ' DoLogin drops the service when a login fails, so this reports READY only after a
        ' successful one.
        If SFDCService Is Nothing Then
            Return "NOT READY"
        Else
            Return "READY"
        End If
    End Function

    ''' <summary>
    ''' The result is the extension key's "Content Type" from HKCR. Otherwise, including on any
    ''' error, "application/octet-stream" is returned.
    ''' </summary>
    Private Function MimeType(Filename As String) As String
        Dim mime As String = "application/octet-stream"
        Try
            ' GetExtension keeps the leading dot, as in ".pdf", which matches the extension key
            ' names under HKCR.
            Dim ext As String = System.IO.Path.GetExtension(Filename).ToLower()
            Dim regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(ext)
            If regKey IsNot Nothing Then
                If regKey.GetValue("Content Type") IsNot Nothing Then mime = regKey.GetValue("Content Type").ToString()
                regKey.Close()
            End If
        Catch ex As Exception
        End Try
        Return mime
    End Function
    ''' <summary>
    ''' A QuerySingle operand as SOQL takes it for the field's type: date literals and dates
    ''' (written as ToXml writes them), numbers and booleans unquoted, the rest quoted.
    ''' </summary>
    Private Function SoqlValue(ByVal FieldData As String, ByVal Val As String) As String
        Dim dt As Date
        Select Case FieldData.ToLower
            Case "date", "datetime"
                ' SOQL date literals and unparseable text pass through unquoted. "LAST_N_DAYS:30"
                ' stays as it is, a date gives "2012-03-04", and a datetime is converted to UTC
                ' with a Z.
                If IsDateLiteral(Val) OrElse Not Date.TryParse(Val, dt) Then Return Val
                If FieldData.ToLower = "date" Then Return dt.ToString("yyyy-MM-dd")
                Return dt.ToUniversalTime().ToString("yyyy-MM-ddTHH:mm:ssZ")
            Case "int", "double", "currency", "percent", "boolean"
                Return Val
        End Select
        ' Backslashes are escaped before quotes, so the backslashes added for quotes are not
        ' doubled. For example, O'Brien becomes 'O\'Brien'.
        Return "'" & Val.Replace("\", "\\").Replace("'", "\'") & "'"
    End Function

    ''' <summary>
    ''' Compares the text before the first colon, in any case, with the SOQL date literal names. A
    ''' matching Case has no body and leaves the Select, which reaches Return True. "last_n_days:7"
    ''' gives True, and "2012-03-04T10:00:00" is cut to "2012-03-04T10" and gives False.
    ''' </summary>
    Private Function IsDateLiteral(ByVal Val As String) As Boolean
        Dim str As String
        If Val.Contains(":") Then
            str = Val.Split(":"c)(0)
        Else
            str = Val
        End If
        Select Case str.ToUpper
            Case "YESTERDAY", "TODAY", "TOMORROW"
            Case "LAST_WEEK", "THIS_WEEK", "NEXT_WEEK"
            Case "LAST_MONTH", "THIS_MONTH", "NEXT_MONTH"
            Case "LAST_90_DAYS", "NEXT_90_DAYS"
            Case "LAST_N_DAYS", "NEXT_N_DAYS"
            Case "THIS_QUARTER", "LAST_QUARTER", "NEXT_QUARTER", "NEXT_N_QUARTERS", "LAST_N_QUARTERS"
            Case "THIS_YEAR", "LAST_YEAR", "NEXT_YEAR", "NEXT_N_YEARS", "LAST_N_YEARS"
            Case "THIS_FISCAL_QUARTER", "LAST_FISCAL_QUARTER", "NEXT_FISCAL_QUARTER", "NEXT_N_FISCAL_QUARTERS", "LAST_N_FISCAL_QUARTERS"
            Case "THIS_FISCAL_YEAR", "LAST_FISCAL_YEAR", "NEXT_FISCAL_YEAR", "NEXT_N_FISCAL_YEARS", "LAST_N_FISCAL_YEARS"
            Case Else
                Return False
        End Select
        Return True
    End Function

    <System.Runtime.InteropServices.DispId(ComDispId.QueryManual)> _
    Public Overrides Function QueryManual(ByVal Query As String, ByVal ToFile As String) As String
        Return "ERROR: NOT IMPLEMENTED"
    End Function

    <System.Runtime.InteropServices.DispId(ComDispId.QueryMultiple)> _
    Public Overrides Function QueryMultiple(ByVal EntityType As String, ByVal Columns As String, ByVal UseOr As Boolean, ByVal RowCount As Integer, ByVal FromFile As String, ByVal ToFile As String) As String
        Return "ERROR: NOT IMPLEMENTED"
    End Function

    ''' <summary>
    ''' The operators that QuerySingle accepts, separated by commas; "NOT IN" contains a space. IN,
    ''' NOT IN, INCLUDES and EXCLUDES take comma-separated value lists.
    ''' </summary>
    <System.Runtime.InteropServices.DispId(ComDispId.QueryOperatorList)> _
    Public Overrides Function QueryOperatorList() As String
        Return "=,!=,<,<=,>,>=,LIKE,IN,NOT IN,INCLUDES,EXCLUDES"
    End Function
#End Region

    ''' <summary>
    ''' Opens the Settings key under LocalMachine read-only, trying the native path first and then
    ''' the Wow6432Node path. It reads only the two Salesforce values, and leaves the fields
    ''' unchanged when neither key exists.
    ''' </summary>
    Protected Sub InitSettings()
        Dim subPath As String = "SOFTWARE\\LorlaRo\\Email2DB\\3\\Settings"
        Dim subPath64 As String = "SOFTWARE\\Wow6432Node\\LorlaRo\\Email2DB\\3\\Settings"
        Dim WowLoc As String
        Dim rk As RegistryKey
        rk = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(subPath)
        If rk Is Nothing Then
            rk = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(subPath64)
            If Not rk Is Nothing Then
                WowLoc = "Wow6432Node\\"
            Else
                WowLoc = ""
            End If
        End If

        If rk Is Nothing Then
            rk = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(subPath)
            If rk Is Nothing Then
                rk = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(subPath64)
                If Not rk Is Nothing Then
                    WowLoc = "Wow6432Node\\"
                Else
                    WowLoc = ""
                End If
            End If
        End If

        'SFDC SETTINGS ONLY
        If Not rk Is Nothing Then
            ' A missing value gives an empty string, which DoLogin treats as no assignment rule.
            SFDCAssignmentRuleId = CStr(rk.GetValue("SFDCAssignmentRuleId", ""))
            ' The value is lowercased here, so DoLogin's "true" and "all" checks match any case.
            SFDCEmailHeader = rk.GetValue("SFDCTriggerUserEmail", "").ToString.ToLower
        End If
    End Sub

    ''' <summary>
    ''' Subscribes FatalHandler to unhandled exceptions of the whole AppDomain the object is created
    ''' in.
    ''' </summary>
    Public Sub New()
        CDomain = System.AppDomain.CurrentDomain
        AddHandler CDomain.UnhandledException, AddressOf FatalHandler
    End Sub

    Public Sub FatalHandler(ByVal sender As Object, ByVal args As UnhandledExceptionEventArgs)
        Dim ex As Exception = CType(args.ExceptionObject, Exception)
    End Sub

    ''' <summary>
    ''' These values fix the COM dispatch id of each method, from Attach at 100 to Version at 113.
    ''' Late-bound clients call by these ids, so changing one changes which method they reach.
    ''' </summary>
    Private Enum ComDispId
        '*** VBInterface functions (order is important)
        Attach = &H64
        Create = &H65
        DescribeEntity = &H66
        Init = &H67
        ListEntities = &H68
        Login = &H69
        QueryManual = &H6A
        QueryMultiple = &H6B
        QueryOperatorList = &H6C
        QuerySingle = &H6D
        Retrieve = &H6E
        [Status] = &H6F
        Update = &H70
        Version = &H71
    End Enum

End Class
