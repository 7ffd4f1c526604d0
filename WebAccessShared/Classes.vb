' Holds account, trigger, validation-action, user and folder records, and fills each one from an
' XML string through its write-only XML property, using clsXML to pull named elements out of the
' text. Parsing nests: COLAccounts.XML splits out Account elements into clsAccount objects, each
' clsAccount setter splits out Trigger elements into clsAccountTrigger objects, and each trigger
' keeps only its validation actions as clsActionValidation. Each setter adds to the collections an
' object already holds rather than replacing them. The COL classes are typed CollectionBase
' wrappers, and the lookup functions search them by ID string.
Imports System.Xml
Imports System.Web
Imports System.Security.Cryptography
Imports System.Web.Mail
Imports System.Data.Odbc 
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SQLite

Public Class clsAccount

    Public AccountID As String = ""
    Public OrganizationID As String = ""
    Public Name As String = ""
    Public Enabled As Boolean = True
    Public DropBox As Boolean = True
    Public DropBoxSubject As String = "Added Via Web Service" 
    ''' <summary>
    ''' Unlike the other string fields this one has no initializer, so it stays Nothing until the
    ''' XML setter assigns it.
    ''' </summary>
    Public DropBoxToAddress As String
    Public Triggers As COLTriggers = New COLTriggers
    
    Public WriteOnly Property XML() As String
        Set(ByVal Value As String)

            Dim objXML As New clsXML
            Dim strTriggers As String = ""
            Dim objXMLAccountTrigger As clsXML
            Dim strTrigger As String
            
            objXML.XML = Value
            ' The account's own scalar fields are read while ExtractUntil is set to Triggers, so
            ' that limit applies only to these lookups and not to the trigger block.
            objXML.ExtractUntil = "Triggers"

            objXML.Extract(AccountID, "AccountID", False, False)
            objXML.Extract(OrganizationID, "OrganizationID", False, False)
            objXML.Extract(Name, "Name", False, False)
            objXML.Extract(Enabled, "Enabled", False, False)
            objXML.Extract(DropBox, "DropBox", False, False)
            objXML.Extract(DropBoxSubject, "DropBoxSubject", False, False)
            objXML.Extract(DropBoxToAddress, "DropBoxToAddress", False, False)


            ' The limit is cleared before the Triggers block itself is read.
            objXML.ExtractUntil = ""
            objXML.Extract(strTriggers, "Triggers", True, False)

            ' An account with no trigger block skips trigger parsing and keeps whatever triggers
            ' it already held.
            If strTriggers.Length > 0 Then
                objXMLAccountTrigger = New clsXML
                strTrigger = ""

                objXMLAccountTrigger.XML = strTriggers
                objXMLAccountTrigger.Extract(strTrigger, "Trigger", False, False)
                ' The first Trigger is read before the loop and each pass reads the next one, so
                ' the loop relies on repeated Extract calls with the same tag moving forward and
                ' finally yielding an empty string; if the first read is already empty, the body
                ' runs once, adds nothing and stops.
                Do
                    If strTrigger.Length > 0 Then
                        Triggers.Add(New clsAccountTrigger)
                        ' The object just added is at index Count - 1, so its XML is set in place
                        ' after it is placed in the collection.
                        Triggers(Triggers.Count - 1).XML = strTrigger
                    End If
                    objXMLAccountTrigger.Extract(strTrigger, "Trigger", False, False)
                Loop Until strTrigger.Length = 0
            End If

        End Set
    End Property
    
    ''' <summary>
    ''' Returns the first trigger whose TriggerID equals the argument under VB string comparison, or
    ''' Nothing when none matches.
    ''' </summary>
    Public Function TriggerFromID(ByVal TriggerID As String) As clsAccountTrigger

        Dim T As clsAccountTrigger
        Dim TReturn As clsAccountTrigger = Nothing
        
        For Each T In Triggers 
            If T.TriggerID = TriggerID Then
                TReturn = T 
                Exit For 
            End If
        Next 

        Return TReturn

    End Function
    

    ''' <summary>
    ''' There is no Exit For, so every trigger is scanned and the last validation with a matching ID
    ''' wins. For example, if two triggers both hold ID "5", the one from the later trigger is
    ''' returned. Nothing is returned when no validation matches.
    ''' </summary>
    Public Function ValidationActionFromID(ByVal ID As String) As clsActionValidation 

        Dim T As clsAccountTrigger
        Dim A As clsActionValidation 
        Dim AReturn As clsActionValidation = Nothing
        
        For Each T In Triggers 
            For Each A In T.Validations
                If A.ID = ID Then
                    AReturn = A   
                End If
            Next 
        Next 

        Return AReturn

    End Function

End Class

Public Class clsAccountTrigger

    Public Name As String = ""
    Public Enabled As Boolean = True
    Public TriggerID As String = ""
    Public Validations As COLValidations = New COLValidations
    
    Public WriteOnly Property XML() As String
        Set(ByVal Value As String)
            Dim strActions As String
            Dim objXML As New clsXML
            Dim objXMLAction As clsXML
            Dim strAction As String

            strActions = ""
            objXML.XML = Value

            ' Trigger fields use the prefixed tags TriggerID, TriggerEnabled and TriggerName
            ' rather than the account's ID, Enabled and Name tags.
            objXML.Extract(TriggerID, "TriggerID", False, False)        
            objXML.Extract(Enabled, "TriggerEnabled", False, False)
            objXML.Extract(Name, "TriggerName", False, False)

            
            objXML.Extract(strActions, "Trigger.Actions", True, False)
            If strActions.Length > 0 Then
                objXMLAction = New clsXML
                strAction = ""
                objXMLAction.XML = strActions
                objXMLAction.Extract(strAction, "Trigger.Action", True, False)
                ' This loop follows the same read-ahead pattern as the account's trigger loop:
                ' read the first action, then read the next action at the end of each pass until
                ' an empty string ends it.
                Do
                    If strAction.Length > 0 Then
                        ' Only actions whose text contains this exact substring become
                        ' validations. A different spacing or letter case inside the Class element
                        ' means the action is skipped, and every other action class is ignored.
                        If InStr(1, strAction, "<Class>Validation</Class>") > 0 Then
                            Validations.Add(New clsActionValidation)
                            Validations(Validations.Count - 1).XML = strAction
                        End If
                    End If
                    objXMLAction.Extract(strAction, "Trigger.Action", True, False)
                Loop Until strAction.Length = 0
            End If
        End Set
    End Property
    
End Class

Public Class clsUser

    Public ID As String = ""
    Public UserName As String = ""
    Public Password As String = ""
    Public Fullname As String = ""
    Public Email As String = ""
    Public OrganizationID As String = ""
    Public OrganizationName As String = ""
    Public Admin As Boolean = False
    Public AllowPOP3Imap As Boolean = False
    Public Folders As String = ""
    Public Forward As Boolean = False
    Public ForwardTo As String = ""
    Public ForwardOnly As Boolean = False

    ''' <summary>
    ''' OrganizationName is not filled by this setter, and the AllowPOP3Imap field is read from the
    ''' tag spelled AllowPop3Imap.
    ''' </summary>
    Public WriteOnly Property XML() As String
        Set(ByVal Value As String)
            Dim objXML As clsXML

            objXML = New clsXML
            objXML.XML = Value
            objXML.Extract(ID, "ID", False, False)
            objXML.Extract(UserName, "UserName", False, False)
            objXML.Extract(Password, "Password", False, False)
            objXML.Extract(Fullname, "Fullname", False, False)
            objXML.Extract(Email, "Email", False, False)
            objXML.Extract(OrganizationID, "OrganizationID", False, False)
            objXML.Extract(Admin, "Admin", False, False)
            objXML.Extract(AllowPOP3Imap, "AllowPop3Imap", False, False)
            objXML.Extract(Folders, "Folders", False, False)
            objXML.Extract(Forward, "Forward", False, False)
            objXML.Extract(ForwardTo, "ForwardTo", False, False)
            objXML.Extract(ForwardOnly, "ForwardOnly", False, False)
        End Set
    End Property

    Private strDocumentRoot As String = ""

    ''' <summary>
    ''' Builds the path once and caches it in strDocumentRoot, so later changes to OrganizationName
    ''' or SharedGlobals.DDFPath are not reflected in later reads.
    ''' </summary>
    Public ReadOnly Property DocumentRoot(  ) As String
        Get 
            ' The appended trailing backslash makes the built value non-empty, so this check is
            ' true only before the first read.
            If strDocumentRoot.Length = 0 Then
                strDocumentRoot = SharedGlobals.DDFPath & SharedGlobals.PrepareFileName(OrganizationName, "") & "\"
            End If
            Return strDocumentRoot
        End Get
    End Property


End Class 

Public Class clsUserFolder

    Public ID As String = ""
    Public UserID As String = ""
    Public Name As String = ""
    Public Parent As String = ""
    Public RecordNo As Long = 0
    Public Email As String = ""
    Public OrganizationID As String = ""

    Public WriteOnly Property XML() As String
        Set(ByVal Value As String)
            Dim objXML As clsXML
        
            objXML = New clsXML

            objXML.XML = Value
            objXML.Extract(ID, "ID", False, False)
            objXML.Extract(UserID, "UserID", False, False)
            objXML.Extract(Name, "Name", False, False)
            objXML.Extract(Parent, "Parent", False, False)      
            objXML.Extract(Email, "Email", False, False)
            objXML.Extract(OrganizationID, "OrganizationID", False, False)
            ' RecordNo is a Long, so this call goes to the Extract overload that takes that type,
            ' just as the Boolean fields elsewhere do.
            objXML.Extract(RecordNo, "RecordNo", False, False)

        End Set
    End Property
    
End Class

Public Class clsActionValidation

    Public ID As String = ""
    Public ConfirmationHTML As String = ""
    Public SurveyFieldsXML As String = ""
    Public ShowYesNoButtons As Boolean = False

    Public WriteOnly Property XML() As String
        Set(ByVal Value As String)
            Dim objXML As clsXML
        
            objXML = New clsXML

            objXML.XML = Value
            objXML.Extract(ID, "ID", False, False)
            objXML.Extract(ShowYesNoButtons, "ShowYesNoButtons", False, False)
            objXML.Extract(ConfirmationHTML, "ConfirmationHTML", False, False)      
            ' The survey fields are kept as raw XML text and are not parsed into objects here.
            objXML.Extract(SurveyFieldsXML, "SurveyFieldsXML", True, False)
        End Set
    End Property

End Class

''' <summary>
''' Typed list of clsAccount over CollectionBase; the indexer casts the stored object back to
''' clsAccount, and an out-of-range index throws from the underlying list.
''' </summary>
Public Class COLAccounts
    Inherits CollectionBase
    
    Default Public Property Item( ByVal Index As Integer ) As clsAccount
        Get
            Return CType(Me.List.Item(Index), clsAccount)
        End Get
        Set 
            Me.List.Item(Index) = Value
        End Set
    End Property
    
    Public Function Add(ByVal Item As clsAccount) As Integer
        Return Me.List.Add(Item)
    End Function
    
    ''' <summary>
    ''' Each Account element becomes a new clsAccount appended to the existing items, using the same
    ''' read-ahead loop as the trigger parsing, so setting this twice keeps the first set of
    ''' accounts.
    ''' </summary>
    Public WriteOnly Property XML() As String 
        Set(ByVal Value As String)
            Dim objXML As New clsXML 
            Dim strAccount As String = ""
            
            objXML.XML = Value
            objXML.Extract(strAccount, "Account", False, False)
            Do
                If strAccount.Length > 0 Then
                    Add(New clsAccount)
                    Item(Count - 1).XML = strAccount
                End If
                objXML.Extract(strAccount, "Account", False, False)
            Loop Until strAccount.Length = 0
        End Set 
    End Property

    ''' <summary>
    ''' Returns the first account whose AccountID equals the argument, or Nothing when none matches,
    ''' so with duplicate IDs the earlier account wins.
    ''' </summary>
    Public Function AccountFromID(ByVal AccountID As String) As clsAccount

        Dim a As clsAccount
        Dim aReturn As clsAccount = Nothing
        
        For Each a In Me.List
            If a.AccountID = AccountID Then
                aReturn = a   
                Exit For 
            End If
        Next 

        Return aReturn

    End Function

