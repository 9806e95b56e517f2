' Describes database objects and the SQL commands built from them. Table holds its columns and
' finds a matching column by name alone or by a full attribute comparison, so two schemas can be
' compared. SqlCommand keeps a list of SQL statements and can take one snapshot of it and later
' restore it.
Imports System
Imports System.Xml
Imports System.Xml.Serialization

Namespace DBInspector.DBEntities

''' <summary>
''' Name, Content and Length are set only through a subclass constructor such as View's.
''' </summary>
Public MustInherit Class BaseTextBasedObject
	Public Name As String
	Public Content As String
	Public Length As Long
End Class

Public Class View
	Inherits BaseTextBasedObject
	Public Order As Integer = 0
	Public Sub New(byVal Name As String, ByVal Content As String, ByVal Length As Long)
		Me.Content = Content
		Me.Name = Name
		Me.Length = Length
	End Sub

End Class

<Serializable()> _
Public Class Table
	''' <summary>
	''' The XML serializer writes each ArrayList item as a Column element.
	''' </summary>
	<XmlElement(GetType(Column))> _
    Public Columns As ArrayList = New ArrayList
    Public DBProvider As DBProviders = DBProviders.none
	Public Owner As String = ""
	''' <summary>
	''' Brackets are added only where missing, and the owner is prefixed only when set. For example,
	''' with _Name "Users" and Owner "dbo", Name(True, True) gives "[dbo].[Users]" and Name(False,
	''' True) gives "[dbo].Users".
	''' </summary>
	Public Property Name(Optional ByVal IncludeSquareBrackets As Boolean = False, Optional ByVal PrefixOwner As Boolean = False) As String
		Get
			Dim S As String = _Name
			If IncludeSquareBrackets Then
				If Not S.StartsWith("[") Then S = "[" & S 
				If Not S.EndsWith("]") Then S = S & "]"
			End If
			If PrefixOwner AndAlso Owner <> "" Then
				Dim O As String = Owner
				If Not O.StartsWith("[") Then O = "[" & O
				If Not O.EndsWith("]") Then O = O & "]"
				S = O & "." & S
			End If
			Return S
		End Get
		Set(ByVal Value As String)
			' The setter ignores both arguments and stores the raw value.
			_Name = Value
		End Set
	End Property
	Private _Name As String
	Public ReadOnly Property FullName(Optional ByVal IncludeSquareBrackets As Boolean = False, Optional ByVal PrefixOwner As Boolean = False) As String
		Get
			Return Name(IncludeSquareBrackets, PrefixOwner)
		End Get
	End Property


	Public Sub New()

	End Sub

	Public Sub New(ByVal Name As String)
		Me.Name(False, False) = Name
	End Sub	
	
	''' <summary>
	''' Returns the first column that agrees with C on every checked attribute. A nullability
	''' difference is ignored if either side is MSAccess. A MaxLength difference counts only when
	''' neither length is -1 and both providers are the same, so 50 on SqlServer against 100 on
	''' MySql still passes. Returns Nothing if no column passes.
	''' </summary>
	Public Function ColumnMatches(ByVal C As Column) As Column
		For Each C1 As Column In Columns
			Dim Passed As Boolean = True

			'-------NAME----------'
			If C1.Name.ToLower <> C.Name.ToLower Then Passed = False

			'------AutoIncrement-------'
			If C1.AutoIncrement <> C.AutoIncrement Then Passed = False

			'------ColumnType----------'
			If C1.SQLColumnType <> C.SQLColumnType Then Passed = False

			'------IsNullable----------'
		    If C1.IsNullable <> C.IsNullable Then If C1.DBProvider <> DBProviders.MSAccess AndAlso C.DBProvider <> DBProviders.MSAccess Then Passed = False

			'------MaxLength-----------'
			If C1.MaxLength <> C.MaxLength Then
				If C1.MaxLength <> -1 And C.MaxLength <> -1 Then
					If C1.DBProvider = C.DBProvider Then Passed = False
				End If
			End If

			' C1's type already had to equal C's, so precision and scale are compared only for
			' decimal pairs.
			If C.SQLColumnType = ColumnTypes.[decimal] Then
				'-----------------Precision---------'
				If C1.Precision <> C.Precision Then Passed = False

				'-----------------------Scale---------------'
				If C1.Scale <> C.Scale Then Passed = False
			End If

			'----------------------HasDefault---------------'
			If C1.HasDefault <> C.HasDefault Then Passed = False

			'---------------------DefaultValue-------------'
			If C1.DefaultValue <> C.DefaultValue Then Passed = False

			If Passed Then Return C1
		Next
		Return Nothing
	End Function
	''' <summary>
	''' Matches on name alone, ignoring case, and returns the first hit.
	''' </summary>
	Public Function GetColumnByName(ByVal C As Column) As Column
		For Each C1 As Column In Columns
			'-------NAME----------'
			If C1.Name.ToLower = C.Name.ToLower Then Return C1
		Next
		Return Nothing
	End Function
	''' <summary>
	''' Unlike GetColumnByName, reads each name through Name(True) before the case-insensitive
	''' comparison.
	''' </summary>
	Public Function ColumnExists(ByVal C As Column) As Column
		For Each C1 As Column In Columns
			'-------NAME----------'
			If C1.Name(True).ToLower = C.Name(True).ToLower Then Return C1
		Next
		Return Nothing
	End Function

