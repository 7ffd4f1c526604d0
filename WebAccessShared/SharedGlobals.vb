Imports System.Web
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.Data.SQLite

''' <summary>
''' Holds process-wide settings read from the machine registry, plus the data-access helpers that
''' read accounts, users, folders, logs and stored messages. InitSettings must run before any query
''' helper: it fills the connection strings and DBServerType, and each query helper uses that field
''' to choose SQLite (99) or SQL Server. InitSettings also calls SetTextLabels, which fills
''' TextLabels with built-in English text and then overrides it from a language XML file under
''' RootPath when one can be read. The Meta* functions build objects or XML from rows that the
''' generic query helpers return. Most helpers report failure by returning Nothing or "" and leaving
''' the message in LastError. GetMessageMime rebuilds a stored message as MIME text and loads it
''' from blob storage when its headers name a blob.
''' </summary>
Public Module SharedGlobals
    ''' <summary>
    ''' Folder of the data files, with a trailing backslash added by InitSettings when the value is
    ''' not empty; the SQLite database and log file paths are built by appending file names to it.
    ''' </summary>
    Public DDFPath As String = ""
    Public AppPath As String = ""
    Public DBType As String = "NONE"
    ''' <summary>
    ''' Set by InitSettings: 99 when the registry DBType is "NONE", which selects the SQLite files;
    ''' 0 otherwise, which selects SQL Server through SqlClient.
    ''' </summary>
    Public DBServerType As Integer = 0
    Public DBConnectionString As String = ""
    ''' <summary>
    ''' Equals DBConnectionString in SQL Server mode; in SQLite mode it points at a separate queue
    ''' database file.
    ''' </summary>
    Public DBConnectionStringEdge As String = ""
    Public MetaDataConnectionString As String = ""
    Public AppTitle As String = "Email2DB"
    Public Skin As String = ""
    Public RegisteredUser As String = ""
    Public RegisteredSerial As String = ""
    Public RegisteredSerialHash As String = ""
    ''' <summary>
    ''' Error text left by the catch blocks of most helpers here, so callers can tell why a Nothing
    ''' or "" came back.
    ''' </summary>
    Public LastError As String = ""
    ''' <summary>
    ''' Read by SetTextLabels: when empty, the language file is named from Lang; otherwise this
    ''' value is used as the file name and then overwritten with the full path.
    ''' </summary>
    Public StringFile As String = ""
    Public RootPath As String = ""
    Public Lang As String = "en"
    Public LangXML As String = ""
    Public WebAccessDNS As String = "127.0.0.1"
    Public WebAccessPort As Integer = 8005
    Public Email2DBURL As String = "https://127.0.0.1:8005"

    ''' <summary>
    ''' Display strings for the validation page, filled by SetTextLabels; when a language file was
    ''' loaded, the strings are escaped for quotes.
    ''' </summary>
    Public TextLabels As structTextLabels

    Public Structure structTextLabels
        Public PageTitle As String
        Public ResponseAccepted As String
        Public ResponseNotAccepted As String
        Public ButtonAccept As String
        Public ButtonNotAccept As String
        Public TestResponse As String
        Public InputInvalidEmail As String
        Public InputInvalid As String
        Public InputInvalidRange As String
        Public InputInvalidOption As String
    End Structure

    ''' <summary>
    ''' Builds a short hex key from three parts: a random number, the clock and the day of the year.
    ''' Example: a random value of 255 gives "00FF"; Timer 45296.123 becomes "45296123", its last
    ''' four digits are 6123, which is over 4095, so "612" is used and gives hex "264"; February 1
    ''' is 31 days after January 1, which gives "01F". The result is "00FF26401F". The middle part
    ''' is not padded, so the key length varies.
    ''' </summary>
    Public Function UniqueKey() As String
        On Error Resume Next
        Dim UK_UC, UK_TIME, UK_DATE As String
        Dim WUC As Integer
        Randomize()
        ' Rnd is below 1, so WUC lies in 1..65535 and always fits in four hex digits.
        WUC = Int(65535 * Rnd() + 1)
        UK_UC = Right("0000" & Hex(WUC), 4)
        UK_TIME = Val(Right(Replace(Timer, ".", ""), 4))
        UK_TIME = Right("0000" & UK_TIME, 4)
        Dim strHex As String
        Dim dblValue As Double
        Dim strTime As String = UK_TIME
        dblValue = Val(Mid(strTime, 1, 4))
        ' Four digits can exceed three hex digits, so values over 4095 drop to their first three
        ' decimal digits, at most 999.
        If dblValue > 4095 Then dblValue = Val(Mid(strTime, 1, 3))
        strHex = Hex(dblValue)
        UK_DATE = Right("000" & Hex(DateDiff(DateInterval.Day, DateSerial(Date.Now.Year, 1, 1), Now.Date())), 3)
        UniqueKey = UK_UC & strHex & UK_DATE
    End Function
    ''' <summary>
    ''' Hashes the UTF-8 bytes of strData. With "base64" (any case) it returns the 24-character
    ''' Base64 form; any other value returns the raw hash bytes URL-encoded instead.
    ''' </summary>
    Public Function MD5Hash(ByVal strData As String, Optional ByVal Encoding As String = "Base64") As String
        Dim array() As Byte
        Dim result() As Byte
        Dim MD5 As New MD5CryptoServiceProvider
        array = System.Text.Encoding.UTF8.GetBytes(strData)
        result = MD5.ComputeHash(array)
        MD5 = Nothing
        Select Case Encoding.ToLower
            Case "base64"
                Return System.Convert.ToBase64String(result)
            Case Else
                Return HttpUtility.UrlEncode(result)
        End Select
    End Function

    ''' <summary>
    ''' Writes each byte as two hex digits and lowercases the result, so {0x0A, 0xFF} becomes
    ''' "0aff".
    ''' </summary>
    Private Function ByteArrayToString(ByVal arrInput() As Byte) As String
        Dim sb As New System.Text.StringBuilder(arrInput.Length)
        For i As Integer = 0 To arrInput.Length - 1
            sb.Append(arrInput(i).ToString("X2"))
        Next
        Return sb.ToString().ToLower
    End Function
    ''' <summary>
    ''' Loads all the module settings from the registry and returns True only when both DDFPath and
    ''' the main connection string are non-empty. When it returns False, LastError says why. It is
    ''' safe to call again: GetMessageMime calls it on every request.
    ''' </summary>
    Public Function InitSettings() As Boolean
        Try
            Dim sPath As String = ""
            ' The settings key is looked for first in the native registry view and then under
            ' Wow6432Node, where a 32-bit installer on a 64-bit machine would write it.
            Dim objDDFPathKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\\LorlaRo\\Email2DB\\3\\Settings")
            If objDDFPathKey Is Nothing Then
                objDDFPathKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\\Wow6432Node\\LorlaRo\\Email2DB\\3\\Settings")
                If Not objDDFPathKey Is Nothing Then
                    sPath = "Wow6432Node\\"
                End If
            End If
            If Not objDDFPathKey Is Nothing Then
                DBType = CStr(objDDFPathKey.GetValue("DBType", "NONE"))
                If DBType = "NONE" Then DBServerType = 99 Else DBServerType = 0
                DDFPath = CStr(objDDFPathKey.GetValue("DDFPath", ""))
                AppPath = CStr(objDDFPathKey.GetValue("RootPath", ""))
                ' An empty RootPath falls back to the default install folder; the path is then
                ' forced to end with a backslash so file names can be appended to it directly.
                If AppPath.Length = 0 Then AppPath = "C:\Program Files\Email2DBV3\"
                If Right(AppPath, 1) <> "\" Then AppPath = AppPath & "\"
                If DDFPath.Length > 0 Then
                    If Right(DDFPath, 1) <> "\" Then DDFPath = DDFPath & "\"
                End If
                If DBServerType = 0 Then
                    DBConnectionString = CStr(objDDFPathKey.GetValue("DBConnection"))
                    ' The stored value may contain an "{enc:...}" section, which is replaced by
                    ' its decoded text before use.
                    DBConnectionString = DecodedConnectionString(DBConnectionString)
                    ' OLE DB Provider keywords are removed because SqlClient rejects the Provider
                    ' keyword in a connection string.
                    DBConnectionString = Replace(DBConnectionString, "Provider=SQLNCLI;", "")
                    DBConnectionString = Replace(DBConnectionString, "Provider=SQLNCLI10;", "")
                    DBConnectionString = Replace(DBConnectionString, "Provider=SQLOLEDB;", "")
                    DBConnectionStringEdge = DBConnectionString
                    MetaDataConnectionString = CStr(objDDFPathKey.GetValue("DBConnectionMetaData"))
                    MetaDataConnectionString = DecodedConnectionString(MetaDataConnectionString)
                    MetaDataConnectionString = Replace(MetaDataConnectionString, "Provider=SQLNCLI;", "")
                    MetaDataConnectionString = Replace(MetaDataConnectionString, "Provider=SQLNCLI10;", "")
                    MetaDataConnectionString = Replace(MetaDataConnectionString, "Provider=SQLOLEDB;", "")
                Else
                    ' Backslashes are doubled in SQLite mode, so a DDFPath of C:\Data\ gives "Data
                    ' Source=C:\\Data\\MessageStore.db3".
                    DBConnectionString = "Data Source=" & Replace(DDFPath, "\", "\\") & "MessageStore.db3"
                    DBConnectionStringEdge = "Data Source=" & Replace(DDFPath, "\", "\\") & "EdgeQueue.db3"
                    MetaDataConnectionString = "Data Source=" & Replace(DDFPath, "\", "\\") & "MetaData.db3"
                End If
                RegisteredUser = CStr(objDDFPathKey.GetValue("RegisteredUser", ""))
                RegisteredSerial = CStr(objDDFPathKey.GetValue("SerialNumber", ""))
                WebAccessDNS = CStr(objDDFPathKey.GetValue("WebAccessDNS", "127.0.0.1"))
                ' CInt throws on a non-numeric registry value; the catch below then returns False
                ' with the conversion error in LastError.
                WebAccessPort = CInt(objDDFPathKey.GetValue("WebAccessPort", "8005"))
                Email2DBURL = "https://" & WebAccessDNS & ":" & WebAccessPort
                If RegisteredSerial.Length > 0 Then
                    ' The hash is Base64 MD5 of the serial, URL-encoded and then lowercased; with
                    ' no serial, a fixed string goes through the same encoding and lowercasing.
                    RegisteredSerialHash = HttpUtility.UrlEncode(MD5Hash(RegisteredSerial, "Base64")).ToLower
                Else
                    RegisteredSerialHash = HttpUtility.UrlEncode("Ugno57a6A6QvA/4S6AkqbA==").ToLower
                End If
                objDDFPathKey.Close()

                ' Runs after the registry values are read, so the labels use whatever RootPath,
                ' StringFile and Lang hold at this point.
                SetTextLabels()

                If DDFPath.Length > 0 And DBConnectionString.Length > 0 Then Return True Else LastError = "Connection string not in registry" : Return False
            Else
                LastError = AppTitle & " is not configured."
                Return False
            End If

        Catch ex As Exception
            LastError = Err.Description
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Always sets the English defaults first, so a missing file, a missing tag or an empty tag
    ''' leaves the default text in place. With no RootPath it stops before reading any file, and the
    ''' defaults stay unescaped.
    ''' </summary>
    Private Sub SetTextLabels()
        On Error Resume Next
        TextLabels.PageTitle = "Email2DB Validate Message"
        TextLabels.ButtonAccept = "Accept"
        TextLabels.ButtonNotAccept = "Do Not Accept"
        TextLabels.ResponseAccepted = "Validation complete. Thank you for validating the message. You accepted the message."
        TextLabels.ResponseNotAccepted = "Validation complete. Thank you for validating the message. You did not accept the message."
        TextLabels.TestResponse = "Validation Response Page Test Successful."
        TextLabels.InputInvalidEmail = "The Email Address you have entered is not valid."
        TextLabels.InputInvalid = "The data that you have entered is not valid."
        TextLabels.InputInvalidRange = "The data must be in the range {minvalue} to {maxvalue}"
        TextLabels.InputInvalidOption = "Please select a value."
        If RootPath.Length = 0 Then Exit Sub
        If StringFile.Length = 0 Then
            StringFile = RootPath & "Strings\" & Lang & ".xml"
        Else
            StringFile = RootPath & "Strings\" & StringFile & ".xml"
        End If
        LangXML = ReadTextFile(StringFile)

        ' Escaping happens only when the language file was read, and it applies to every label,
        ' including the ones whose defaults were kept.
        If LangXML.Length > 0 Then
            TextLabels.PageTitle = LangTag("pagetitle", TextLabels.PageTitle)
            TextLabels.ButtonAccept = LangTag("buttonaccept", TextLabels.ButtonAccept)
            TextLabels.ButtonNotAccept = LangTag("buttonnotaccept", TextLabels.ButtonNotAccept)
            TextLabels.ResponseAccepted = LangTag("responseaccepted", TextLabels.ResponseAccepted)
            TextLabels.ResponseNotAccepted = LangTag("responsenotaccepted", TextLabels.ResponseNotAccepted)
            TextLabels.TestResponse = LangTag("testresponse", TextLabels.TestResponse)
            TextLabels.InputInvalid = LangTag("inputinvalid", TextLabels.InputInvalid)
            TextLabels.InputInvalidEmail = LangTag("inputinvalidemail", TextLabels.InputInvalidEmail)
            TextLabels.InputInvalidOption = LangTag("inputinvalidoption", TextLabels.InputInvalidOption)
            TextLabels.InputInvalidRange = LangTag("inputinvalidrange", TextLabels.InputInvalidRange)
            TextLabels.ButtonAccept = HEsc(TextLabels.ButtonAccept)
            TextLabels.ButtonNotAccept = HEsc(TextLabels.ButtonNotAccept)
            TextLabels.InputInvalid = HEsc(TextLabels.InputInvalid)
            TextLabels.InputInvalidEmail = HEsc(TextLabels.InputInvalidEmail)
            TextLabels.InputInvalidOption = HEsc(TextLabels.InputInvalidOption)
            TextLabels.InputInvalidRange = HEsc(TextLabels.InputInvalidRange)
            TextLabels.PageTitle = HEsc(TextLabels.PageTitle)
            TextLabels.ResponseAccepted = HEsc(TextLabels.ResponseAccepted)
            TextLabels.ResponseNotAccepted = HEsc(TextLabels.ResponseNotAccepted)
            TextLabels.TestResponse = HEsc(TextLabels.TestResponse)
        End If
    End Sub
    ''' <summary>
    ''' Returns "" both for a missing file and for a read error, so the caller cannot tell an empty
    ''' file apart from a failure.
    ''' </summary>
    Private Function ReadTextFile(ByVal FileName As String) As String
        Dim retv As String = ""

        Try
            If My.Computer.FileSystem.FileExists(FileName) Then
                retv = My.Computer.FileSystem.ReadAllText(FileName)
            End If
            Return retv
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Finds the first opening tag without regard to case, then the first closing tag after it, and
    ''' returns the trimmed text between them. It also substitutes %apptitle% and unescapes &amp;lt;
    ''' and &amp;gt;. Any miss or empty value returns DefaultText. Nested or repeated tags are not
    ''' handled.
    ''' </summary>
    Private Function LangTag(ByVal TagName As String, ByVal DefaultText As String) As String
        Dim TagStart As Integer
        Dim TagEnd As Integer

        Try
            TagStart = InStr(LangXML, "<" & TagName & ">", CompareMethod.Text)
            If TagStart > 0 Then
                TagEnd = InStr(TagStart, LangXML, "</" & TagName & ">", CompareMethod.Text)
                If TagEnd > TagStart Then
                    ' Two extra characters cover "<" and ">". For "pagetitle" (9 letters) with the
                    ' tag at position 1, TagLen is 11 and the content starts at position 12.
                    Dim TagLen As Integer = TagName.Length + 2
                    Dim TagValue As String
                    If TagEnd - (TagStart + TagLen) > 0 Then
                        TagValue = Mid(LangXML, TagStart + TagLen, TagEnd - (TagStart + TagLen)).Trim
                    Else
                        TagValue = ""
                    End If
                    If TagValue.Length > 0 Then
                        TagValue = Replace(TagValue, "%apptitle%", AppTitle)
                        TagValue = Replace(TagValue, "&lt;", "<")
                        TagValue = Replace(TagValue, "&gt;", ">")
                    End If
                    If TagValue.Length = 0 Then
                        Return DefaultText
                    Else
                        Return TagValue
                    End If
                Else
                    Return DefaultText
                End If
            Else
                Return DefaultText
            End If
        Catch ex As Exception
            Return DefaultText
        End Try
    End Function
    ''' <summary>
    ''' Replaces double and single quotes with HTML entities so a label can sit inside a quoted
    ''' attribute; Nothing becomes "". Other characters, such as &lt; and &amp;, are left as they
    ''' are.
    ''' </summary>
    Private Function HEsc(ByVal Text As String) As String
        Dim CleanText As String
        On Error GoTo L0

        If Text Is Nothing Then Text = ""

        CleanText = Text.Replace("""", "&quot;")
        CleanText = CleanText.Replace("'", "&#39;")
        Return CleanText

L0:
        Return Text
    End Function

    ''' <summary>
    ''' Builds an account from its XML row and adds its triggers in OrderBy order. It returns
    ''' Nothing when there is no such account or when a query fails. Quotes in AccountID are doubled
    ''' before the ID is placed in the SQL text.
    ''' </summary>
    Public Function MetaGetAccount(ByVal AccountID As String) As clsAccount
        Try
            Dim RowAccount As DataRow = GetMetaDataRow("SELECT * FROM Accounts WHERE AccountID='" & Replace(AccountID, "'", "''") & "'")
            If Not RowAccount Is Nothing Then
                Dim AccountObj As New clsAccount
                AccountObj.XML = RowAccount.Item("XML").ToString
                Dim triggers As DataTable = GetMetaDataTable("SELECT * FROM Triggers WHERE AccountID='" & Replace(AccountID, "'", "''") & "' ORDER BY OrderBy")
                ' A failed trigger query returns Nothing here, and the account is then returned
                ' with no triggers rather than treated as an error.
                If Not triggers Is Nothing Then
                    For Each triggerRow As DataRow In triggers.Rows
                        Dim TriggerObj As New clsAccountTrigger
                        TriggerObj.XML = CStr(triggerRow.Item("XML"))
                        AccountObj.Triggers.Add(TriggerObj)
                    Next
                End If
                Return AccountObj
            End If
            Return Nothing
        Catch ex As Exception
            LastError = Err.Description
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Wraps all of an organization's accounts in an Accounts section; each account's XML is
    ''' followed by a Triggers section holding that account's trigger XML. If the query fails, no
    ''' Accounts section is written and the returned text comes from an empty clsXML.
    ''' </summary>
    Public Function MetaGetAccountsXML(ByVal OrganizationID As String) As String
        Try
            Dim accounts As DataTable = GetMetaDataTable("SELECT * FROM Accounts WHERE OrganizationID='" & Replace(OrganizationID, "'", "''") & "' ORDER BY OrderBy")

            Dim xml As New clsXML
            If Not accounts Is Nothing Then
                xml.XMLSectionStart("Accounts")
                For Each rowAccount As DataRow In accounts.Rows
                    xml.AppendXML(rowAccount.Item("XML"))
                    xml.XMLSectionStart("Triggers")
                    xml.AppendXML(MetaGetTriggersXML(CStr(rowAccount.Item("AccountID"))))
                    xml.XMLSectionEnd("Triggers")
                Next
                xml.XMLSectionEnd("Accounts")
            End If
            Return xml.GetXML
        Catch ex As Exception
            LastError = Err.Description
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Concatenates the XML column of each trigger in OrderBy order with no wrapper element; it
    ''' returns "" when the account has no triggers or the query fails.
    ''' </summary>
    Public Function MetaGetTriggersXML(ByVal AccountID As String) As String
        Try
            Dim triggers As DataTable = GetMetaDataTable("SELECT * FROM Triggers WHERE AccountID='" & Replace(AccountID, "'", "''") & "' ORDER By OrderBy")
            Dim strXML As String = ""

            If Not triggers Is Nothing Then
                For Each trigger As DataRow In triggers.Rows
                    strXML = strXML & trigger.Item("XML")
                Next
            End If
            Return strXML
        Catch ex As Exception
            LastError = Err.Description
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Reads folders from the message store database, not the metadata database. It keeps only the
    ''' folders owned by this user and the shared folders, which have an empty UserID. If the query
    ''' returns Nothing, the access to .Rows throws and the function returns "".
    ''' </summary>
    Public Function MetaGetFoldersXML(ByVal ForUser As clsUser) As String
        Try
            Dim xml As New clsXML
            Dim folders As DataTable = GetMessageStoreDataTable("SELECT * FROM Folders WHERE OrganizationID='" & Replace(ForUser.OrganizationID, "'", "''") & "' ORDER By OrderBy")

            xml.XMLSectionStart("Folders")
            For Each rowFolder As DataRow In folders.Rows
                If rowFolder.Item("UserID") = ForUser.ID Or rowFolder.Item("UserID") = "" Then
                    xml.XMLSectionStart("Folder")
                    xml.Append(rowFolder.Item("FolderID"), "FolderID")
                    xml.Append(rowFolder.Item("FolderName"), "FolderName")
                    xml.Append(rowFolder.Item("Parent"), "Parent")
                    xml.Append(rowFolder.Item("Email"), "Email")
                    xml.XMLSectionEnd("Folder")
                End If
            Next
            xml.XMLSectionEnd("Folders")
            Return xml.GetXML
        Catch ex As Exception
            LastError = Err.Description
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Looks up the user by name, together with the name of the user's organization. The supplied
    ''' password is accepted if it equals the stored password, or if it equals the Base64 MD5 hash
    ''' of a non-empty stored password. Otherwise, or when the user is not found, it returns
    ''' Nothing.
    ''' </summary>
    Public Function MetaGetUser(ByVal UserName As String, ByVal Password As String) As clsUser
        Try
            Dim matched As Boolean = False
            Dim RowUser As DataRow = GetMetaDataRow("SELECT Users.XML,Organizations.Name FROM Users INNER JOIN Organizations ON Users.OrganizationID = Organizations.ID WHERE Users.UserName='" & Replace(UserName, "'", "''") & "'")
            If Not RowUser Is Nothing Then
                Dim UserObj As New clsUser
                UserObj.XML = RowUser.Item("XML").ToString
                UserObj.OrganizationName = CStr(RowUser.Item("Name"))
                If Password = UserObj.Password Then
                    matched = True
                ElseIf UserObj.Password.Length > 0 AndAlso Password = MD5Hash(UserObj.Password) Then
                    matched = True
                End If
                If matched Then
                    Return UserObj
                Else
                    Return Nothing
                End If
            End If
            Return Nothing
        Catch ex As Exception
            LastError = Err.Description
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns only the first row of the result. Nothing means either no rows or an error; only an
    ''' error sets LastError. Fill opens and closes the connection itself.
    ''' </summary>
    Public Function GetMetaDataRow(ByVal SQL As String) As DataRow
        Try
            Dim dt As New DataTable
            If DBServerType = 99 Then
                Dim conn As New SQLiteConnection(MetaDataConnectionString)
                Dim da As New SQLiteDataAdapter(SQL, conn)
                da.Fill(dt)
                conn.Close()
            Else
                Dim conn As New SqlClient.SqlConnection(MetaDataConnectionString)
                Dim da As New SqlClient.SqlDataAdapter(SQL, conn)
                da.Fill(dt)
                conn.Close()
            End If
            If dt.Rows.Count > 0 Then
                Return dt.Rows(0)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            LastError = Err.Description
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Unlike GetMetaDataRow, it returns an empty table when no rows match and Nothing only on
    ''' error.
    ''' </summary>
    Public Function GetMetaDataTable(ByVal SQL As String) As DataTable
        Try
            Dim dt As New DataTable
            If DBServerType = 99 Then
                Dim conn As New SQLiteConnection(MetaDataConnectionString)
                Dim da As New SQLiteDataAdapter(SQL, conn)
                da.Fill(dt)
                conn.Close()
            Else
                Dim conn As New SqlClient.SqlConnection(MetaDataConnectionString)
                Dim da As New SqlClient.SqlDataAdapter(SQL, conn)
                da.Fill(dt)
                conn.Close()
            End If
            Return dt
        Catch ex As Exception
            LastError = Err.Description
            Return Nothing
        End Try
    End Function
    Public Function GetMessageStoreDataRow(ByVal SQL As String) As DataRow
        Try
            Dim dt As New DataTable
            If DBServerType = 99 Then
                Dim conn As New SQLiteConnection(DBConnectionString)
                Dim da As New SQLiteDataAdapter(SQL, conn)
                da.Fill(dt)
                conn.Close()
            Else
                Dim conn As New SqlClient.SqlConnection(DBConnectionString)
                Dim da As New SqlClient.SqlDataAdapter(SQL, conn)
                da.Fill(dt)
                conn.Close()
            End If
            If dt.Rows.Count > 0 Then
                Return dt.Rows(0)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            LastError = Err.Description
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Runs a statement against the message store and returns "OK", or the error text on failure;
    ''' it does not set LastError, so callers must compare the result with "OK". Any value the
    ''' statement returns is discarded.
    ''' </summary>
    Public Function ExecuteMessageStoreSQL(ByVal SQL As String) As String
        Try
            Dim dt As New DataTable
            If DBServerType = 99 Then
                Using conn As New SQLiteConnection(DBConnectionString)
                    Dim cmd As New SQLiteCommand
                    cmd.Connection = conn
                    cmd.CommandText = SQL
                    conn.Open()
                    cmd.ExecuteNonQuery()
                    conn.Close()
                End Using
                Return "OK"
            Else
                Using conn As New SqlClient.SqlConnection(DBConnectionString)
                    Dim cmd As New SqlClient.SqlCommand
                    cmd.Connection = conn
                    cmd.CommandText = SQL
                    conn.Open()
                    cmd.ExecuteScalar()
                    conn.Close()
                End Using
            End If
            Return "OK"
        Catch ex As Exception
            Return Err.Description
        End Try
    End Function
    Public Function GetMessageStoreDataTable(ByVal SQL As String) As DataTable
        Try
            Dim dt As New DataTable
            If DBServerType = 99 Then
                Dim conn As New SQLiteConnection(DBConnectionString)
                Dim da As New SQLiteDataAdapter(SQL, conn)
                da.Fill(dt)
                conn.Close()
            Else
                Dim conn As New SqlClient.SqlConnection(DBConnectionString)
                Dim da As New SqlClient.SqlDataAdapter(SQL, conn)
                da.Fill(dt)
                conn.Close()
            End If
            Return dt
        Catch ex As Exception
            LastError = Err.Description
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Always reads the two SQLite log files under DDFPath, whatever DBServerType is. It returns
    ''' the edge log details followed by the message server log details, each ending with a line
    ''' feed. On failure it returns the error text itself, which callers cannot tell apart from log
    ''' content.
    ''' </summary>
    Public Function GetMessageLogs(ByVal UID As String) As String
        Try
            Dim dt1 As New DataTable
            Dim conn1 As New SQLiteConnection("Data Source=" & Replace(DDFPath, "\", "\\") & "Email2DBEdgeServerLog.db3")
            Dim da1 As New SQLiteDataAdapter("SELECT Detail FROM EventLog WHERE UID='" & Replace(UID, "'", "''") & "'", conn1)
            da1.Fill(dt1)
            conn1.Close()

            Dim dt2 As New DataTable
            Dim conn2 As New SQLiteConnection("Data Source=" & Replace(DDFPath, "\", "\\") & "Email2DBMessageServerLog.db3")
            Dim da2 As New SQLiteDataAdapter("SELECT Detail FROM EventLog WHERE UID='" & Replace(UID, "'", "''") & "'", conn2)
            da2.Fill(dt2)
            conn2.Close()

            Dim sb As New System.Text.StringBuilder

            For Each row As DataRow In dt1.Rows
                sb.Append(row.Item("Detail").ToString & vbLf)
            Next
            For Each row As DataRow In dt2.Rows
                sb.Append(row.Item("Detail").ToString & vbLf)
            Next
            Return sb.ToString
        Catch ex As Exception
            Return Err.Description
        End Try
    End Function

    ''' <summary>
    ''' The MIME text of the Message Store row with this Guid and organization, as getmessage
    ''' builds it (a blob-stored message from its blob), with the Email2DB- headers from the row;
    ''' "" when there is no such row.
    ''' </summary>
    Public Function GetMessageMime(ByVal Guid As String, ByVal OrgID As String) As String
        Try
            ' Reloads the registry settings so the connection strings and DBServerType are current
            ' before the query runs.
            InitSettings()
            Dim dt As New DataTable
            ' The Guid and organization are passed as parameters, so a message is found only
            ' within the caller's organization.
            Dim SQL As String = "SELECT * FROM MessageStore WHERE Guid=@Guid AND OrganizationID=@OrgID"
            If DBServerType = 99 Then
                Dim da As New SQLiteDataAdapter(SQL, New SQLiteConnection(DBConnectionString))
                da.SelectCommand.Parameters.AddWithValue("@Guid", Guid)
                da.SelectCommand.Parameters.AddWithValue("@OrgID", OrgID)
                da.Fill(dt)
            Else
                Dim da As New SqlClient.SqlDataAdapter(SQL, New SqlClient.SqlConnection(DBConnectionString))
                da.SelectCommand.Parameters.AddWithValue("@Guid", Guid)
                da.SelectCommand.Parameters.AddWithValue("@OrgID", OrgID)
                da.Fill(dt)
            End If
            If dt.Rows.Count = 0 Then Return ""
            Dim Row As DataRow = dt.Rows(0)
            Dim Email As New Chilkat.Email
            Dim MessageDetail As String
            If Row.Item("HasFullBody") = True Then
                MessageDetail = Row.Item("Headers")
                ' Headers not ending in a line feed get a CRLF, so the CRLF added next always
                ' leaves a blank line between headers and body: "Subject: x" becomes "Subject:
                ' x\r\n\r\n" followed by the body.
                If Not MessageDetail.EndsWith(vbLf) Then MessageDetail = MessageDetail & vbCrLf
                Email.SetFromMimeText(MessageDetail & vbCrLf & Row.Item("Body"))
                ' A blob-stored message is read from its blob as getmessage does; the stored text stays when it can't be.
                If Not String.IsNullOrEmpty(Email.GetHeaderField("Email2DBBlobName")) And Not String.IsNullOrEmpty(Email.GetHeaderField("Email2DBBlobURL")) Then
                    ' Email is passed ByRef and is loaded in place; the returned string is not
                    ' needed here.
                    GetMessageBlob(Email, Email.GetHeaderField("Email2DBBlobName"), Email.GetHeaderField("Email2DBBlobURL"))
                End If
            Else
                ' For rows without a full body, a minimal header block is rebuilt from the
                ' columns, with a placeholder line as the body.
                MessageDetail = "From: " & Row.Item("FromAddress") & vbCrLf & _
                    "To: " & Row.Item("ToAddress") & vbCrLf & _
                    "Subject: " & Row.Item("Subject") & vbCrLf & _
                    "Date: " & Format(Row.Item("MessageDate"), "dd MMM yyyy HH:mm:ss") & vbCrLf
                Email.SetFromMimeText(MessageDetail & vbCrLf & "Full body text not stored in Message Store.")
            End If
            ' These headers are added after either branch, so every returned message carries the
            ' stored processing outcome; TriggerError is added only when it is non-empty.
            Email.AddHeaderField("Email2DB-ProcessedDate", Format(Row.Item("ProcessedDate"), "yyyy-MM-dd HH:mm:ss"))
            Email.AddHeaderField("Email2DB-TriggerMatch", IIf(Row.Item("TriggerMatch") = True, "Y", "N"))
            Email.AddHeaderField("Email2DB-TriggerSuccess", IIf(Row.Item("TriggerSuccess") = True, "Y", "N"))
            If Row.Item("TriggerError").ToString.Length > 0 Then
                Email.AddHeaderField("Email2DB-TriggerError", Row.Item("TriggerError").ToString)
            End If
            Return Email.GetMime()
        Catch ex As Exception
            LastError = Err.Description
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Reads the blob BlobFileName in the container at BlobURL and loads it into Email; "" when
    ''' it can't be read.
    ''' </summary>
    Public Function GetMessageBlob(ByRef Email As Chilkat.Email, ByVal BlobFileName As String, ByVal BlobURL As String) As String
        Try
            Dim Client As New System.Net.WebClient
            Client.Encoding = System.Text.Encoding.UTF8
            If Not Email.SetFromMimeText(Client.DownloadString(BlobURL.TrimEnd("/"c) & "/" & BlobFileName)) Then Return ""
            Return Email.GetMime()
        Catch ex As Exception
            LastError = Err.Description
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' The Message-ID without its enclosing "&lt;" and "&gt;".
    ''' </summary>
    Public Function StripBrackets(ByVal UID As String) As String
        ' Each bracket is removed independently, so "<abc" becomes "abc" and "abc>" becomes "abc";
        ' a Nothing argument throws.
        If UID.StartsWith("<") Then UID = UID.Substring(1)
        If UID.EndsWith(">") Then UID = UID.Substring(0, UID.Length - 1)
        Return UID
    End Function

    ''' <summary>
    ''' Decodes only the first "{enc:...}" section found; every identical copy of that section is
    ''' then replaced by its decoded text. Any error returns the string as it was at that point.
    ''' </summary>
    Private Function DecodedConnectionString(ByVal CString As String) As String
        Dim P1 As Integer
        Dim P2 As Integer
        Dim EncText As String

        On Error GoTo L0

        P1 = InStr(1, CString, "{enc:")
        If P1 > 0 Then
            P2 = InStr(P1, CString, "}")
            If P2 > 0 Then
                ' The start offset skips the five characters of "{enc:", so "Password={enc:abc}"
                ' yields "abc".
                EncText = Mid(CString, P1 + 5, P2 - (P1 + 5))
                CString = Replace(CString, "{enc:" & EncText & "}", EncStr(EncText, "connectstringenc"))
            End If
        End If

L0:
        Return CString
    End Function
    ''' <summary>
    ''' XORs each character of strS with a character of strP, cycling through the key, so applying
    ''' it twice with the same key restores the input. A True comparison is -1 in VB, so a zero
    ''' remainder maps to index r: with a key of length 3, i = 3 uses key position 3.
    ''' </summary>
    Private Function EncStr(ByVal strS As String, ByVal strP As String) As String
        On Error Resume Next
        Dim x As Integer
        Dim i, j, r As Long
        r = Len(strP)
        j = Len(strS)
        For i = 1 To j
            x = Asc(Mid(strP, i Mod r - r * (i Mod r = 0), 1))
            Mid(strS, i, 1) = Chr(Asc(Mid(strS, i, 1)) Xor x)
        Next
        EncStr = strS
    End Function
    ''' <summary>
    ''' Turns reserved file-name characters into spaces, then tidies the result. Each Replace is a
    ''' single pass, so "..." becomes ".." and three spaces become two. For example, "a&lt;&gt;b"
    ''' becomes "a  b" and then "a b". Spaces are replaced only after trimming, and one trailing dot
    ''' is removed last.
    ''' </summary>
    Public Function PrepareFileName(ByVal FileName As String, Optional ByVal ReplaceWith As String = "") As String
        On Error Resume Next
        Dim CleanFile As String
        CleanFile = Replace(FileName, "<", " ")
        CleanFile = Replace(CleanFile, ">", " ")
        CleanFile = Replace(CleanFile, ":", " ")
        CleanFile = Replace(CleanFile, "/", " ")
        CleanFile = Replace(CleanFile, "\", " ")
        CleanFile = Replace(CleanFile, "|", " ")
        CleanFile = Replace(CleanFile, "?", " ")
        CleanFile = Replace(CleanFile, "*", " ")
        CleanFile = Replace(CleanFile, "..", ".")
        CleanFile = Replace(CleanFile, "  ", " ")
        CleanFile = Trim(CleanFile)
        If Len(ReplaceWith) > 0 Then CleanFile = Replace(CleanFile, " ", ReplaceWith)
        If Right(CleanFile, 1) = "." Then CleanFile = Mid(CleanFile, 1, Len(CleanFile) - 1)
        Return CleanFile
    End Function

End Module
