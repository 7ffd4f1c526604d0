' Defines the abstract base for a CRM connector, plus helpers for reading parameter files.
' ParamFile reads a UTF-8 file of pipe-delimited rows into a table of ParamObj entries keyed by
' lower-cased field name. Derived classes supply every operation, most taking file paths, and the
' base constructor calls their Init first.
Option Strict On

Imports Microsoft.VisualBasic
Imports System

<System.Runtime.InteropServices.ComVisible(False)> _
Public MustInherit Class CRM
	Class ParamFile
		Private Properties As Hashtable
		Private UTF8 As System.Text.UTF8Encoding = New System.Text.UTF8Encoding()

		Public Sub New(ByVal FileName As String)
			Properties = New Hashtable
			Dim SR As System.IO.StreamReader = New System.IO.StreamReader(FileName, UTF8)
			Dim Rows() As String
			Dim Parts() As String
			Dim LineOfData As String = SR.ReadToEnd()

			' Rows are split only on CRLF, so a file with bare LF breaks is read as one row.
			Rows = Split(LineOfData, vbCrLf)


			For Each LineOfData In Rows

				If LineOfData.Length > 0 Then
					' The limit of 4 keeps further pipes in the last part, so "Name|x|=|a|b" gives
					' Value "a|b"; rows with fewer parts are skipped.
					Parts = Split(LineOfData, "|", 4)
					If Parts.Length = 4 Then
						' Columns are field, field data, operator, value; Chr(27) in the value
						' becomes CRLF, and a repeated name overwrites the earlier row.
						Item(Parts(0).ToLower) = New ParamObj(Parts(0), Parts(1), Replace(Parts(3), Chr(27), vbCrLf), Parts(2))
					End If
				End If
			Next

			SR.Close()
		End Sub

		''' <summary>
		''' Like Item, this lower-cases the name, since keys are stored lower-case.
		''' </summary>
		Public Function HasItem(ByVal Name As String) As Boolean
			Return Properties.ContainsKey(Name.ToLower)
		End Function

		Public Function Keys() As System.Collections.ICollection
			Return Properties.Keys
		End Function

		''' <summary>
		''' The getter returns Nothing for an unknown name; the setter adds or replaces under the
		''' lower-cased key.
		''' </summary>
		Default Public Property Item(ByVal Name As String) As ParamObj
			Get
				Name = Name.ToLower
				If Properties.ContainsKey(Name) Then
					Return DirectCast(Properties(Name), ParamObj)
				Else
					Return Nothing
				End If
			End Get
			Set(ByVal Value As ParamObj)
				Name = Name.ToLower
				If Properties.ContainsKey(Name) Then
					Properties(Name) = Value
				Else
					Properties.Add(Name, Value)
				End If
			End Set
		End Property
	End Class

	Class ParamObj
		Public Field As String
		Public FieldData As String
		Public Op As String
		Public Value As String

		Public Sub New()
			Me.Field = ""
			Me.FieldData = ""
			Me.Value = ""
			Me.Op = ""
		End Sub

		''' <summary>
		''' The value comes before the optional operator here, unlike the column order in the file.
		''' </summary>
		Public Sub New(ByVal F As String, ByVal FD As String, ByVal V As String, Optional ByVal O As String = "")
			Me.Field = F
			Me.FieldData = FD
			Me.Value = V
			Me.Op = O
		End Sub

	End Class


	Public MustOverride Sub Init()
	Public MustOverride Function Login(ByVal LoginParams As String) As String
	Public MustOverride Function ListEntities(ByVal ToFile As String) As String
	Public MustOverride Function DescribeEntity(ByVal EntityName As String, ByVal ToFile As String) As String
	Public MustOverride Function Attach(ByVal EntityType As String, ByVal EntityID As String, ByVal FileName As String, ByVal FromFile As String) As String
	Public MustOverride Function Create(ByVal EntityType As String, ByVal FromFile As String) As String
	Public MustOverride Function Update(ByVal EntityType As String, ByVal ID As String, ByVal FromFile As String) As String
	Public MustOverride Function Retrieve(ByVal EntityType As String, ByVal ID As String, ByVal ToFile As String) As String
	Public MustOverride Function QuerySingle(ByVal EntityType As String, ByVal Columns As String, ByVal UseOr As Boolean, ByVal FromFile As String) As String
	Public MustOverride Function QueryMultiple(ByVal EntityType As String, ByVal Columns As String, ByVal UseOr As Boolean, ByVal RowCount As Integer, ByVal FromFile As String, ByVal ToFile As String) As String
	Public MustOverride Function QueryManual(ByVal Query As String, ByVal ToFile As String) As String
	Public MustOverride Function QueryOperatorList() As String
	Public MustOverride Function Status() As String

	''' <summary>
	''' Init runs before the derived class's field initializers and constructor body, so overrides
	''' cannot rely on them.
	''' </summary>
	Public Sub New()
		MyBase.New()
		Init()
	End Sub

	''' <summary>
	''' Gives "Y" for True and "N" for False.
	''' </summary>
	Protected Function BoolToY(ByVal B As Boolean) As String
		If B Then Return "Y" Else Return "N"
	End Function

End Class
