' Wraps a Microsoft.Xrm.Sdk organization service in a COM-visible class, so COM callers can log
' in, read metadata, query, create, update and attach notes using only strings and files. Login
' must succeed first: it splits a pipe-delimited parameter string, builds an
' OrganizationServiceProxy and stores it in the shared Service field that the data methods call.
' Results come back as status strings starting with "OK", "ERROR", "NOT FOUND" or "READY". Bulk
' output goes to a caller-named UTF-8 file, with fields joined by "|" or ",". Input records and
' query conditions are read through ParamFile, and values are converted between text and SDK types
' by StringToValue and AttributeToString.
Imports Microsoft.Xrm.Sdk
Imports Microsoft.Xrm.Client
Imports System.IO
Imports System.ServiceModel.Description
Imports Microsoft.Xrm.Sdk.Client
Imports Microsoft.Xrm.Sdk.Discovery
Imports Microsoft.Xrm.Sdk.Messages
Imports Microsoft.Xrm.Sdk.Metadata
Imports Microsoft.Xrm.Sdk.Query
Imports System.Text
Imports Microsoft.Win32
Imports System.Runtime.InteropServices


''' <summary>
''' ComClass takes the three GUID constants below as the class, interface and event identities that
''' COM clients bind to. Each public member pins its dispatch ID through the ComDispId enum.
''' </summary>
<ComVisible(True)> _
<ComClass(MSCRM2011.ClassId, MSCRM2011.InterfaceId, MSCRM2011.EventsId)> _
Public Class MSCRM2011
    Inherits CRM

    ' The following are the GUIDs used by COM clients to 
    ' reference this class/interface.
    Public Const ClassId As String = "bddf45f7-7585-4f7e-bdda-55971bc33cc8"
    Public Const InterfaceId As String = "3d94d220-9282-4a07-b93a-69e4a011067f"
    Public Const EventsId As String = "9ae40de2-a617-42fd-a142-5f608d1b632a"

    ' The Dispatch IDs used in the implementation of this interface.
    Private Enum ComDispId
        ''' <summary>
        ''' These values are the dispatch IDs that late-bound COM clients call through. Renumbering
        ''' a member changes the ID a client must use, so existing numbers should stay fixed and new
        ''' members should get new numbers.
        ''' </summary>
        Attach = 100
        Create = 101
        DescribeEntity = 102
        Init = 103
        ListEntities = 104
        Login = 105
        QueryManual = 106
        QueryMultiple = 107
        QueryOperatorList = 108
        QuerySingle = 109
        Retrieve = 110
        Status = 111
        Update = 112
        Version = 113
    End Enum

    ''' <summary>
    ''' Login fills these five from positions 0 to 4 of its parameter string. They keep their values
    ''' after the call, whether or not the connection succeeds.
    ''' </summary>
    Private URL As String
    Private Organization As String
    Private Domain As String
    Private Username As String
    Private Password As String

    ''' <summary>
    ''' Service stays Nothing until a Login succeeds, and Status reports only this. The data methods
    ''' call it directly, so a call made before Login raises inside their Try and comes back as an
    ''' ERROR string.
    ''' </summary>
    Private Service As IOrganizationService
    ''' <summary>
    ''' Holds the most recently built proxy. After a successful Login, Service refers to this same
    ''' object.
    ''' </summary>
    Private Proxy As OrganizationServiceProxy

    ''' <summary>
    ''' The parameterless UTF8Encoding constructor does not emit a byte order mark, so every output
    ''' file written with it starts directly with data.
    ''' </summary>
    Private UTF8 As UTF8Encoding = New UTF8Encoding()


    ''' <summary>
    ''' Holds the application domain whose UnhandledException event New subscribes to. That
    ''' subscription keeps this instance reachable for as long as the domain lives.
    ''' </summary>
    Private CDomain As AppDomain


    ''' <summary>
    ''' Adds extra entries under the class's CLSID key, which is named from the type's GUID in
    ''' braced "B" form. The key is opened for writing rather than created, so it must already exist
    ''' when this runs.
    ''' </summary>
    <ComRegisterFunctionAttribute()> Public Shared Sub RegisterClass(ByVal t As Type)
        ' This function is called by the system during component registration.
        ' It is very important that if this code reports an error, you let
        ' the setup program fail.  To do so, throw an exception.  To let setup
        ' succeed, return without throwing an exception.

        Dim sSubKey As String = "CLSID\\" & t.GUID.ToString("B")
        Dim oSubKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(sSubKey, True)
        ' A "Control" subkey under a CLSID is the registry marker that lists the class as a
        ' control. It is created and closed straight away because it needs no values.
        oSubKey.CreateSubKey("Control").Close()

        Dim oRegKey As RegistryKey = oSubKey.CreateSubKey("MiscStatus")
        oRegKey.SetValue("", "131201")
        oRegKey.Close()

        oRegKey = oSubKey.CreateSubKey("TypeLib")
        ' Stores the assembly's type library GUID in braced form as the TypeLib key's default
        ' value.
        Dim g As Guid = Marshal.GetTypeLibGuidForAssembly(t.Assembly)
        oRegKey.SetValue("", g.ToString("B"))
        oRegKey.Close()

        oRegKey = oSubKey.CreateSubKey("Version")
        Dim v As Version = t.Assembly.GetName().Version
        Dim r As String = v.ToString()
        If (r = "0.0") Then
            r = "1.0"
        End If
        oRegKey.SetValue("", r)
        oRegKey.Close()
        ' The parent key is closed only after all four subkeys have been written through it.
        oSubKey.Close()

    End Sub

    <ComUnregisterFunctionAttribute()> Public Shared Sub UnregisterClass(ByVal t As Type)
        ' This function is called by the system during component unregistration.
        ' It is very important that if this code reports an error, you let
        ' the setup program fail.  To do so, throw an exception.  To let setup
        ' succeed, return without throwing an exception.

        Dim sSubKey As String = "CLSID\\" & t.GUID.ToString("B")
        ' Deletes the CLSID key together with every subkey that RegisterClass added.
        ' DeleteSubKeyTree throws if the key is absent, which makes unregistration fail as the
        ' note above describes.
        Microsoft.Win32.Registry.ClassesRoot.DeleteSubKeyTree(sSubKey)
    End Sub


    ' Subscribe to the AppDomain.UnhandledException event.
    Public Sub New()


        ' The handler is attached once per instance, so creating several instances attaches
        ' several handlers to the same domain event.
        CDomain = AppDomain.CurrentDomain
        AddHandler CDomain.UnhandledException, AddressOf FatalHandler
    End Sub


    ''' <summary>
    ''' Runs when an exception escapes on any thread of the domain. Handling this event does not
    ''' stop the process from terminating.
    ''' </summary>
    Sub FatalHandler(ByVal sender As Object, ByVal args As UnhandledExceptionEventArgs)
        Dim e As Exception = DirectCast(args.ExceptionObject, Exception)
    End Sub

    ''' <summary>
    ''' Has no body. Connection setup happens in Login, so calling Init does not prepare Service.
    ''' </summary>
    <DispId(ComDispId.Init)> _
    Public Overloads Overrides Sub Init()

    End Sub


    ''' <summary>
    ''' Fetches the full metadata of one entity and writes one "|"-separated line per attribute that
    ''' has a user-localized display name. The fields are logical name, label, type name, the
    ''' create, update and read flags, a required flag, and a type-specific extra field. Returns
    ''' "OK", or "ERROR:" followed by the exception text with no space after the colon.
    ''' </summary>
    <DispId(ComDispId.DescribeEntity)> _
    Public Overloads Overrides Function DescribeEntity(ByVal EntityName As String, ByVal ToFile As String) As String
        Dim TextCode As String
        Dim Descr As String
        Dim AttMeta As AttributeMetadata
        Dim Extra As String
        Dim First As Boolean

        Dim PickMeta As PicklistAttributeMetadata
        Dim PickOpt As OptionMetadata


        Dim StateMeta As StateAttributeMetadata
        Dim StateOpt As OptionMetadata
        Dim StatusMeta As StatusAttributeMetadata
        Dim StatusOpt As OptionMetadata
        Dim AttType As AttributeTypeCode

        Dim LookupMeta As LookupAttributeMetadata

        Dim Streamer As StreamWriter = Nothing
        Try


            Dim request As RetrieveEntityRequest = New RetrieveEntityRequest()


            ' EntityFilters.All is needed because a bare Entity filter returns no attribute list,
            ' and the loop below reads Attributes.
            request.EntityFilters = EntityFilters.All

            request.LogicalName = EntityName

            Dim response As RetrieveEntityResponse = Service.Execute(request)

            ' The file is opened only after the metadata request succeeds, so a failed request
            ' leaves any existing file untouched. Passing False overwrites the file instead of
            ' appending to it.
            Streamer = New StreamWriter(ToFile, False, UTF8)

            For Each AttMeta In response.EntityMetadata.Attributes
                With AttMeta
                    Extra = ""
                    AttType = CType(.AttributeType, AttributeTypeCode)

                    ' Only Lookup, Picklist, State and Status fill Extra. Memo, Money, Owner,
                    ' PartyList and every other type leave it empty, so the line ends in a
                    ' trailing "|".
                    Select Case AttType


                        Case AttributeTypeCode.Lookup

                            ' For example, targets account and contact give
                            ' "linktotypes={account,contact}".
                            LookupMeta = CType(AttMeta, LookupAttributeMetadata)
                            Extra = Extra + "linktotypes={"
                            Extra = Extra & Join(LookupMeta.Targets, ",")
                            Extra = Extra + "}"

                        Case AttributeTypeCode.Memo
                        Case AttributeTypeCode.Money
                        Case AttributeTypeCode.Owner
                        Case AttributeTypeCode.PartyList

                        Case AttributeTypeCode.Picklist
                            ' First keeps a separator from being written before the first option.
                            ' For example, options 1 "Hot" and 2 "Cold" give
                            ' "options={1,Hot;2,Cold}". The State and Status branches below build
                            ' the same format.
                            First = True
                            Extra = Extra + "options={"
                            PickMeta = CType(AttMeta, PicklistAttributeMetadata)
                            For Each PickOpt In PickMeta.OptionSet.Options
                                If First = False Then
                                    Extra = Extra + ";"
                                Else
                                    First = False
                                End If
                                Extra = Extra + PickOpt.Value.ToString + "," + PickOpt.Label.UserLocalizedLabel.Label.ToString
                            Next
                            Extra = Extra + "}"

                        Case AttributeTypeCode.State
                            First = True
                            Extra = Extra + "options={"
                            StateMeta = CType(AttMeta, StateAttributeMetadata)
                            For Each StateOpt In StateMeta.OptionSet.Options
                                If First = False Then
                                    Extra = Extra + ";"
                                Else
                                    First = False
                                End If
                                Extra = Extra + StateOpt.Value.ToString + "," + StateOpt.Label.UserLocalizedLabel.Label.ToString
                            Next
                            Extra = Extra + "}"

                        Case AttributeTypeCode.Status
                            First = True
                            Extra = Extra + "options={"
                            StatusMeta = CType(AttMeta, StatusAttributeMetadata)
                            For Each StatusOpt In StatusMeta.OptionSet.Options
                                If First = False Then
                                    Extra = Extra + ";"
                                Else
                                    First = False
                                End If
                                Extra = Extra + StatusOpt.Value.ToString + "," + StatusOpt.Label.UserLocalizedLabel.Label.ToString
                            Next
                            Extra = Extra + "}"

                        Case Else


                    End Select

                    ' Descr stays empty when there is no display name or no label for the user's
                    ' language. Such attributes are left out of the file entirely by the length
                    ' test below.
                    If .DisplayName Is Nothing Then
                        Descr = ""
                    Else
                        If .DisplayName.UserLocalizedLabel Is Nothing Then
                            Descr = ""
                        Else
                            Descr = .DisplayName.UserLocalizedLabel.Label.ToString
                        End If
                    End If




                    If Descr.Length > 0 Then
                        ' The required flag counts both SystemRequired and ApplicationRequired, so
                        ' Recommended and None are written as not required. Type names come from
                        ' AttributeTypeCode in "G" format, for example "Lookup" or "Picklist".
                        Streamer.WriteLine(Join(New String() {.LogicalName, .DisplayName.UserLocalizedLabel.Label.ToString, AttType.ToString("G"), BoolToY(.IsValidForCreate), BoolToY(.IsValidForUpdate), BoolToY(.IsValidForRead), BoolToY(.RequiredLevel.Value = AttributeRequiredLevel.SystemRequired Or .RequiredLevel.Value = AttributeRequiredLevel.ApplicationRequired), Extra}, "|"))

                    End If
                End With

            Next

            TextCode = "OK"
        Catch ex As Exception
            TextCode = "ERROR:" + ex.ToString

        Finally
            ' The writer is closed on both paths. If a failure happens partway through the loop,
            ' the lines already written stay in the file while the method returns ERROR.
            If Streamer IsNot Nothing Then
                Streamer.Close()
                Streamer = Nothing
            End If
        End Try

        Return TextCode

    End Function
    ''' <summary>
    ''' Writes one "logicalname|displayname" line per entity that has a user-localized display name.
    ''' Only entity-level metadata is requested, so no attributes are loaded. Returns "OK" or
    ''' "ERROR:" followed by the exception text.
    ''' </summary>
    <DispId(ComDispId.ListEntities)> _
    Public Overloads Overrides Function ListEntities(ByVal ToFile As String) As String


        Dim Descr, TextCode As String
        Dim Streamer As StreamWriter = Nothing
        Try
            Dim request As New RetrieveAllEntitiesRequest

            request.EntityFilters = EntityFilters.Entity
            ' RetrieveAsIfPublished makes unpublished customizations appear in the list as well.
            request.RetrieveAsIfPublished = True
            Dim response As RetrieveAllEntitiesResponse = Service.Execute(request)

            Streamer = New StreamWriter(ToFile, False, UTF8)

            For Each EntityMetadata As EntityMetadata In response.EntityMetadata
                With EntityMetadata

                    If .DisplayName Is Nothing Then
                        Descr = ""
                    Else
                        If .DisplayName.UserLocalizedLabel Is Nothing Then
                            Descr = ""
                        Else
                            Descr = .DisplayName.UserLocalizedLabel.Label.ToString
                        End If
                    End If


                    If Descr.Length > 0 Then
                        Streamer.WriteLine(Join(New String() {.LogicalName, Descr}, "|"))
                    End If
                End With

            Next


            TextCode = "OK"
        Catch ex As Exception
            TextCode = "ERROR:" + ex.ToString

        Finally
            If Streamer IsNot Nothing Then
                Streamer.Close()
                Streamer = Nothing
            End If
        End Try

        Return TextCode

    End Function


    ''' <summary>
    ''' LoginParams must have the form "url|organization|domain|username|password". No field may
    ''' contain "|". With fewer than five fields, indexing throws and the result is "ERROR: "
    ''' followed by the exception text.
    ''' </summary>
    <DispId(ComDispId.Login)> _
    Public Overloads Overrides Function Login(ByVal LoginParams As String) As String
        Try
            Dim LoginConfig() As String

            LoginConfig = LoginParams.Split("|")
            URL = LoginConfig(0)
            Organization = LoginConfig(1)
            Domain = LoginConfig(2)
            Username = LoginConfig(3)
            Password = LoginConfig(4)

            ' GetServerConfiguration resolves the organization URI, home realm, credentials and
            ' device credentials, and all four are passed straight to the proxy constructor.
            Dim Connection As ServerConnection = New ServerConnection()
            Dim Config As ServerConnection.Configuration = Connection.GetServerConfiguration(URL, Username, Password, Domain, Organization)
            Proxy = New OrganizationServiceProxy(Config.OrganizationUri, Config.HomeRealmUri, Config.Credentials, Config.DeviceCredentials)


            ' Service is assigned only after the proxy is built. A failed Login therefore leaves any
            ' earlier connection in place, and Status reflects that earlier connection.
            If TypeOf Service Is IDisposable Then CType(Service, IDisposable).Dispose()
            Service = Proxy


            Return "OK"


        Catch ex As Exception

            Return "ERROR: " + ex.ToString

        End Try
    End Function


    ''' <summary>
    ''' Reads one record with all its columns and writes one "key|value" line per attribute, in the
    ''' order of the attribute collection. Values are formatted by AttributeToString, and null
    ''' values are written as empty.
    ''' </summary>
    <DispId(ComDispId.Retrieve)> _
    Public Overloads Overrides Function Retrieve(ByVal EntityType As String, ByVal EntityID As String, ByVal ToFile As String) As String
        Dim Streamer As StreamWriter = Nothing
        Dim TextCode As String
        Dim Att As String
        Try
            If EntityType.Length = 0 Then
                Return "ERROR: Entity Type Not Specified"
            End If
            If EntityID.Length = 0 Then
                Return "ERROR: Entity Type Not Specified"
            End If
            If ToFile.Length = 0 Then
                Return "ERROR: From File Not Specified"
            End If

            ' New Guid throws a FormatException for malformed text, which turns into an ERROR
            ' result before any file is opened.
            Dim E As Entity = Service.Retrieve(EntityType, New Guid(EntityID), New ColumnSet(True))

            Streamer = New StreamWriter(ToFile, False, UTF8)


            For Each F As KeyValuePair(Of String, Object) In E.Attributes
                If F.Value Is Nothing Then
                    Att = ""
                Else
                    Att = AttributeToString(F.Value)
                End If
                Streamer.WriteLine(Join(New String() {F.Key, Att}, "|"))


            Next

            TextCode = "OK"
        Catch ex As Exception

            TextCode = "ERROR:" + ex.ToString
        Finally
            If Streamer IsNot Nothing Then
                Streamer.Close()
                Streamer = Nothing
            End If
        End Try
        Return TextCode
    End Function

    ''' <summary>
    ''' Builds a new record from a parameter file. Each key is an attribute's logical name, and its
    ''' item supplies a type name (FieldData) and a text value that StringToValue converts. Returns
    ''' "OK:" followed by the new record's GUID.
    ''' </summary>
    <DispId(ComDispId.Create)> _
    Public Overloads Overrides Function Create(ByVal EntityType As String, ByVal FromFile As String) As String
        Try

            If EntityType.Length = 0 Then
                Return "ERROR: Entity Type Not Specified"
            End If

            If FromFile.Length = 0 Then
                Return "ERROR: From File Not Specified"
            End If


            ' Dir returns an empty string when no file matches the path. The check therefore fails
            ' both for missing files and for paths with no match.
            If Dir(FromFile) = "" Then
                Return "ERROR: From File " + FromFile + " Does Not Exist"
            End If

            Dim ParamFile As ParamFile = New ParamFile(FromFile)

            Dim C As Entity = New Entity(EntityType)
            ' The record is sent with this client-generated id already set, so the GUID returned
            ' by Create identifies the record made with that id.
            C.Id = System.Guid.NewGuid()
            C.Attributes = New AttributeCollection


            For Each F As String In ParamFile.Keys
                With ParamFile(F)
                    ' When StringToValue cannot convert a picklist or lookup value, it returns
                    ' Nothing, and the attribute is then sent as null rather than left out.
                    C.SetAttributeValue(F, StringToValue(.FieldData, .Value))
                End With
            Next

            Dim NewID As Guid = Service.Create(C)

            Return "OK:" + NewID.ToString

        Catch ex As Exception
            Return "ERROR: " + ex.ToString

        End Try

    End Function
    ''' <summary>
    ''' Builds the record the same way as Create, but targets an existing id. Only the attributes
    ''' listed in the file are sent, so other fields on the server keep their values.
    ''' </summary>
    <DispId(ComDispId.Update)> _
    Public Overloads Overrides Function Update(ByVal EntityType As String, ByVal ID As String, ByVal FromFile As String) As String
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

            Dim ParamFile As ParamFile = New ParamFile(FromFile)

            Dim C As Entity = New Entity(EntityType)
            ' ID is not checked for emptiness. An empty or malformed value makes New Guid throw,
            ' which comes back as an ERROR result.
            C.Id = New Guid(ID)
            C.Attributes = New AttributeCollection


            For Each F As String In ParamFile.Keys
                With ParamFile(F)
                    C.SetAttributeValue(F, StringToValue(.FieldData, .Value))
                End With
            Next

            Service.Update(C)

            Return "OK"

        Catch ex As Exception
            Return "ERROR: " + ex.ToString

        End Try
    End Function

    ''' <summary>
    ''' Reports only whether a Login has ever succeeded. It makes no call to the server.
    ''' </summary>
    <DispId(ComDispId.Status)> _
    Public Overloads Overrides Function Status() As String

        If Service Is Nothing Then
            Return "NOT READY"
        Else
            Return "READY"
        End If
    End Function
    ''' <summary>
    ''' Runs a FetchXML query and writes one comma-separated line per record. It returns "OK:", the
    ''' record count and the column list, for example "OK:2:a,b,c".
    ''' </summary>
    <DispId(ComDispId.QueryManual)> _
    Public Overloads Overrides Function QueryManual(ByVal Query As String, ByVal ToFile As String) As String
        Dim Filter As FilterExpression = New FilterExpression
        Dim Streamer As StreamWriter = Nothing
        Dim TextCode As String
        Dim Firstline As Boolean
        Dim Cols As List(Of String) = New List(Of String)
        Dim SendLine As String = ""
        Try

            Dim E As FetchExpression = New FetchExpression(Query)
            Dim request As RetrieveMultipleRequest = New RetrieveMultipleRequest
            request.Query = E
            Dim response As RetrieveMultipleResponse = Service.Execute(request)

            ' NOT FOUND is returned before the output file is opened, so any existing file keeps
            ' its contents.
            If response.EntityCollection.Entities.Count = 0 Then
                Return "NOT FOUND"
            End If


            Streamer = New StreamWriter(ToFile, False, UTF8)

            For Each c As Entity In response.EntityCollection.Entities
                Firstline = True

                ' Columns are collected in the order they are first seen, so earlier rows can be
                ' shorter. For example, if row one has a and b and row two has b and c, row one is
                ' written as two values and row two as a, b, c.
                For Each S As String In c.Attributes.Keys
                    If Cols.Contains(S) Then
                    Else
                        Cols.Add(S)
                    End If
                Next


                ' Values are written with ToString rather than AttributeToString, so commas and
                ' line breaks inside text are written as they are.
                For Each S As String In Cols
                    If c.Attributes.Contains(S) Then
                        SendLine = c.Attributes(S).ToString
                    Else
                        SendLine = ""
                    End If
                    If Firstline Then
                        Firstline = False
                    Else
                        SendLine = "," + SendLine
                    End If

                    Streamer.Write(SendLine)
                Next

                Streamer.WriteLine("")


            Next

            ' The Finally block still runs before this value is returned, so the file is complete
            ' when the caller reads it.
            Return "OK:" & response.EntityCollection.Entities.Count & ":" & Join(Cols.ToArray, ",")

        Catch ex As Exception


            TextCode = "ERROR: " + ex.ToString

        Finally
            If Streamer IsNot Nothing Then
                Streamer.Close()
                Streamer = Nothing
            End If
        End Try
        Return TextCode
    End Function


    ''' <summary>
    ''' Builds a QueryExpression whose conditions come from the parameter file. Each item supplies a
    ''' Field, an operator name (Op) and a Value. Matches from the first page are written to ToFile:
    ''' record ids only when Columns is empty, otherwise one comma-separated line of values per
    ''' record. Returns "OK:" followed by the record count.
    ''' </summary>
    <DispId(ComDispId.QueryMultiple)> _
    Public Overloads Overrides Function QueryMultiple(ByVal EntityType As String, ByVal Columns As String, ByVal UseOr As Boolean, ByVal RowCount As Integer, ByVal FromFile As String, ByVal ToFile As String) As String
        Dim Query As QueryExpression = New QueryExpression
        Dim Filter As FilterExpression = New FilterExpression
        Dim Cols() As String = New String() {}
        Dim Streamer As StreamWriter = Nothing
        Dim Firstline As Boolean
        Dim SendLine As String = ""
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

            Dim ParamFile As ParamFile = New ParamFile(FromFile)


            ' UseOr decides whether all conditions must match (And) or any one is enough (Or).
            ' Conditions cannot be grouped or mixed.
            If UseOr Then
                Filter.FilterOperator = LogicalOperator.Or
            Else
                Filter.FilterOperator = LogicalOperator.And
            End If


            For Each F As String In ParamFile.Keys
                With ParamFile(F)
                    ' The value is passed as a single text argument, whatever the operator.
                    Filter.AddCondition(New ConditionExpression(.Field, GetConditionOperator(.Op), .Value))
                End With
            Next


            Query.Criteria = Filter

            ' Column names are split on commas without trimming, so "name, city" asks for a column
            ' called " city".
            If Columns.Length = 0 Then
                Query.ColumnSet = New ColumnSet(False)
            Else
                Cols = Columns.Split(",")

                Query.ColumnSet = New ColumnSet(Cols)

            End If

            Query.EntityName = EntityType


            ' Add paging.
            Query.PageInfo = New Microsoft.Xrm.Sdk.Query.PagingInfo()

            ' Set the page number property for the current page.
            Query.PageInfo.PageNumber = 1

            ' Set the number of records per page property.
            Query.PageInfo.Count = RowCount

            ' Only page 1 is requested, with RowCount records per page, so at most RowCount
            ' records come back. Later pages are never fetched.
            Dim request As RetrieveMultipleRequest = New RetrieveMultipleRequest

            ' Retrieve a collection of the entity.
            request.Query = Query

            Dim response As RetrieveMultipleResponse = Service.Execute(request)

            If response.EntityCollection.Entities.Count = 0 Then
                Return "NOT FOUND"
            End If


            Streamer = New StreamWriter(ToFile, False, UTF8)


            For Each c As Entity In response.EntityCollection.Entities
                ' With no columns requested, ColumnSet(False) returns no attributes, so only the
                ' record id is written.
                If Columns = "" Then
                    Streamer.WriteLine(c.Id.ToString)
                Else
                    ' Values follow the order in Cols, and a missing attribute gives an empty
                    ' field. For example, Cols "name,city" on a record without city gives
                    ' "Smith,".
                    Firstline = True

                    For Each COL As String In Cols
                        If c.Attributes.Contains(COL) Then
                            ' Option set and reference values are written in the forms
                            ' AttributeToString gives them, and text is escaped.
                            SendLine = AttributeToString(c.Attributes(COL))
                        Else
                            SendLine = ""
                        End If
                        If Firstline Then
                            Firstline = False
                        Else
                            SendLine = "," + SendLine
                        End If

                        Streamer.Write(SendLine)
                    Next

                    Streamer.WriteLine("")
                End If

            Next

            Return "OK:" & response.EntityCollection.Entities.Count

        Catch ex As Exception


            Return "ERROR: " + ex.ToString

        Finally
            If Streamer IsNot Nothing Then
                Streamer.Close()
                Streamer = Nothing
            End If
        End Try

    End Function
    ''' <summary>
    ''' Builds its filter like QueryMultiple but fetches a single record and returns its values in
    ''' the result string instead of a file: "OK:" followed by the comma-joined values, or "OK:"
    ''' followed by the record id when Columns is empty.
    ''' </summary>
    <DispId(ComDispId.QuerySingle)> _
    Public Overloads Overrides Function QuerySingle(ByVal EntityType As String, ByVal Columns As String, ByVal UseOr As Boolean, ByVal FromFile As String) As String

        Dim Filter As FilterExpression = New FilterExpression
        Dim Cols() As String = New String() {}
        Dim Col As String
        Dim Value As String = ""
        Dim OutPut As String = ""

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

            Dim ParamFile As ParamFile = New ParamFile(FromFile)


            If UseOr Then
                Filter.FilterOperator = LogicalOperator.Or
            Else
                Filter.FilterOperator = LogicalOperator.And
            End If


            For Each F As String In ParamFile.Keys
                With ParamFile(F)
                    Filter.AddCondition(New ConditionExpression(.Field, GetConditionOperator(.Op), .Value))
                End With
            Next



            Dim Query As QueryExpression = New QueryExpression()


            Query.Criteria = Filter

            If Columns.Length = 0 Then
                Query.ColumnSet = New ColumnSet(False)
            Else
                Cols = Columns.Split(",")

                Query.ColumnSet = New ColumnSet(Cols)

            End If
            Query.EntityName = EntityType
            Query.PageInfo = New Microsoft.Xrm.Sdk.Query.PagingInfo()

            ' Set the page number property for the current page.
            Query.PageInfo.PageNumber = 1

            ' Set the number of records per page property.
            Query.PageInfo.Count = 1

            Dim request As RetrieveMultipleRequest = New RetrieveMultipleRequest
            request.Query = Query
            Dim response As RetrieveMultipleResponse = Service.Execute(request)

            If response.EntityCollection.Entities.Count = 0 Then
                Return "NOT FOUND"
            End If

            ' The values go through AttributeToString, so commas inside text are already replaced
            ' and cannot add extra fields to the result.
            If Columns.Length > 0 Then


                For Each Col In Cols


                    If response.EntityCollection.Entities(0).Attributes.Contains(Col) Then
                        Value = AttributeToString(response.EntityCollection.Entities(0).Attributes(Col))
                    Else
                        Value = ""
                    End If
                    ' Every value gets its comma, so an empty first column keeps its place.
                    OutPut = OutPut + "," + Value
                Next

                ' Mid from position 2 removes only the leading comma. For example, Columns "a,b"
                ' on a record with only b = "x" builds ",,x" and returns "OK:,x".
                Return "OK:" + Mid(OutPut, 2)
            Else
                Return "OK:" + response.EntityCollection.Entities(0).Id.ToString

            End If
        Catch ex As Exception


            Return "ERROR: " + ex.ToString

        End Try

    End Function

    ''' <summary>
    ''' Maps an operator name to ConditionOperator, falling back to Equal.
    ''' </summary>
    Private Function GetConditionOperator(ByVal Op As String) As ConditionOperator

        Dim TryOp As ConditionOperator

        ' The match is case-sensitive, so "Like" parses but "like" falls back to Equal. Numeric
        ' text such as "1" also parses, as the enum value with that number.
        If [Enum].TryParse(Of ConditionOperator)(Op, TryOp) Then
            Return TryOp
        Else
            Return ConditionOperator.Equal
        End If


    End Function

    ''' <summary>
    ''' Returns every ConditionOperator name, comma-joined. These are the exact spellings
    ''' GetConditionOperator accepts in a parameter file's Op field.
    ''' </summary>
    <DispId(ComDispId.QueryOperatorList)> _
    Public Overloads Overrides Function QueryOperatorList() As String
        Try
            Return Join([Enum].GetNames(GetType(ConditionOperator)), ",")
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Creates an annotation record linked to the given record through objectid. The file's bytes
    ''' are stored Base64-encoded in documentbody, and FileName is used as both subject and
    ''' filename. Returns "OK: " followed by the new GUID, with a space after the colon, unlike
    ''' Create's "OK:".
    ''' </summary>
    <DispId(ComDispId.Attach)> _
    Public Overloads Overrides Function Attach(ByVal EntityType As String, ByVal EntityID As String, ByVal FileName As String, ByVal FromFile As String) As String
        Dim FileStream As System.IO.FileStream = Nothing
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
            If Len(Dir(FromFile)) = 0 Then
                Return "ERROR: File not found " + FromFile
            End If

            ' EntityType must be the parent record's logical name, because it becomes the
            ' EntityReference's type.
            Dim EntityGUID As New System.Guid(EntityID)
            Dim Annotation As New Entity("annotation")
            Annotation.Attributes("subject") = FileName
            Annotation.Attributes("filename") = FileName
            ' The MIME type comes from the "Content Type" value of the extension's key in
            ' HKEY_CLASSES_ROOT. It falls back to "application/octet-stream" when the key is
            ' missing or the lookup fails.
            Annotation.Attributes("mimetype") = MimeType(FileName)

            Annotation.Attributes("objectid") = New EntityReference(EntityType, EntityGUID)
            FileStream = New System.IO.FileStream(FromFile, System.IO.FileMode.Open, System.IO.FileAccess.Read)

            ' A VB array bound is the upper index, so Length - 1 gives exactly Length bytes. A
            ' zero-length file gives an empty array. CInt throws for files of 2 GB or more, which
            ' comes back as an ERROR result.
            Dim ByteData(CInt(FileStream.Length) - 1) As Byte


            FileStream.Read(ByteData, 0, FileStream.Length)
            Annotation.Attributes("documentbody") = System.Convert.ToBase64String(ByteData)

            Dim NewID As Guid = Me.Service.Create(Annotation)

            Return "OK: " & NewID.ToString


        Catch ex As Exception
            Return "ERROR: " + ex.ToString

        Finally
            If FileStream IsNot Nothing Then

                FileStream.Close()
            End If
        End Try


    End Function


    ''' <summary>
    ''' Turns an attribute value into single-field text. Strings have commas replaced by character
    ''' 30 and CR-LF pairs by character 27, so a value stays inside one comma-separated field on one
    ''' line. A lone CR or LF is left unchanged.
    ''' </summary>
    Private Function AttributeToString(ByVal Att As Object) As String
        Dim Text As String
        If TypeOf (Att) Is String Then


            Text = CStr(Att)
            Text = Text.Replace(",", Chr(30))
            Text = Text.Replace(vbCrLf, Chr(27))
            Return Text
        End If


        If TypeOf (Att) Is OptionSetValue Then
            Return CType(Att, OptionSetValue).Value.ToString
        End If


        ' For example, a contact reference becomes "contact " followed by its GUID. This is the
        ' space-separated form StringToValue splits for lookup values, so a retrieved reference
        ' can be written back.
        If TypeOf (Att) Is EntityReference Then
            With CType(Att, EntityReference)
                Return .LogicalName + " " + .Id.ToString
            End With
        End If

        ' Any other type, such as numbers or dates, uses its own ToString. A failure gives an
        ' empty string.
        Try
            Text = Att.ToString
        Catch ex As Exception
            Text = ""
        End Try
        Return Text

    End Function

    ''' <summary>
    ''' Converts parameter-file text to the value type the SDK expects. The type name is matched
    ''' case-insensitively. Unknown types, such as string or memo, pass the text through unchanged.
    ''' Any exception, for example a malformed GUID, gives Nothing.
    ''' </summary>
    Private Function StringToValue(ByVal AttType As String, ByVal Val As String) As Object
        Try
            Select Case AttType.ToLower()

                ' "3" becomes OptionSetValue(3). Text that is not an integer gives Nothing.
                Case "picklist", "status", "state"
                    Dim P As Integer
                    If Integer.TryParse(Val, P) Then
                        Return New OptionSetValue(P)
                    Else
                        Return Nothing
                    End If

                Case "customer", "lookup"

                    ' Splits on single spaces. "contact" followed by a space and a GUID gives a
                    ' typed reference, a bare GUID gives a reference with an empty logical name,
                    ' and any parts after the second are ignored.
                    Dim Parts() As String = Val.Split(" ")
                    If Parts.Count = 1 Then
                        Return New EntityReference("", New Guid(Val))
                    Else
                        Return New EntityReference(Parts(0), New Guid(Parts(1)))
                    End If


                ' The text is parsed with the current culture's number format, and unparsable text
                ' becomes 0 instead of failing. The integer and bigint cases follow the same rule.
                Case "decimal"
                    Dim D As Decimal
                    If Not Decimal.TryParse(Val, D) Then
                        D = 0
                    End If
                    Return D

                Case "integer"
                    Dim I As Integer
                    If Not Integer.TryParse(Val, I) Then
                        I = 0
                    End If
                    Return I

                Case "bigint"
                    Dim I As Long
                    If Not Long.TryParse(Val, I) Then
                        I = 0
                    End If
                    Return I
                ' "true", "y" and "yes" in any case, or "1", give True. Any other text, including
                ' an empty string, gives False.
                Case "boolean"
                    Dim B As Boolean
                    If Val.ToLower = "true" Or Val.ToLower = "y" Or Val.ToLower = "yes" Or Val = "1" Then
                        B = True
                    Else
                        B = False
                    End If
                    Return B
                Case Else
                    Return Val
            End Select

        Catch ex As Exception


            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Looks up a MIME type for Attach from the file name alone. The file's contents are never
    ''' read.
    ''' </summary>
    Private Function MimeType(ByVal Filename As String) As String

        Dim mime As String = "application/octet-stream"

        Try

            ' GetExtension keeps the leading dot, so "Report.PDF" gives ".pdf", which matches how
            ' extension keys are named under HKEY_CLASSES_ROOT.
            Dim ext As String = System.IO.Path.GetExtension(Filename).ToLower()
            Dim rk As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(ext)

            If rk IsNot Nothing AndAlso rk.GetValue("Content Type") IsNot Nothing Then
                mime = rk.GetValue("Content Type").ToString()
            End If
            If rk IsNot Nothing Then rk.Close()
        Catch ex As Exception
        End Try


        Return mime

    End Function
End Class