End Class

''' <summary>
''' Typed list of triggers filled by clsAccount.XML; Add returns the new item's index.
''' </summary>
Public Class COLTriggers
    Inherits CollectionBase

    Default Public Property Item( ByVal Index As Integer ) As clsAccountTrigger
        Get
            Return CType(Me.List.Item(Index), clsAccountTrigger)
        End Get
        Set 
            Me.List.Item(Index) = Value
        End Set
    End Property
    
    Public Function Add(ByVal Item As clsAccountTrigger) As Integer
        Return Me.List.Add(Item)
    End Function

End Class

''' <summary>
''' Typed list of validation actions filled by clsAccountTrigger.XML.
''' </summary>
Public Class COLValidations
    Inherits CollectionBase

    Default Public Property Item( ByVal Index As Integer ) As clsActionValidation
        Get
            Return CType(Me.List.Item(Index), clsActionValidation)
        End Get
        Set 
            Me.List.Item(Index) = Value
        End Set
    End Property
    
    Public Function Add(ByVal Item As clsActionValidation) As Integer
        Return Me.List.Add(Item)
    End Function

End Class

''' <summary>
''' Typed list of clsUserFolder records with the same indexer and Add pattern as the other
''' collections.
''' </summary>
Public Class COLFolders
    Inherits CollectionBase
    
    Default Public Property Item( ByVal Index As Integer ) As clsUserFolder
        Get
            Return CType(Me.List.Item(Index), clsUserFolder)
        End Get
        Set 
            Me.List.Item(Index) = Value
        End Set
    End Property
    
    Public Function Add(ByVal Item As clsUserFolder) As Integer
        Return Me.List.Add(Item)
    End Function
    
End Class