End Class

Public Class SqlCommand

	Public HasBeenRun As Boolean = False
	Public IsSelected As Boolean = False

	Public LastError As String = ""
	Public SQL As New ArrayList
	Public Description As String = "" 'A descriptive title
	Public Type As SqlCommandTypes
	Public UserComment As New Text.StringBuilder(ControlChars.CrLf, 100, true)
	Public DescriptionOfCurrentObject As new Text.StringBuilder(ControlChars.CrLf, 100, true)
	Public ObjectName As String = ""
	Public Ignore As Boolean = False
	Public ReplaceTextRuleMsg As new Text.StringBuilder(ControlChars.CrLf, 100, true)


	''' <summary>
	''' Stays Nothing until BackupSql runs, and RestoreOriginalSql does nothing until then.
	''' </summary>
	Private OriginalSQL As ArrayList




	''' <summary>
	''' Each call replaces the previous snapshot with the current SQL list.
	''' </summary>
	Public Sub BackupSql()
		OriginalSQL = New ArrayList
		Dim S As String
		For Each S In Me.SQL
			OriginalSQL.Add(String.Copy(S))
		Next
	End Sub

	''' <summary>
	''' Copies from the snapshot rather than swapping lists, so later edits to SQL leave the
	''' snapshot intact and it can be restored again.
	''' </summary>
	Public Sub RestoreOriginalSql()
		If OriginalSQL Is Nothing Then Exit Sub
		Me.SQL.Clear()
		Dim S As String
		For Each S In OriginalSQL
			Me.SQL.Add(String.Copy(S))
		Next
	End Sub


	Public Sub New(ByVal Type As SqlCommandTypes, ByVal ObjectName As String, ByVal Description As String, Optional ByVal SQL As String = "")
		Me.Type = Type
		Me.ObjectName = ObjectName
		Me.Description = Description
		' An empty SQL argument leaves the statement list empty.
		If SQL <> "" Then
			Me.SQL.Add(Sql)
		End If
	End Sub

	Public Enum SqlCommandTypes
	CreateTable = 0
	UpdateTable = 1
	CreateColumn = 2
	UpdateColumn = 3
	CreatePrimaryKey = 4
	UpdatePrimaryKey = 5
	CreateStoredProcedure = 6
	UpdateStoredProcedure = 7
	CreateView = 8
	UpdateView = 9
	CreateIndex = 10
	UpdateIndex = 11
	CreateFunction = 12
	UpdateFunction = 13
	CreateTrigger = 14
	UpdateTrigger = 15
	MirrorData = 16
	End Enum
End Class


End Namespace
