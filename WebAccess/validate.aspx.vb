Imports System.Security.Cryptography
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Net.Mail

Partial Class validate
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Taken from the EdgeQueue row that CheckHash reads, then stored in Session and used to look
    ''' up the account; ValidateActionID is used the same way to find the validation action on that
    ''' account.
    ''' </summary>
    Private AccountID As String
    Private ValidateActionID As String
    ''' <summary>
    ''' Confirmation text from the EdgeQueue row. InitSession shows it before any input is taken, or
    ''' as the whole result when no input is needed.
    ''' </summary>
    Private ValidateMessage As String = ""
    ''' <summary>
    ''' The row's UID after StripBrackets. Its MD5Hash in Base64 form must equal the hash part of
    ''' the id query value.
    ''' </summary>
    Private UID As String
    ''' <summary>
    ''' Parsed from the digits before the first dash of the id query value. It keys every EdgeQueue
    ''' SELECT and UPDATE. If there is no dash it stays 0.
    ''' </summary>
    Private RecordNo As Long
    Private ThisAccount As clsAccount
    Private ThisValidation As clsActionValidation
    ''' <summary>
    ''' Working buffer that ExtractTag searches. ExtractSurveyFieldXML loads it with one field's XML
    ''' before each run of tag reads, so the two must be called in that order.
    ''' </summary>
    Private XML As String = ""
    ''' <summary>
    ''' Only one of these two connections is opened per request, chosen by DBServerType. CheckHash
    ''' opens it, and the update functions reuse it and close it.
    ''' </summary>
    Private MetaSQLite As System.Data.SQLite.SQLiteConnection
    Private MetaSQLServer As SqlClient.SqlConnection
    ''' <summary>
    ''' Settings for one survey field, parsed from its XML fragment, plus the Value collected from
    ''' the posted form.
    ''' </summary>
    Private Structure tpField
        Dim XML As String
        Dim Name As String
        Dim Enabled As Boolean
        Dim Prompt As String
        Dim BuiltIn As Boolean
        Dim BuiltInField As String
        Dim FieldType As String
        Dim MaxLength As Integer
        Dim Password As Boolean
        Dim MultiLine As Boolean
        Dim MaxLines As Integer
        Dim Mask As String
        Dim DefaultValue As String
        ''' <summary>
        ''' Compared with 1 (upper case) and 2 (proper case) by the text and drop-down change
        ''' handlers; any other value leaves the input as typed.
        ''' </summary>
        Dim ChangeCase As Integer
        Dim ValidateRequired As Boolean
        Dim Validate As Boolean
        ''' <summary>
        ''' ValidateType 0 marks the field required, 1 enables a range check on number fields, and 3
        ''' adds the email-pattern check on text fields.
        ''' </summary>
        Dim ValidateType As Integer
        Dim ValidateLow As Integer
        Dim ValidateHigh As Integer
        Dim ValidateList As String
        ''' <summary>
        ''' Starts as DefaultValue and is overwritten by the change handlers on postback.
        ''' DoValidation serializes it.
        ''' </summary>
        Dim Value As String
        ''' <summary>
        ''' Copied through into the posted InputFields XML as the AssignTo element.
        ''' </summary>
        Dim AssignTo As String
    End Structure
    ''' <summary>
    ''' Used as a 1-based array: ReDim Preserve to NoSurveyFields leaves slot 0 unused, and control
    ''' IDs "field1", "field2" and so on map to the same index.
    ''' </summary>
    Private SurveyFields() As tpField
    ''' <summary>
    ''' Count of parsed survey fields. It is zero on each new page instance, so BuildCustomFields
    ''' rebuilds the array on every request, postbacks included.
    ''' </summary>
    Private NoSurveyFields As Integer
    '

    Private Sub InitSession()
        ' Runs in PreInit on every request, postbacks included. That way the hash check,
        ' connection and dynamic controls all exist before ASP.NET loads posted values and raises
        ' the button and change events that depend on them.
        Try
            Dim UIDHash As String
            Dim MaskString As String = ""
            Dim Dot As Integer = 0
            UIDHash = ""
            Try
                ' Reading the physical path can throw outside a normal request, so the root path
                ' falls back to empty and startup continues.
                RootPath = Request.PhysicalApplicationPath
            Catch
                RootPath = ""
            End Try
            GetLanguage()
            If InitSettings() Then
                'RecordNo-Hash[-option]
                MaskString = GetQS("id")
                ' An id of "test" (any case) only shows the test response text, with no database
                ' access or hash check.
                If MaskString.ToLower = "test" Then
                    'Return Success
                    ConfirmationDiv.InnerHtml = TextLabels.TestResponse
                    Return
                End If
                If MaskString.Length > 0 Then
                    ' Splits "RecordNo-Hash". For "42-abc+def=", Dot is 3, RecordNo becomes 42 and
                    ' UIDHash becomes "abc+def=". A value without a dash leaves RecordNo at 0 and
                    ' UIDHash empty, so CheckHash fails.
                    Dot = InStr(1, MaskString, "-")
                    If Dot > 0 Then
                        RecordNo = Val(Mid(MaskString, 1, Dot - 1))
                        UIDHash = Mid(MaskString, Dot + 1)
                    End If
                    ' On success CheckHash has also filled AccountID, ValidateActionID,
                    ' ValidateMessage and UID from the row, and left the database connection open
                    ' for the updates below.
                    If CheckHash(RecordNo, UIDHash) Then
                        ThisAccount = MetaGetAccount(AccountID)
                        If Not ThisAccount Is Nothing Then
                            ThisValidation = ThisAccount.ValidationActionFromID(ValidateActionID)
                            If Not ThisValidation Is Nothing Then

                                ' These values are copied into session state here; nothing in this
                                ' class reads them back.
                                Session("AccountID") = AccountID
                                Session("ValidateActionID") = ValidateActionID
                                Session("RecordNo") = RecordNo
                                Session("UID") = UID
                                ' With no survey fields and no yes/no buttons, nothing is asked of
                                ' the user, so the record is marked validated on the spot.
                                ' ValidateEdgeQueueMessage also closes the connection.
                                If ThisValidation.SurveyFieldsXML.Length = 0 And Not ThisValidation.ShowYesNoButtons Then
                                    'No input required
                                    If ValidateEdgeQueueMessage(RecordNo) Then
                                        ConfirmationDiv.InnerHtml = ValidateMessage
                                    Else
                                        SetErrorText("Error validating record")
                                    End If
                                Else
                                    'Require Input
                                    ConfirmationDiv.InnerHtml = ValidateMessage
                                    ' Fields are built before the buttons are shown.
                                    ' BuildCustomFields makes the submit button visible, and
                                    ' ShowYesNoButtons then adds the reject button and sets the
                                    ' button captions when the action asks for them.
                                    If ThisValidation.SurveyFieldsXML.Length > 0 Then
                                        BuildCustomFields()
                                    End If
                                    ShowYesNoButtons()
                                End If
                            Else
                                SetErrorText("No Action object for Action ID")
                            End If
                        Else
                            SetErrorText("Could not read Account XML from Email2DB Server")
                        End If

                    Else
                        ' A missing row or a hash mismatch both end here, so the page does not
                        ' reveal which check failed.
                        ConfirmationDiv.InnerHtml = "Message Not Waiting For Validation."
                    End If
                Else
                    SetErrorText("No Message ID")
                End If
            Else
                SetErrorText("Could not init settings")
            End If
        Catch
            SetErrorText("InitSession:" & Err.Description)
        End Try
    End Sub
    Private Function GetLanguage() As String
        Try
            ' UserLanguages is Nothing when the browser sends no Accept-Language header. The
            ' resulting exception, or an unknown culture name, falls back to "en".
            If Request.UserLanguages.GetUpperBound(0) >= 0 Then
                Dim cultureInfo As New System.Globalization.CultureInfo(Request.UserLanguages(0))
                Lang = cultureInfo.TwoLetterISOLanguageName
            End If
        Catch
            Lang = "en"
        End Try
        Return Lang
    End Function
   
    Protected Sub btnSubmit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        ' Page.IsValid covers the required, regex, range and checkbox validators added by
        ' BuildCustomFields. If any fail, nothing is written and the validator messages stay
        ' shown.
        If Page.IsValid Then DoValidation()
    End Sub
    Protected Sub btnReject_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnReject.Click
        ' Rejection runs no validators, so the user can decline without filling required fields.
        DoRejection()
    End Sub
    Private Sub DoValidation()
        ' By the time the Click event runs, ASP.NET has already raised the change events.
        ' SurveyFields values are therefore either the user's input or the defaults seeded by
        ' ExtractSurveyFieldXML.
        Try
            Dim i As Integer
            Dim clsX As New clsXML
            Dim XML As String = ""
            ' Every parsed field is written, including disabled and hidden ones, as
            ' InputFields/Field elements holding Name, Value and AssignTo. With no fields the XML
            ' stays empty and an empty string is stored.
            If NoSurveyFields > 0 Then
                clsX.LineTerminator = ""
                clsX.XMLSectionStart("InputFields")
                For i = 1 To NoSurveyFields
                    clsX.XMLSectionStart("Field")
                    clsX.Append(SurveyFields(i).Name, "Name")
                    clsX.Append(SurveyFields(i).Value, "Value")
                    clsX.Append(SurveyFields(i).AssignTo, "AssignTo")
                    clsX.XMLSectionEnd("Field")
                Next
                clsX.XMLSectionEnd("InputFields")
                XML = clsX.GetXML()
            End If
            ' The form is hidden only when the update succeeds. On failure,
            ' ValidateEdgeQueueMessage has already put the error text on the page and the inputs
            ' stay for another try.
            If ValidateEdgeQueueMessage(RecordNo, XML) Then
                TableSurvey.Visible = False
                btnSubmit.Visible = False
                btnReject.Visible = False
                ConfirmationDiv.InnerHtml = TextLabels.ResponseAccepted
            End If
        Catch
            SetErrorText(Err.Description)
        End Try
    End Sub
    Private Sub DoRejection()
        Try
            ' A failed update leaves the form and buttons in place. The error text was already
            ' added by RejectEdgeQueueMessage.
            If Not RejectEdgeQueueMessage(RecordNo) Then Exit Sub
            TableSurvey.Visible = False
            btnSubmit.Visible = False
            btnReject.Visible = False
            ConfirmationDiv.InnerHtml = TextLabels.ResponseNotAccepted
        Catch
            SetErrorText(Err.Description)
        End Try
    End Sub
    
    ''' <summary>
    ''' Reads the EdgeQueue row for RecordNo and fills the page's AccountID, ValidateActionID,
    ''' ValidateMessage and UID fields as a side effect. It returns True only when the row exists
    ''' and the hashed UID matches. The connection it opens is stored in a field and deliberately
    ''' left open.
    ''' </summary>
    Private Function CheckHash(ByVal RecordNo As Long, ByVal Hash As String) As Boolean
        Try
            Dim DR As DataRow
            Dim sql As String
            Dim DT As New DataTable
            ' RecordNo is a Long, so the concatenated text can only be a number.
            sql = "SELECT AccountID,UID,ValidateActionID,ValidateConfirmationMessage FROM EdgeQueue WHERE RecordNo=" & RecordNo.ToString
            ' A DBServerType of 99 selects SQLite on the edge connection string. Any other value
            ' selects SQL Server on the main connection string. The two update functions branch
            ' the same way, so they find the matching connection object.
            If DBServerType = 99 Then
                MetaSQLite = New System.Data.SQLite.SQLiteConnection(DBConnectionStringEdge)
                MetaSQLite.Open()
                Dim SqlLiteAdapter As New System.Data.SQLite.SQLiteDataAdapter(sql, MetaSQLite)
                SqlLiteAdapter.Fill(DT)
            Else
                MetaSQLServer = New SqlClient.SqlConnection(DBConnectionString)
                MetaSQLServer.Open()
                Dim sqlSQLAdapter As New SqlClient.SqlDataAdapter(sql, MetaSQLServer)
                sqlSQLAdapter.Fill(DT)
            End If
            If DT.Rows.Count > 0 Then
                DR = DT.Rows(0)
                AccountID = DR("AccountID")
                ValidateActionID = DR("ValidateActionID")
                ValidateMessage = DR("ValidateConfirmationMessage")
                UID = DR("UID")
                UID = StripBrackets(UID)
                ' Query-string decoding turns each '+' of a Base64 hash into a space, so the
                ' spaces are turned back before comparing. For example, "ab c=" in the URL is
                ' compared as "ab+c=".
                If MD5Hash(UID, "Base64") = Replace(Hash, " ", "+") Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch
            SetErrorText(Err.Description)
            Return False
        End Try
    End Function
   
    ''' <summary>
    ''' Reuses the connection CheckHash opened in this request's PreInit and closes it after the
    ''' update, so it can run only once per request and only after a successful hash check.
    ''' </summary>
    Private Function ValidateEdgeQueueMessage(ByVal RecordNo As Long, Optional ByVal InputFieldsXML As String = "") As Boolean
        Try
            ' Processed is set back to 0, and the collected XML is passed as a parameter rather
            ' than concatenated, so any characters the user entered are stored as typed.
            Dim Sql As String = "UPDATE EdgeQueue SET Processed=0,ValidateInputFieldsXML=@xml WHERE RecordNo=" & RecordNo.ToString
            If DBServerType = 99 Then
                Dim SqliteCmd As New System.Data.SQLite.SQLiteCommand(Sql, MetaSQLite)
                SqliteCmd.Parameters.AddWithValue("@xml", InputFieldsXML)
                SqliteCmd.ExecuteNonQuery()
                MetaSQLite.Close()
            Else
                Dim SQLCmd As New SqlClient.SqlCommand(Sql, MetaSQLServer)
                SQLCmd.Parameters.AddWithValue("@xml", InputFieldsXML)
                SQLCmd.ExecuteNonQuery()
                MetaSQLServer.Close()
            End If
            Return True
        Catch
            SetErrorText(Err.Description)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Like the validate update, this needs the connection CheckHash opened during this request and
    ''' closes it afterwards.
    ''' </summary>
    Private Function RejectEdgeQueueMessage(ByVal RecordNo As Long) As Boolean
        Try
            ' Sets Processed to 2 and moves ValidateExpires to a fixed early timestamp. No input
            ' XML is stored.
            Dim sql As String = "UPDATE EdgeQueue SET Processed=2,ValidateExpires='2001-01-01 01:00:00' WHERE RecordNo=" & RecordNo.ToString
            If DBServerType = 99 Then
                Dim SqliteCmd As New System.Data.SQLite.SQLiteCommand(sql, MetaSQLite)
                SqliteCmd.ExecuteNonQuery()
                MetaSQLite.Close()
            Else
                Dim SQLCmd As New SqlClient.SqlCommand(sql, MetaSQLServer)
                SQLCmd.ExecuteNonQuery()
                MetaSQLServer.Close()
            End If
            Return True
        Catch
            SetErrorText(Err.Description)
            Return False
        End Try
    End Function
    Private Sub ShowYesNoButtons()
        ' On Error Resume Next stops a missing validation object from breaking page startup; the
        ' buttons then simply stay as they were.
        On Error Resume Next
        If Not ThisValidation.ShowYesNoButtons Then Return
        btnSubmit.Visible = True
        btnReject.Visible = True
        btnSubmit.Text = TextLabels.ButtonAccept
        btnReject.Text = TextLabels.ButtonNotAccept
    End Sub
    ''' <summary>
    ''' Parses the action's survey XML into SurveyFields and creates one table row of controls per
    ''' enabled field. Each control's ID is "field" plus its 1-based index, which is how the change
    ''' handlers and validators find their field again. It must run on every request so that posted
    ''' values and events reach these controls.
    ''' </summary>
    Private Sub BuildCustomFields()
        Try
            Dim X As New clsXML
            Dim XML As String = ""
            Dim i As Integer
            Dim Tc As TableCell
            Dim CheckBox As CheckBox
            Dim CustomValidator As CustomValidator
            Dim ctlInput As TextBox
            Dim Literal As Literal
            Dim Valid As RegularExpressionValidator
            Dim Ctl As Label
            Dim PreFill As String
            Dim Range As RangeValidator
            Dim RegEx As RegularExpressionValidator
            Dim ReqField As RequiredFieldValidator
            Dim Tr As TableRow

            X.XML = ThisValidation.SurveyFieldsXML
            ' Each Extract call yields the next Field element's XML. The loop ends when an empty
            ' string comes back, so an empty survey gives zero fields.
            X.Extract(XML, "Field", False, False)
            Do While XML.Length > 0
                'Copy XML to the field array
                NoSurveyFields += 1
                ReDim Preserve SurveyFields(NoSurveyFields)
                SurveyFields(NoSurveyFields).XML = XML
                X.Extract(XML, "Field", False, False)
            Loop
            ' The keypress filter used by number inputs blocks every key code outside 48 to 57,
            ' the digit keys. It is registered once under a fixed key, even when no number field
            ' exists.
            Page.ClientScript.RegisterClientScriptBlock(Me.GetType, "EnsureNumeric", "<script type='text/javascript'>" & vbCrLf & "function EnsureNumeric(){" & vbCrLf & "  var key = window.event.keyCode;" & vbCrLf & "  if (key <48 || key >57)" & vbCrLf & "  window.event.returnValue = false;}" & vbCrLf & "</script>" & vbCrLf)
            btnSubmit.Visible = True
            For i = 1 To NoSurveyFields
                'For each field - extract the XML to the field structure
                ExtractSurveyFieldXML(i)
                With SurveyFields(i)
                    If .Enabled Then
                        Tr = New TableRow
                        Tc = New TableCell


                        'PreFill
                        PreFill = GetQS("x-" & SurveyFields(i).Name.ToLower)
                        If PreFill.Length > 0 Then
                            SurveyFields(i).DefaultValue = PreFill
                        End If
                        ' Hidden fields get no control and no row. Their value is the (possibly
                        ' prefilled) default, which still goes into the posted XML.
                        If SurveyFields(i).Prompt.ToLower = "hidden" Then
                            SurveyFields(i).Value = SurveyFields(i).DefaultValue
                        Else

                            ' Checkbox fields skip the label because their prompt is shown as the
                            ' checkbox text. Required fields get a bold label.
                            If SurveyFields(i).FieldType.ToLower <> "boolean" Then
                                Ctl = New Label
                                Ctl.Text = "<label class='label'>" & SurveyFields(i).Prompt & "</label><br />"
                                If SurveyFields(i).ValidateRequired Then
                                    Ctl.Font.Bold = True
                                End If
                                Ctl.ID = "fieldlabel" & i.ToString
                                Tc.Controls.Add(Ctl)
                            End If
                            'At this stage the field array contains everything we need to know about the field
                            'Do we need to use a list (radio or dropdown) to display the options?
                            If SurveyFields(i).Validate And SurveyFields(i).ValidateList.Length > 0 And InStr(SurveyFields(i).ValidateList, "|") > 0 Then
                                ' A leading '~' means drop-down. It is stripped first, so
                                ' "~Red|Green" gives a drop-down with Red and Green, while
                                ' "Red|Green" gives radio buttons.
                                If SurveyFields(i).ValidateList.StartsWith("~") Then
                                    AddDropDownList(SurveyFields(i).ValidateList.Substring(1), Tc, i, SurveyFields(i).DefaultValue)
                                Else
                                    AddOptionList(SurveyFields(i).ValidateList, Tc, i, SurveyFields(i).DefaultValue)
                                End If
                            Else
                                

                                Select Case SurveyFields(i).FieldType.ToLower
                                    Case "text"
                                        ctlInput = New TextBox()
                                        ctlInput.MaxLength = SurveyFields(i).MaxLength
                                        ' A MaxLength of 0 means no limit. Both that and lengths
                                        ' over 20 get a full-width box, while shorter limits keep
                                        ' the default width.
                                        If SurveyFields(i).MaxLength = 0 Or SurveyFields(i).MaxLength > 20 Then
                                            ctlInput.Width = WebControls.Unit.Percentage(100)
                                        End If
                                        If SurveyFields(i).Password Then
                                            ctlInput.TextMode = WebControls.TextBoxMode.Password
                                        End If
                                        ' Multiline is applied after Password, so a field flagged
                                        ' as both ends up as a multiline box.
                                        If SurveyFields(i).MultiLine Then
                                            ctlInput.TextMode = WebControls.TextBoxMode.MultiLine
                                            If SurveyFields(i).MaxLines > 0 Then
                                                ctlInput.Rows = SurveyFields(i).MaxLines
                                            End If
                                        End If
                                        ' A default containing '%' is not shown in the box. On
                                        ' postback the box keeps its posted text instead of being
                                        ' reset to the default.
                                        If Page.IsPostBack = False And InStr(1, SurveyFields(i).DefaultValue, "%") = 0 Then
                                            ctlInput.Text = SurveyFields(i).DefaultValue
                                        End If
                                        ctlInput.ID = "field" & i.ToString
                                        ' TextChanged is raised on postback only if the text
                                        ' changed, which is why Value was seeded from the default
                                        ' beforehand.
                                        AddHandler ctlInput.TextChanged, AddressOf InputTextChanged
                                        Tc.Controls.Add(ctlInput)
                                        If SurveyFields(i).ValidateRequired Then
                                            ReqField = New RequiredFieldValidator
                                            ReqField.ControlToValidate = ctlInput.ID
                                            ReqField.Display = ValidatorDisplay.Dynamic
                                            ReqField.Text = "&nbsp;" & "*"
                                            ReqField.Font.Bold = True
                                            ReqField.CssClass = "errorlabels"
                                            Tc.Controls.Add(ReqField)
                                        End If
                                        ' ValidateType 3 adds the email pattern check. Builtin
                                        ' fields named "Email Address" are forced to this type in
                                        ' ExtractSurveyFieldXML.
                                        If SurveyFields(i).Validate And SurveyFields(i).ValidateType = 3 Then
                                            Valid = New RegularExpressionValidator
                                            Valid.ControlToValidate = ctlInput.ID
                                            Valid.Display = ValidatorDisplay.Dynamic
                                            Valid.Text = TextLabels.InputInvalidEmail
                                            Valid.CssClass = "errorlabels"
                                            Valid.ValidationExpression = "\w+([-+.]\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*"
                                            Valid.SetFocusOnError = True
                                            Tc.Controls.Add(Valid)
                                        End If
                                        If SurveyFields(i).Mask.Length > 0 Then
                                            'it can contain a validate message on the end eg. [a-Z]{m}Only letters!
                                            Dim MaskParts As String() = Split(SurveyFields(i).Mask, "{m}")
                                            RegEx = New RegularExpressionValidator
                                            RegEx.ControlToValidate = ctlInput.ID
                                            RegEx.Display = ValidatorDisplay.Dynamic
                                            If MaskParts.Length > 1 Then
                                                RegEx.Text = MaskParts(1)
                                            Else
                                                RegEx.Text = TextLabels.InputInvalid
                                            End If
                                            RegEx.CssClass = "errorlabels"
                                            RegEx.ValidationExpression = MaskParts(0)
                                            RegEx.SetFocusOnError = True
                                            Tc.Controls.Add(RegEx)
                                        End If
                                       
                                    Case "number"
                                        ctlInput = New TextBox()
                                        ' Number input is limited to 15 characters and filtered by
                                        ' the EnsureNumeric keypress script registered above. A
                                        ' default is shown only if IsNumeric accepts it.
                                        ctlInput.MaxLength = 15
                                        ctlInput.Attributes("OnKeyPress") = "EnsureNumeric()"
                                        ctlInput.ID = "field" & i.ToString
                                        If Page.IsPostBack = False And IsNumeric(SurveyFields(i).DefaultValue) Then
                                            ctlInput.Text = SurveyFields(i).DefaultValue
                                        End If

                                        AddHandler ctlInput.TextChanged, AddressOf InputTextChanged
                                        Tc.Controls.Add(ctlInput)
                                        If SurveyFields(i).ValidateRequired Then
                                            ReqField = New RequiredFieldValidator
                                            ReqField.ControlToValidate = ctlInput.ID
                                            ReqField.Display = ValidatorDisplay.Dynamic
                                            ReqField.Text = TextLabels.InputInvalid
                                            ReqField.CssClass = "errorlabels"
                                            ReqField.SetFocusOnError = True
                                            Tc.Controls.Add(ReqField)
                                        End If
                                        ' The range check is added only for ValidateType 1 with a
                                        ' non-zero high bound. With low 1 and high 10, the message
                                        ' placeholders become "1" and "10".
                                        If SurveyFields(i).Validate And SurveyFields(i).ValidateType = 1 And SurveyFields(i).ValidateHigh <> 0 Then
                                            Range = New RangeValidator
                                            Range.MaximumValue = SurveyFields(i).ValidateHigh
                                            Range.MinimumValue = SurveyFields(i).ValidateLow
                                            Range.ControlToValidate = ctlInput.ID
                                            Range.Type = ValidationDataType.Integer
                                            Range.Display = ValidatorDisplay.Dynamic
                                            Range.Text = TextLabels.InputInvalidRange
                                            Range.Text = Range.Text.Replace("{minvalue}", SurveyFields(i).ValidateLow.ToString)
                                            Range.Text = Range.Text.Replace("{maxvalue}", SurveyFields(i).ValidateHigh.ToString)
                                            Range.CssClass = "errorlabels"
                                            Range.SetFocusOnError = True
                                            Tc.Controls.Add(Range)
                                        End If
                                        
                                    Case "date"
                                        ' Date fields have no server control. The script include
                                        ' draws the input client-side under the name "field" plus
                                        ' the index, so on postback the value is read straight
                                        ' from the posted form by GetInputDate.
                                        If Page.IsPostBack Then
                                            SurveyFields(i).Value = GetInputDate(i)
                                        End If
                                        If Page.ClientScript.IsClientScriptIncludeRegistered("dateInput") = False Then
                                            Page.ClientScript.RegisterClientScriptInclude("dateInput", "Scripts/calendarDateInput.js")
                                        End If
                                        Literal = New Literal
                                        Literal.Text = "<script>DateInput('field" & i.ToString & "', true, 'YYYY-MM-DD')</script>"
                                        Tc.Controls.Add(Literal)
                                    Case "boolean"
                                        CheckBox = New CheckBox
                                        CheckBox.Text = SurveyFields(i).Prompt
                                        CheckBox.ID = "field" & i.ToString
                                        AddHandler CheckBox.CheckedChanged, AddressOf CheckBoxChanged
                                        Tc.Controls.Add(CheckBox)
                                        ' Validate plus ValidateRequired (ValidateType 0) makes
                                        ' the box mandatory. The server-side handler accepts only
                                        ' a value that converts to True.
                                        If SurveyFields(i).Validate = True And SurveyFields(i).ValidateRequired Then
                                            CustomValidator = New CustomValidator
                                            ' The "___validator" suffix is what
                                            ' ValidateBooleanChecked strips to get back to "field"
                                            ' plus the index.
                                            CustomValidator.ID = CheckBox.ID & "___validator"
                                            CustomValidator.Display = ValidatorDisplay.Dynamic
                                            CustomValidator.CssClass = "errorlabels"
                                            CustomValidator.SetFocusOnError = True
                                            CustomValidator.Text = "*"
                                            AddHandler CustomValidator.ServerValidate, AddressOf ValidateBooleanChecked
                                            Tc.Controls.Add(CustomValidator)
                                        End If
                                End Select
                            End If
                            Tc.CssClass = "surveyfieldline"
                            Tr.Cells.Add(Tc)
                            TableSurvey.Rows.Add(Tr)
                        End If
                    End If
                End With
            Next
            'No hidden fields for validate.aspx
            If NoSurveyFields > 0 Then
                TableSurvey.Visible = True
                rowCustom.Visible = True
            Else
                rowCustom.Visible = False
            End If
        Catch
            TableSurvey.Visible = False
            SetErrorText(Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Reads one field's settings through ExtractTag, after loading that field's XML into the
    ''' shared XML buffer. Builtin fields are forced to a 250-character single-line text type. Only
    ''' "Text" fields read their own length, password, multiline and line settings. Type names are
    ''' compared case-sensitively here ("Text", "Date") but lower-cased in BuildCustomFields.
    ''' </summary>
    Private Sub ExtractSurveyFieldXML(ByVal FieldNo As Integer)
        With SurveyFields(FieldNo)
            XML = .XML
            .Name = ExtractTag("name")
            If ExtractTag("enabled") = "Y" Then
                .Enabled = True
            End If
            .Prompt = ExtractTag("prompt")
            ' %CRLF% in a prompt becomes an HTML line break in the rendered label.
            .Prompt = Replace(.Prompt, "%CRLF%", "<br />")
            If ExtractTag("builtin") = "Y" Then
                .BuiltIn = True
                .BuiltInField = ExtractTag("builtinfield")
                .FieldType = "Text"
                .MaxLength = 250
                .Password = False
                .MultiLine = False
            Else
                .BuiltIn = False
                .BuiltInField = ""
                .FieldType = ExtractTag("type")
                If .FieldType = "Text" Then
                    .MaxLength = Val(ExtractTag("len"))
                    .Password = IIf(ExtractTag("password") = "Y", True, False)
                    .MultiLine = IIf(ExtractTag("multiline") = "Y", True, False)
                    .MaxLines = Val(ExtractTag("lines"))
                End If
            End If
            .Mask = ExtractTag("mask")
            .DefaultValue = ExtractTag("default")
            .ChangeCase = Val(ExtractTag("case"))
            If ExtractTag("validate") = "Y" Then
                .Validate = True
                .ValidateType = Val(ExtractTag("validatetype"))
                ' Validation type 0 is what makes a field required. Other types get only their own
                ' checks.
                If .ValidateType = 0 Then
                    .ValidateRequired = True
                End If
                .ValidateLow = Val(ExtractTag("low"))
                .ValidateHigh = Val(ExtractTag("high"))

                .ValidateList = ExtractTag("list")
            Else
                .ValidateList = ""
                .ValidateLow = 0
                .ValidateHigh = 0
                .ValidateType = 0
                .ValidateRequired = False
            End If
            If SurveyFields(FieldNo).BuiltInField = "Email Address" Then
                SurveyFields(FieldNo).Validate = True
                SurveyFields(FieldNo).ValidateType = 3
            End If
            'We'd also like to preload any default values even if they aren't overridden by gets.
            If InStr(1, SurveyFields(FieldNo).DefaultValue, "%") = 0 Then
                'No special replacement fields
                SurveyFields(FieldNo).Value = .DefaultValue
            End If
            ' Value is always seeded from the default, '%' placeholders included. A field whose
            ' control raises no change event on postback therefore still reports its default in
            ' the posted XML.
            .Value = .DefaultValue

            'Default date values
            If SurveyFields(FieldNo).FieldType = "Date" And SurveyFields(FieldNo).Value.Length = 0 Then
                .Value = Now.Day.ToString & " " & MonthName(Now.Date.Month, False) & " " & Now.Year.ToString
            End If
            .AssignTo = ExtractTag("assignto")
        End With
    End Sub
    ''' <summary>
    ''' Case-insensitive search of the shared XML buffer. It returns the text between the first
    ''' opening tag and the next closing tag, or empty if either is missing or an error occurs. For
    ''' "&lt;name&gt;City&lt;/name&gt;" and "name": p1 is 1, offset is 6, p2 is 11, and Mid(XML, 7,
    ''' 4) gives "City".
    ''' </summary>
    Private Function ExtractTag(ByVal TagName As String) As String
        On Error GoTo L0
        Dim p1, p2, offset As Long

        p1 = InStr(XML, "<" & TagName & ">", CompareMethod.Text)
        If p1 > 0 Then
            p2 = InStr(p1 + 1, XML, "</" & TagName & ">", CompareMethod.Text)
            If p2 > p1 Then
                offset = Len(TagName) + 2
                Return Mid(XML, (p1 + offset), (p2 - (p1 + offset)))
            Else
                Return ""
            End If
        Else
            Return ""
        End If
L0:
        Return ""
    End Function
    '
    ' Build A Radio Button List
    '
    Private Sub AddOptionList(ByVal List As String, ByRef Cell As TableCell, ByVal Fn As Integer, ByVal DefaultValue As String)
        Dim i As Integer
        Dim Opts() As String
        Dim RadioList As New RadioButtonList
        ' Setting SelectedValue to a default that matches no option raises an error. On Error
        ' Resume Next skips it, so the list renders with nothing selected.
        On Error Resume Next
        RadioList.ID = "field" & Fn.ToString
        Opts = Split(List, "|")
        For i = 0 To UBound(Opts) 'Must do this separately as list boxes cannot contain nulls
            If Opts(i).Length > 0 Then
                RadioList.Items.Add(Opts(i))
            End If
        Next
        AddHandler RadioList.SelectedIndexChanged, AddressOf OptionChanged
        Cell.Controls.Add(RadioList)
        'Can we set the first value to the options value
        If Page.IsPostBack = False And DefaultValue.ToLower.StartsWith("blank") = False Then
            RadioList.SelectedValue = DefaultValue
        End If
        If DefaultValue.ToLower = "blankrequired" Then
            Dim RequiredList As New RequiredFieldValidator
            RequiredList.ControlToValidate = RadioList.ID
            RequiredList.Display = ValidatorDisplay.Dynamic
            RequiredList.Text = TextLabels.InputInvalidOption
            RequiredList.CssClass = "errorlabels"
            RequiredList.ForeColor = Nothing
            Cell.Controls.Add(RequiredList)
        End If
    End Sub
    '
    'Build A Drop Down List
    '
    Private Sub AddDropDownList(ByVal list As String, ByVal cell As TableCell, ByVal fn As Integer, ByVal DefaultValue As String)
        Dim i As Integer
        Dim Opts() As String
        Opts = Split(list, "|")
        Dim DropList As New DropDownList
        ' As with the radio list, a default not among the options is skipped by On Error Resume
        ' Next instead of failing the page. Empty entries from doubled or trailing '|' are left
        ' out.
        On Error Resume Next ' so nulls etc dont crash the server


        For i = 0 To UBound(Opts)
            If Opts(i).Length > 0 Then
                DropList.Items.Add(Opts(i))
            End If
        Next
        AddHandler DropList.SelectedIndexChanged, AddressOf DropDownSelected
        DropList.ID = "field" & fn.ToString
        cell.Controls.Add(DropList)
        ' The "blank" default prefix leaves the drop-down on its first item. There is no required
        ' variant for drop-downs.
        If Page.IsPostBack = False And DefaultValue.ToLower.StartsWith("blank") = False Then
            DropList.SelectedValue = DefaultValue
        End If
    End Sub
   
    ''' <summary>
    ''' Takes the field index from the control ID: "field12" gives Mid from character 6, which is
    ''' "12", then Val gives 12. It stores the trimmed text, or the default when the box was
    ''' emptied.
    ''' </summary>
    Protected Sub InputTextChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim fn As Integer
            Dim Id As String = sender.id
            fn = Val(Mid(Id, 6))
            SurveyFields(fn).Value = sender.text.ToString.Trim
            If SurveyFields(fn).Value = "" And SurveyFields(fn).DefaultValue.Length > 0 Then
                SurveyFields(fn).Value = SurveyFields(fn).DefaultValue
            End If
            ' Case changes apply only to fields typed exactly "Text".
            If SurveyFields(fn).FieldType = "Text" Then
                Select Case SurveyFields(fn).ChangeCase
                    Case "1" 'Upper
                        SurveyFields(fn).Value = SurveyFields(fn).Value.ToUpper
                    Case "2" 'Proper
                        SurveyFields(fn).Value = StrConv(SurveyFields(fn).Value, vbProperCase)
                End Select
            End If
        Catch
            SetErrorText(Err.Description)
        End Try
    End Sub
    '
    ' checkbox change event
    '
    Protected Sub CheckBoxChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim fn As Integer
            Dim Id As String = sender.id
            fn = Val(Mid(Id, 6))
            ' Stores "True" or "False" from the checkbox state. This is the form
            ' ValidateBooleanChecked converts with CBool.
            SurveyFields(fn).Value = sender.checked.ToString
            If SurveyFields(fn).Value = "" And SurveyFields(fn).DefaultValue.Length > 0 Then
                SurveyFields(fn).Value = SurveyFields(fn).DefaultValue
            End If

        Catch
            SetErrorText(Err.Description)
        End Try
    End Sub
    '
    ' Radio option list / other sub-option
    '
    Protected Sub OptionChanged(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim p, fn As Integer
            Dim Id As String
            Dim RadioList As RadioButtonList
            RadioList = TryCast(sender, RadioButtonList)
            If Not RadioList Is Nothing Then
                Id = RadioList.ID
                ' Anything from the first underscore onward is dropped before reading the index,
                ' so an ID such as "field4_x" still maps to field 4.
                p = InStr(Id, "_")
                If p > 0 Then Id = Mid(Id, 1, p - 1)
                fn = Val(Mid(Id, 6))
                ' SelectedIndex is -1 when nothing is chosen, which stores an empty value rather
                ' than a stale selection.
                If RadioList.SelectedIndex >= 0 Then
                    SurveyFields(fn).Value = RadioList.SelectedValue
                Else
                    SurveyFields(fn).Value = ""
                End If
            End If
        Catch
            SetErrorText(Err.Description)
        End Try
    End Sub
    Protected Sub DropDownSelected(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim fn As Integer
            Dim Id As String = sender.id
            fn = Val(Mid(Id, 6))
            ' The drop-down's Text is its selected value, run through the same empty-to-default
            ' and case rules as text boxes.
            SurveyFields(fn).Value = sender.text.ToString.Trim
            If SurveyFields(fn).Value = "" And SurveyFields(fn).DefaultValue.Length > 0 Then
                SurveyFields(fn).Value = SurveyFields(fn).DefaultValue
            End If
            If SurveyFields(fn).FieldType = "Text" Then
                Select Case SurveyFields(fn).ChangeCase
                    Case "1" 'Upper
                        SurveyFields(fn).Value = SurveyFields(fn).Value.ToUpper
                    Case "2" 'Proper
                        SurveyFields(fn).Value = StrConv(SurveyFields(fn).Value, vbProperCase)
                End Select
            End If
        Catch
            SetErrorText(Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' Reads the raw posted value named "field" plus the index, because the date input is rendered
    ''' by client script and not by a server control. It returns the date as day, full month name
    ''' and year, or empty when the value is missing or DateValue cannot parse it.
    ''' </summary>
    Private Function GetInputDate(ByVal FieldNo As Integer) As String
        Try
            GetInputDate = ""
            Dim MyDate As String = Page.Request("field" & FieldNo.ToString)
            Dim InputDate As Date
            If Not MyDate Is Nothing Then
                If MyDate.Length > 0 Then
                    InputDate = DateValue(MyDate)
                    Return InputDate.Day.ToString & " " & MonthName(InputDate.Month, False) & " " & InputDate.Year.ToString
                End If
            End If
        Catch
            Return ""
        End Try
    End Function

    Protected Sub ValidateBooleanChecked(ByVal Src As Object, ByVal args As ServerValidateEventArgs)
        Dim CustomValidator As CustomValidator = TryCast(Src, CustomValidator)
        Dim fn As Integer
        ' Removing the "___validator" suffix turns "field3___validator" into "field3", giving
        ' field 3.
        Dim Id As String = CustomValidator.ID.Replace("___validator", "")
        fn = Val(Mid(Id, 6))
        ' An empty value fails the check. Otherwise CBool decides, so only a value of "True" (as
        ' stored by CheckBoxChanged) passes.
        If SurveyFields(fn).Value = "" Then
            args.IsValid = False
        Else
            args.IsValid = CBool(SurveyFields(fn).Value)
        End If
    End Sub
    '
    ' Get Query string
    '
    Private Function GetQS(ByVal Key As String) As String
        On Error Resume Next
        GetQS = ""
        ' A key missing from a non-empty query string makes ToString fail on Nothing. On Error
        ' Resume Next then keeps the empty result set just before.
        If Request.QueryString.Keys.Count > 0 Then
            GetQS = Request.QueryString(Key).ToString()
            If GetQS Is Nothing Then
                GetQS = ""
            End If
            If GetQS.Length > 0 Then
                ' The value is URL-decoded and then HTML-encoded, so prefilled defaults and the id
                ' reach the page with markup characters escaped.
                GetQS = HttpUtility.UrlDecode(GetQS)
                GetQS = HttpUtility.HtmlEncode(GetQS) ' remove any html 
            End If
        End If
    End Function
    ''' <summary>
    ''' Appends to any earlier message with a space, so several errors in one request are all shown
    ''' on the same label.
    ''' </summary>
    Private Sub SetErrorText(ByVal Text As String)
        On Error Resume Next
        lblError.Visible = True
        If lblError.Text.Length > 0 Then
            lblError.Text &= " "
        End If
        lblError.Text &= Text
    End Sub

    Protected Sub Page_PreInit(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.PreInit
        InitSession()
    End Sub

    ' The connection CheckHash opens stays open for the button handlers and is closed here.
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        If Not MetaSQLite Is Nothing Then MetaSQLite.Close()
        If Not MetaSQLServer Is Nothing Then MetaSQLServer.Close()
    End Sub
End Class
