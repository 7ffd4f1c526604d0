Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml
Imports System.Data.SqlClient
Imports System.Data.SQLite
Imports Chilkat

''' <summary>
''' An ASMX web service through which clients and edge servers check connectivity, look up account
''' and folder XML, test whether a message is already stored, and queue MIME messages. Each web
''' method calls InitSettings first and then authenticates, either by comparing an Authentication
''' string with the registered serial values or by resolving a clsUser from a user name and
''' password. Message input is turned into a Chilkat.Email, stamped with account, source and trigger
''' headers, and handed to PostData, which inserts one EdgeQueue row. Every outcome, including
''' exceptions, comes back as "OK", a value, or a string prefixed "Error:".
''' </summary>
<System.Web.Services.WebService(Namespace:="http://www.Email2DB.com/")> _
<System.Web.Services.WebServiceBinding(ConformsTo:=WsiProfiles.BasicProfile1_1)> _
Public Class Email2DBWS
    Inherits System.Web.Services.WebService

    <WebMethod(Description:="Tests that the web services can read from the Message Store and MetaData.")> _
    Public Function Test(ByVal Authentication As String) As String
        Try
            If InitSettings() = True Then
                ' The caller's string is trimmed and lowercased before it is compared with both
                ' registered values.
                Authentication = Authentication.Trim.ToLower
                If Authentication = RegisteredSerialHash Or Authentication = RegisteredSerial Then
                    Dim dr As System.Data.DataRow
                    dr = GetMessageStoreDataRow("SELECT * FROM Organizations")
                    Dim dr1 As System.Data.DataRow
                    dr1 = GetMetaDataRow("SELECT * FROM Organizations")
                    ' Both stores must yield a row for "OK". If either lookup returns Nothing, the
                    ' message names that store.
                    If (Not dr Is Nothing) And (Not dr1 Is Nothing) Then
                        Return "OK"
                    Else
                        Dim Str As String
                        Str = ""
                        If dr Is Nothing Then Str = "Could not read from message store. "
                        ' The messages are appended, so when both reads fail the result carries
                        ' both sentences.
                        If dr1 Is Nothing Then Str = Str & "Could not read from meta data."
                        Return "Error:" & Str
                    End If
                Else
                    Return "Error:Access Denied"
                End If
            Else
                Return "Error:Could not init"
            End If
        Catch ex As Exception
            Return "Error:" & Err.Description
        End Try
    End Function

    <WebMethod(Description:="Adds a new message to be processed by Email2DB.")> _
    Public Function AddMessage(ByVal UserName As String, ByVal Password As String, ByVal AccountID As String, ByVal TriggerID As String, ByVal MimeText As String) As String
        Try
            ' These checks run before InitSettings. A Nothing MimeText or AccountID throws here
            ' and is returned through the Catch as an "Error:" string.
            If MimeText.Length = 0 Then Return "Error:No Message Text"
            If AccountID.Length = 0 Then Return "Error:No AccountID Specified"
            If InitSettings() = True Then
                Dim Acct As clsAccount
                Dim User As clsUser
                User = MetaGetUser(UserName, Password)
                If User Is Nothing Then Return "Error:Access Denied"

                Acct = MetaGetAccount(AccountID)
                If Acct Is Nothing Then Return "Error:Account does not exist"
                ' The user must authenticate, and the account must belong to the same organization
                ' as that user.
                If Acct.OrganizationID <> User.OrganizationID Then Return "Error:Account not assigned to user"

                If Acct.DropBox = False Then Return "Error:Client not enabled for this Account"

                Dim Msg As New Chilkat.Email

                ' Text that looks like a header block is parsed as MIME, and a TriggerID header
                ' inside it overrides the TriggerID argument. Any other text becomes the body of
                ' an otherwise empty message.
                If ISRFC(MimeText) = True Then
                    Msg.SetFromMimeText(MimeText)
                    Dim TID As String
                    TID = Msg.GetHeaderField("Email2DB-TriggerID")
                    If Not TID Is Nothing AndAlso TID.Length > 0 Then TriggerID = TID
                Else
                    Msg.Body = MimeText
                End If
                ' Normalising Nothing to "" keeps the Length test further down from throwing.
                If TriggerID Is Nothing Then TriggerID = ""
                Msg.AddHeaderField("Email2DB-AccountID", AccountID)
                Dim Source As String
                ' A missing Source header becomes "Web Service" and an empty one becomes "Client".
                ' Any non-empty value is left as supplied.
                Source = Msg.GetHeaderField("Email2DB-Source")
                If Source Is Nothing Then
                    Msg.AddHeaderField("Email2DB-Source", "Web Service")
                Else
                    If Source.Length = 0 Then
                        Msg.AddHeaderField("Email2DB-Source", "Client")
                    End If
                End If
                If TriggerID.Length > 0 Then Msg.AddHeaderField("Email2DB-TriggerID", TriggerID)

                ' The account's drop-box subject and To address are used only when the message has
                ' none of its own.
                If Msg.Subject.Length = 0 Then Msg.Subject = Acct.DropBoxSubject
                If Msg.NumTo = 0 Then Msg.AddTo("", Acct.DropBoxToAddress)

                Return PostData(Msg)
            Else
                Return "Error:Not Configured From AddMessage"
            End If
        Catch ex As Exception
            Return "Error:" & Err.Description
        End Try
    End Function

    <WebMethod(Description:="Adds a new message sent from an Edge Server to be processed by Email2DB.")> _
    Public Function AddMessageFromEdge(ByVal Authentication As String, ByVal MimeText As String) As String
        Try
            If InitSettings() = True Then
                Authentication = Authentication.Trim.ToLower
                ' Only the serial hash is accepted here, not the plain serial that Test also
                ' allows. The MIME is queued as sent, so PostData relies on the account, source
                ' and trigger headers it already carries.
                If Authentication = RegisteredSerialHash Then
                    Dim Msg As New Chilkat.Email
                    Msg.SetFromMimeText(MimeText)
                    Return PostData(Msg)
                Else
                    Return "Error:Access denied"
                End If
            Else
                Return "Error:Not Configured From AddMessage"
            End If
        Catch ex As Exception
            Return "Error:" & Err.Description
        End Try
    End Function

    ''' <summary>
    ''' Heuristic MIME check: it takes the text before the first blank line (CRLF CRLF) and requires
    ''' that block's first line to contain a colon. For example, "To: a\r\nSubject: b\r\n\r\nhi"
    ''' gives "To: a", which is True. "Subject: b\r\n\r\nhi" gives a block with no CRLF, so the
    ''' result is False, as it is for LF-only text.
    ''' </summary>
    Private Function ISRFC(ByRef MimeText As String) As Boolean
        Try
            Dim Chunk As String
            Chunk = ""
            Dim Line As String
            Line = ""
            ISRFC = False
            Dim Pos As Long
            Pos = InStr(MimeText, vbCrLf & vbCrLf)
            If Pos > 0 Then
                Chunk = Mid(MimeText, 1, CInt(Pos - 1))
                Pos = InStr(Chunk, vbCrLf)
                If Pos > 0 Then
                    Line = Mid(Chunk, 1, CInt(Pos - 1))
                    If InStr(Line, ":") > 0 Then ISRFC = True : Exit Function
                End If
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads the routing headers, fills in defaults, and inserts one EdgeQueue row holding the full
    ''' MIME. It returns "OK" or an error string tagged " From PostData".
    ''' </summary>
    Private Function PostData(ByRef EML As Chilkat.Email) As String
        Dim SQL As String
        SQL = "INSERT INTO EdgeQueue(AccountID,Source,UID,DateAdded,MessageDate,ValidateActionID,ValidateInputFieldsXML,ValidateExpires,Processed,Mime) VALUES (@AccountID,@Source,@UID,@DateAdded,@MessageDate,@ValidateActionID,@ValidateInputFieldsXML,@ValidateExpires,@Processed,@Mime)"
        Dim AccountID As String
        AccountID = EML.GetHeaderField("Email2DB-AccountID")
        Dim TriggerID As String
        TriggerID = EML.GetHeaderField("Email2DB-TriggerID")
        Dim Source As String
        Source = EML.GetHeaderField("Email2DB-Source")
        Dim UID As String
        UID = EML.GetHeaderField("Message-ID")
        If AccountID Is Nothing Then AccountID = ""
        If Source Is Nothing Then Source = ""
        If TriggerID Is Nothing Then TriggerID = ""
        If UID Is Nothing Then UID = ""
        ' After the Nothing checks, an empty Source defaults to "Client", matching AddMessage's
        ' rule for an empty header.
        If Len(Source) = 0 Then Source = "Client"
        ' With no Message-ID, a new GUID is written back into the message, so the stored Mime
        ' carries the same value as the UID column.
        If UID.Length = 0 Then
            UID = Guid.NewGuid.ToString
            EML.AddHeaderField("Message-ID", UID)
        End If
        ' DBServerType 99 sends the insert to SQLite over DBConnectionStringEdge. Any other value
        ' uses SQL Server over DBConnectionString, with the same SQL and the same parameters.
        If DBServerType = 99 Then
            Dim cn As SQLiteConnection
            Dim cmd As SQLiteCommand
            Try
                cn = New SQLiteConnection(DBConnectionStringEdge)
                cn.Open()
                cmd = New SQLiteCommand(SQL, cn)
                cmd.Parameters.AddWithValue("@AccountID", AccountID)
                cmd.Parameters.AddWithValue("@Source", Source)
                cmd.Parameters.AddWithValue("@UID", UID)
                cmd.Parameters.AddWithValue("@DateAdded", Now())
                cmd.Parameters.AddWithValue("@MessageDate", EML.LocalDate)
                cmd.Parameters.AddWithValue("@ValidateActionID", "")
                cmd.Parameters.AddWithValue("@ValidateInputFieldsXML", "")
                ' Validation expiry is set to midnight of today's date plus ten years.
                cmd.Parameters.AddWithValue("@ValidateExpires", DateAdd("yyyy", 10, Now.Date))
                ' Rows with a trigger ID get Processed 0. Rows without one get 99.
                cmd.Parameters.AddWithValue("@Processed", IIf(TriggerID.Length > 0, 0, 99))
                ' GetMime runs after any Message-ID has been added, so the stored text includes
                ' it.
                cmd.Parameters.AddWithValue("@Mime", EML.GetMime)

                cmd.ExecuteNonQuery()
                PostData = "OK"
                cn.Close()
            Catch
                ' The bare Catch reports through Err.Description. Finally closes the connection
                ' whether or not the insert succeeded.
                PostData = "Error:" & Err.Description & " From PostData"
            Finally
                If Not cn Is Nothing Then cn.Close()
            End Try
        Else
            Dim cn As SqlConnection
            Dim cmd As SqlCommand
            Try
                cn = New SqlConnection(DBConnectionString)
                cn.Open()
                cmd = New SqlCommand(SQL, cn)
                cmd.Parameters.AddWithValue("@AccountID", AccountID)
                cmd.Parameters.AddWithValue("@Source", Source)
                cmd.Parameters.AddWithValue("@UID", UID)
                cmd.Parameters.AddWithValue("@DateAdded", Now())
                cmd.Parameters.AddWithValue("@MessageDate", EML.LocalDate)
                cmd.Parameters.AddWithValue("@ValidateActionID", "")
                cmd.Parameters.AddWithValue("@ValidateInputFieldsXML", "")
                cmd.Parameters.AddWithValue("@ValidateExpires", DateAdd("yyyy", 10, Now.Date))
                cmd.Parameters.AddWithValue("@Processed", IIf(TriggerID.Length > 0, 0, 99))
                cmd.Parameters.AddWithValue("@Mime", EML.GetMime)

                cmd.ExecuteNonQuery()
                PostData = "OK"
                cn.Close()
            Catch
                ' The SQL Server branch reports errors and closes its connection in the same way
                ' as the SQLite branch.
                PostData = "Error:" & Err.Description & " From PostData"
            Finally
                If Not cn Is Nothing Then cn.Close()
            End Try
        End If
    End Function

    <WebMethod(Description:="Gets The Email2DB Account and Triggers XML for the given user.")> _
    Public Function GetAccountsXML(ByVal UserName As String, ByVal Password As String) As String
        Try
            If InitSettings() = True Then
                Dim User As clsUser
                User = MetaGetUser(UserName, Password)
                If User Is Nothing Then Return "Error:Access Denied"
                ' Only accounts of the authenticated user's organization are returned.
                Return MetaGetAccountsXML(User.OrganizationID)
            Else
                Return "Error:Could not init"
            End If
        Catch ex As Exception
            Return "Error:" & Err.Description
        End Try
    End Function

    <WebMethod(Description:="Returns the Email2DB Message Store Folders XML for the given user.")> _
    Public Function GetFoldersXML(ByVal UserName As String, ByVal Password As String) As String
        Try
            If InitSettings() = True Then
                Dim User As clsUser
                User = MetaGetUser(UserName, Password)
                If User Is Nothing Then Return "Error:Access Denied"
                ' Unlike GetAccountsXML, the whole user object is passed, not just its
                ' organization ID.
                Return MetaGetFoldersXML(User)
            Else
                Return "Error:Could not init"
            End If
        Catch
            ' This method also records the failure in LastError before returning it.
            LastError = Err.Description
            Return "Error:" & Err.Description
        End Try
    End Function

    <WebMethod(Description:="Returns the Record number of the specified message id in the Message Store. Returns zero if no message.")> _
    Public Function IsNewMessage(ByVal Authentication As String, ByVal AccountID As String, ByVal UID As String, ByVal Source As String) As String
        Try
            If InitSettings() = True Then
                ' Access again requires the serial hash, after trimming and lowercasing.
                If Authentication.Trim.ToLower <> RegisteredSerialHash Then Return "Error:Access denied"
                Dim DR As System.Data.DataRow
                ' Account, source and UID are embedded with their single quotes doubled, so each
                ' value stays inside its SQL string literal.
                DR = GetMessageStoreDataRow("SELECT RecordNo FROM MessageStore WHERE (AccountID = '" & Replace(AccountID, "'", "''") & "') AND (Source = '" & Replace(Source, "'", "''") & "') AND (UID = '" & Replace(UID, "'", "''") & "')")
                ' No matching row returns "0". Otherwise the first row's RecordNo is returned as
                ' text.
                If DR Is Nothing Then Return "0"
                Return DR("RecordNo").ToString
            Else
                Return "Error:Cound not init"
            End If
        Catch
            Return "Error:" & Err.Description
        End Try
    End Function

End Class
