' Builds an XML-like text by appending tagged values, and reads values back by scanning a string
' for the next matching open and close tag pair. Writing goes through Append, AppendPassword,
' AppendXML and the section methods into one shared StringBuilder, with tab indentation taken from
' the nesting level, and GetXML returns the collected text. Reading starts by assigning the XML
' property, which resets the cursor. Each Extract call searches forward from that cursor, so
' elements must be extracted in the order they appear. Extract converts the text to the type
' already held by the caller's variable, undoing the escaping and hex encoding that Append
' applies.
Option Explicit On
Imports System.Text

Public Class clsXML

    ''' <summary>
    ''' One-based position in the lowered string where the next Extract search starts; it moves past
    ''' each closing tag that is found.
    ''' </summary>
    Private XMLPointer As Integer = 1
    ''' <summary>
    ''' Tags are searched for in this lower-case copy, while values are cut out of XMLString at the
    ''' same positions, so tag names match regardless of case and values keep their case.
    ''' </summary>
    Private XMLLower As String = ""
    Private XMLLoweredLength As Integer = 0
    Private XMLLowered As Boolean = False
    Private XMLOutput As New System.Text.StringBuilder
    Private XMLOutputInited As Boolean = False
    Private XMLLevel As Integer = 0
    Private XMLString As String = ""
    ''' <summary>
    ''' Stored lowered as "&lt;name&gt;"; XMLExtractUntilPOS caches where it sits, and 0 means it
    ''' has not been looked up yet.
    ''' </summary>
    Private XMLExtractUntil As String = ""
    Private XMLExtractUntilPOS As Integer = 0
    ''' <summary>
    ''' Indentation is only written while this equals a line feed.
    ''' </summary>
    Private XMLTerminator As String = ControlChars.Lf

    Public Property LineTerminator() As String
        Get
            Return XMLTerminator
        End Get
        Set(ByVal Value As String)
            XMLTerminator = Value
        End Set
    End Property

    Public Property XML() As String
        Get
            Return (XMLString)
        End Get
        Set(ByVal Value As String)
            If Value.Length <> 0 Then
                XMLString = Value
                ' Tabs and line feeds in values survive because Append writes them as "#x9;" and
                ' "#xA;" escapes; carriage returns are not stripped here.
                XMLString = Replace(XMLString, Chr(9), "") 'Tab
                XMLString = Replace(XMLString, Chr(10), "") 'Line feed
                XMLString = Trim(XMLString)
            Else
                XMLString = ""
            End If
            ' Clearing these makes the next Extract lower the new text again and search it from
            ' the beginning.
            XMLLowered = False
            XMLLower = vbNullString
            XMLLevel = 0 'Reset the level
            XMLPointer = 1 'Reset pointer
            XMLExtractUntilPOS = 0 'The limit tag is looked up again in the new string
        End Set
    End Property

    Public Function GetXML() As String
        On Error Resume Next
        Return (XMLOutput.ToString)
    End Function

    Public Property ExtractUntil() As String
        Get
            Return (XMLExtractUntil)
        End Get
        Set(ByVal Value As String)
            If Value.Length > 0 Then
                XMLExtractUntil = "<" + LCase(Value) + ">"
            Else
                XMLExtractUntil = ""
            End If
            XMLExtractUntilPOS = 0
        End Set
    End Property

    ''' <summary>
    ''' Returns True and sets Var when the next "&lt;Element&gt;...&lt;/Element&gt;" pair is found.
    ''' Example: for "&lt;a&gt;1&lt;/a&gt;&lt;b&gt;x&lt;/b&gt;" with the cursor at 1 and Element
    ''' "b", StartPos is 9 and EndPos is 13, so Result = Mid(XMLString, 12, 1) = "x" and the cursor
    ''' becomes 17. On a miss, Var gets an empty value of its type and the result is False.
    ''' </summary>
    Public Function Extract(ByRef Var As Object, ByVal Element As String, Optional ByVal IsXML As Boolean = False, Optional ByVal IsPassword As Boolean = False) As Boolean
        Dim StartPos, EndPos As Integer
        Dim Result As String
        Dim OK As Boolean
        On Error GoTo L0
        If XMLLowered = False Then 'Don't keep lowering XML string
            XMLLower = XMLString.ToLower()
            XMLLoweredLength = XMLLower.Length
            XMLLowered = True
        End If
        If XMLExtractUntil.Length > 0 And XMLExtractUntilPOS = 0 Then
            XMLExtractUntilPOS = InStr(1, XMLLower, XMLExtractUntil)
            ' If the limit tag is absent, the whole string is searched; the limit stays for the next
            ' XML value.
            If XMLExtractUntilPOS = 0 Then
                XMLExtractUntilPOS = XMLLoweredLength + 1
            End If
        End If
        ' An empty string also ends here, because a pointer of 1 is not below a length of 0.
        If XMLPointer >= XMLLoweredLength Then
            Var = NullVar(Var)
            Return False
        End If

        'Get start
        Element = LCase(Element)
        ' This is a literal search, so a start tag with attributes or extra spaces is not found.
        StartPos = InStr(XMLPointer, XMLLower, "<" + Element + ">")
        ' A start tag past the limit tag counts as not found, and the cursor stays where it was.
        If XMLExtractUntilPOS > 0 And StartPos > XMLExtractUntilPOS Then
            StartPos = 0
        End If
        If StartPos > 0 Then
            'Get end
            EndPos = InStr(StartPos + 1, XMLLower, "</" & Element & ">")
            If EndPos > 0 Then
                Result = Mid(XMLString, StartPos + Len(Element) + 2, EndPos - (StartPos + Len(Element) + 2))
                ' The cursor moves only on success, so a missing element does not skip the
                ' elements after it.
                XMLPointer = EndPos + Len(Element) + 3
                OK = True
            Else
                Var = NullVar(Var)
                Return False
            End If
        Else
            Var = NullVar(Var)
            Return False
        End If
        If IsPassword Then
            ' The "enc:" prefix is the marker that AppendPassword writes in front of encrypted
            ' text.
            If Mid(Result, 1, 4) = "enc:" Then
                Var = DecryptString(Mid(Result, 5))
            Else
                Var = XPVar(Var, Result)
            End If
        Else
            If Not IsXML Then
                Var = XPVar(Var, Result)
            Else
                ' IsXML returns the inner text raw, with no unescaping, so it can be assigned to
                ' another instance's XML property.
                Var = Result
            End If
        End If
        Return OK
' Runtime errors arrive here with Var unchanged.
L0:     SystemError("XML.Extract")
        Return False
    End Function

    ''' <summary>
    ''' The conversion is chosen by the VarType of Var's current value, so the caller must
    ''' initialise Var with a value of the wanted type.
    ''' </summary>
    Private Function XPVar(ByRef Var As Object, ByVal Data As String) As Object
        Dim XPDecoded As String
        On Error GoTo L0
        Select Case VarType(Var)
            Case VariantType.String
                XPDecoded = UDecode(Data)
                ' The "&" and "#" checks skip the replace passes when the text has no escapes.
                If InStr(1, XPDecoded, "&") > 0 Then
                    XPDecoded = Replace(XPDecoded, "&amp;", "&")
                    XPDecoded = Replace(XPDecoded, "&apos;", "'")
                    XPDecoded = Replace(XPDecoded, "&quot;", Chr(34))
                    XPDecoded = Replace(XPDecoded, "&lt;", "<")
                    XPDecoded = Replace(XPDecoded, "&gt;", ">")
                End If
                If InStr(1, XPDecoded, "#") > 0 Then
                    XPDecoded = Replace(XPDecoded, "#xD;", Chr(13))
                    XPDecoded = Replace(XPDecoded, "#xA;", Chr(10))
                    XPDecoded = Replace(XPDecoded, "#x9;", Chr(9))
                    Return (Replace(XPDecoded, "#1A;", Chr(26)))
                End If
            Case VariantType.Integer
                Return (CInt(Data))
            Case VariantType.Long
                Return (CLng(Data))
            Case VariantType.Single
                Return (CSng(Data))
            Case VariantType.Double
                Return (CDbl(Data))
            Case VariantType.Date
                ' A space means both a date and a time are present, as in the "yyyy-MM-dd
                ' HH:mm:ss" form written by Append; the time of day is added to the date.
                If InStr(1, Data, " ") > 0 Then
                    Return (DateValue(Data).Add(TimeValue(Data).TimeOfDay))
                Else
                    Return (DateValue(Data))
                End If
            Case VariantType.Boolean
                ' CBool("-1") gives True, matching the -1 that Append writes for True.
                Return (CBool(Data))
            ' Other types get entity and control-character unescaping but no hex decoding.
            Case Else
                XPDecoded = Data
                XPDecoded = Replace(XPDecoded, "&amp;", "&")
                XPDecoded = Replace(XPDecoded, "&apos;", "'")
                XPDecoded = Replace(XPDecoded, "&quot;", Chr(34))
                XPDecoded = Replace(XPDecoded, "&lt;", "<")
                XPDecoded = Replace(XPDecoded, "&gt;", ">")
                XPDecoded = Replace(XPDecoded, "#xD;", Chr(13))
                XPDecoded = Replace(XPDecoded, "#xA;", Chr(10))
                Return (Replace(XPDecoded, "#x9;", Chr(9)))
        End Select
        Return XPDecoded
' Re-raises the error so that Extract's handler reports it.
L0:     Err.Raise(Err.Number, , Err.Description)
    End Function

    ''' <summary>
    ''' Gives the value Extract assigns when an element is missing: "" for strings and unknown
    ''' types, 0 for numbers, DateTime.MinValue for dates and False for booleans.
    ''' </summary>
    Private Function NullVar(ByRef Var As Object) As Object
        Select Case VarType(Var)
            Case VariantType.String
                Return ("")
            Case VariantType.Integer, VariantType.Single, VariantType.Double, VariantType.Currency, VariantType.Long
                Return (0)
            Case VariantType.Date
                Return System.DateTime.MinValue
            Case VariantType.Boolean
                Return (False)
            Case Else
                Return ("")
        End Select
    End Function

    ''' <summary>
    ''' Empty strings, zero Integer, Long and Currency values, and False are not written at all.
    ''' Extract then finds them missing and NullVar gives back the same "", 0 or False. Single and
    ''' Double values are written even when zero.
    ''' </summary>
    Public Sub Append(ByVal Data As Object, ByVal Name As String)
        On Error GoTo L0
        Select Case VarType(Data)
            Case VariantType.String
                If CType(Data, String).Length Then
                    ' "&" is escaped first so the ampersands added by the later replacements are
                    ' not escaped a second time.
                    Data = Replace(CType(Data, String), "&", "&amp;")
                    Data = Replace(CType(Data, String), "'", "&apos;")
                    Data = Replace(CType(Data, String), Chr(34), "&quot;")
                    Data = Replace(CType(Data, String), "<", "&lt;")
                    Data = Replace(CType(Data, String), ">", "&gt;")
                    Data = Replace(CType(Data, String), Chr(9), "#x9;")
                    Data = Replace(CType(Data, String), Chr(13), "#xD;")
                    Data = Replace(CType(Data, String), Chr(10), "#xA;")
                    Data = Replace(CType(Data, String), Chr(26), "#1A;")
                    ' Hex encoding runs last on the escaped text, and XPVar undoes it first before
                    ' unescaping.
                    Data = UEncode(CType(Data, String))
                Else
                    Exit Sub
                End If
            Case VariantType.Date
                Data = Format(Data, "yyyy-MM-dd HH:mm:ss")
            Case VariantType.Integer, VariantType.Currency, VariantType.Long
                If Data = 0 Then
                    Exit Sub
                End If
            Case VariantType.Boolean
                If Data = True Then
                    ' True is written as -1, which CBool reads back as True.
                    Data = -1
                Else
                    Exit Sub
                End If
        End Select
        XMLOutput.Append(XMLIndent() + "<" + Name + ">" + CType(Data, String) + "</" + Name + ">" + XMLTerminator)
        Exit Sub
L0:     SystemError("XML.Append")
    End Sub

    Public Sub AppendPassword(ByVal Data As String, ByVal Name As String)
        On Error GoTo L0
        ' Empty passwords are not written.
        If Len(Data) > 0 Then
            XMLOutput.Append(XMLIndent() + "<" + Name + ">enc:" + EncryptString(Data) + "</" + Name + ">" + XMLTerminator)
        End If
        Exit Sub
L0:     SystemError("XML.AppendPassword")
    End Sub

    ''' <summary>
    ''' Copies an existing fragment line by line. Trimming drops its old indentation and any
    ''' carriage return left after splitting on line feeds, and blank lines are skipped. Each line
    ''' is indented at the current level, optionally inside a named section.
    ''' </summary>
    Public Sub AppendXML(ByRef XML As String, Optional ByVal SectionName As String = "")
        Dim XMLLine() As String
        Dim Test As String
        Dim I As Long
        On Error GoTo L0
        If Len(XML) > 0 Then
            If Len(SectionName) > 0 Then
                XMLSectionStart(SectionName)
            End If
            XMLLine = Split(XML, vbLf)
            For I = 0 To UBound(XMLLine)
                Test = Trim(XMLLine(CInt(I)))
                If Len(Test) > 0 Then
                    XMLOutput.Append(XMLIndent() + Test + XMLTerminator)
                End If
            Next
            If Len(SectionName) > 0 Then
                XMLSectionEnd(SectionName)
            End If
        End If
        Exit Sub
L0:     SystemError("XML.AppendXML")
    End Sub

    Public Sub XMLAddHeader()
        ' Appends at the current end of the output, so it belongs before any other content.
        XMLOutput.Append("<?xml version=""1.0"" encoding=""UTF-8"" ?>" + XMLTerminator)
    End Sub

    ''' <summary>
    ''' Starts a new output buffer the first time it runs; later calls keep what has been written.
    ''' </summary>
    Private Sub XMLInit()
        On Error GoTo L0
        If XMLOutputInited = False Then
            XMLOutput = New StringBuilder
            XMLOutputInited = True
        End If
        Exit Sub
L0:     SystemError("XMLInit")
    End Sub

    Private Function XMLIndent() As String
        Dim Result As String
        ' One tab per level, e.g. level 2 gives two tabs; with any other terminator nothing is
        ' indented.
        If XMLLevel > 0 And XMLTerminator = vbLf Then
            Result = StrDup(XMLLevel, Chr(9))
        Else
            Result = ""
        End If
        Return (Result)
    End Function

    Public Sub XMLSectionStart(ByVal Name As String)
        ' Assumes XMLSectionEnd is called
        On Error GoTo L0
        XMLOutput.Append(XMLIndent() + "<" + Name + ">" + XMLTerminator)
        ' The level goes up after the open tag is written, so the tag sits at the outer level and
        ' its children sit one level deeper.
        XMLLevel = XMLLevel + 1
        Exit Sub
L0:     SystemError("XMLSectionStart")
    End Sub

    Public Sub XMLSectionEnd(ByVal Name As String)
        On Error GoTo L0
        ' The level goes down before the close tag is written so it lines up with its open tag; it
        ' never goes below 0.
        If XMLLevel > 0 Then
            XMLLevel = XMLLevel - 1
        End If
        XMLOutput.Append(XMLIndent() + "</" + Name + ">" + XMLTerminator)
        Exit Sub
L0:     SystemError("XMLSectionEnd")
    End Sub

    ''' <summary>
    ''' If any character code is above 255, the whole string becomes character 2 followed by four
    ''' hex digits per character, e.g. "a€" becomes character 2 plus "006120AC"; otherwise the text
    ''' is returned unchanged.
    ''' </summary>
    Private Function UEncode(ByVal Text As String) As String
        On Error Resume Next
        Dim I As Integer
        Dim Ch As Integer
        Dim ChHex As String
        Dim Result As String
        Dim Unicode As Boolean
        Dim SB As System.Text.StringBuilder
        For I = 1 To Len(Text)
            Ch = AscW(Mid(Text, I, 1))
            If Ch > 255 Or Ch < 0 Then
                Unicode = True
                Exit For
            End If
        Next
        If Unicode Then
            SB = New System.Text.StringBuilder
            For I = 1 To Len(Text)
                Ch = AscW(Mid(Text, I, 1))
                ' Left-pads the hex code to four digits, so every character takes exactly four
                ' places.
                ChHex = "0000" & Hex(Ch)
                ChHex = Right(ChHex, 4)
                SB.Append(ChHex)
            Next
            Result = Chr(2) + SB.ToString
        Else
            Result = Text
        End If
        Return (Result)
    End Function

    ''' <summary>
    ''' Undoes UEncode: a leading character with code 2 means the rest is read in groups of four hex
    ''' digits, e.g. "006120AC" gives "a€". Groups that decode to 0 are dropped, and text without
    ''' the marker is returned unchanged.
    ''' </summary>
    Private Function UDecode(ByVal Text As String) As String
        On Error Resume Next
        Dim I, Ch As Integer
        Dim ChStr, Result As String
        If Len(Text) > 0 Then
            If Asc(Mid(Text, 1, 1)) = 2 Then
                Dim SB As New System.Text.StringBuilder
                For I = 2 To Len(Text) Step 4
                    ChStr = Mid(Text, I, 4)
                    Ch = CInt(Val("&h" & ChStr))
                    If Ch Then
                        SB.Append(ChrW(Ch))
                    End If
                Next
                Result = SB.ToString
            Else
                Result = Text
            End If
        Else
            Result = Text
        End If
        Return (Result)
    End Function

    Private Function DecryptString(ByVal value As String) As String

        Return ("")
    End Function

    Private Function EncryptString(ByVal value As String) As String

        Return ("")
    End Function

    Private Sub SystemError(ByVal FromProc As String)

    End Sub

End Class
