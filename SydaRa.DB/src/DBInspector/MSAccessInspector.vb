' Supplies the MS Access side of schema inspection and comparison on top of BaseInspector. It
' turns column metadata into Access DDL, loads tables and columns through a BaseDatabase while
' skipping names beginning with "~", loads stored procedures from a DataTable, and compares views
' against a destination inspector. Triggers, stored procedures and functions get empty comparison
' overrides. Generated statements go into SqlCommand objects, and column DDL for both the add and
' alter paths comes from GetDBColumnDescription.
Option Explicit On 
Option Strict On

Imports System.Text.RegularExpressions
Imports SydaRa.Text
Imports SydaRa.DB.DBInspector.DBEntities
Imports SydaRa.DB.DBInspector.DBEntities.SqlCommand

' This class represents the meta data of a Access database.
Namespace DBInspector
	Public Class MSAccessInspector
		Inherits BaseInspector


		Public Overrides ReadOnly Property DBProvider() As DBEntities.DBProviders
			Get
				Return DBEntities.DBProviders.MSAccess
			End Get
		End Property

		''' <summary>
		''' Only an MSAccess database can be passed, so the base class always inspects an Access
		''' source.
		''' </summary>
		Public Sub New(ByVal DB As MSAccess)
            MyBase.New(DB)
		End Sub

		Protected Overrides Sub CompareTriggers( _
		 ByVal DatabaseToCopyInto As BaseInspector)
			' MS Access does not have triggers...
		End Sub

		Protected Overrides Sub CompareStoredProcedures(ByVal DatabaseToCopyInto As BaseInspector)
			' MS Access handles queries, not stored procedures...
		End Sub
        Protected Overrides Sub CompareFunctions(ByVal DatabaseToCopyInto As BaseInspector)
            ' MS Access does not support Functions.
        End Sub

		''' <summary>
		''' Adds one ALTER TABLE ... ADD COLUMN statement to SqlCmd; if GetDBColumnDescription
		''' throws, for example on an unsupported type, the message goes into UserComment and no SQL
		''' is added.
		''' </summary>
		Public Overrides Sub GenerateCreateColumnSQL( _
		 ByVal SqlCmd As SqlCommand, ByVal T As Table, ByVal C As Column)
			Try
				Dim ColumnDescription As String

				Dim text As String = ""
				ColumnDescription = GetDBColumnDescription(C)

				SqlCmd.SQL.Add("ALTER TABLE " & T.FullName(True, False) & _
				 " ADD COLUMN " & ColumnDescription & ";")
			Catch Ex As Exception
				SqlCmd.UserComment.Append(Ex.Message)
			End Try
		End Sub

		''' <summary>
		''' Only SourceCol is read, so the existing column is redefined to the source definition;
		''' DestCol has no effect on the statement.
		''' </summary>
		Public Overrides Sub GenerateAlterColumnSQL(ByVal SqlCmd As SqlCommand, ByVal T As Table, ByVal SourceCol As Column, ByVal DestCol As Column)
			Dim ColumnDescription As String

			Try
				ColumnDescription = GetDBColumnDescription(SourceCol)

				SqlCmd.SQL.Add("ALTER TABLE " & T.FullName(True, False) & _
					" ALTER COLUMN " & ColumnDescription & ";")
			Catch Ex As Exception
				SqlCmd.UserComment.Append(Ex.Message)
			End Try
		End Sub

		' does not include column properties such as default values, etc.
		Public Overrides Function GetDBColumnDescription(ByVal C As Column) As String
			Dim ColumnType As String = ""
			Dim ColumnTypeParam As String = ""
			Dim text As String = ""
            Dim MSAccessColumnTypes As MSAccessColumnTypes

			Try
                ' If the conversion throws, the type is traced and an empty description is
                ' returned instead of an exception.
                MSAccessColumnTypes = CType(C.SqlColumnType, MSAccessColumnTypes)
			Catch Exc As Exception
				System.Diagnostics.Trace.WriteLine("The column type " _
				 & C.SqlColumnType.ToString & _
				 " could not be mapped")
				Return ""
			End Try

			' Maps each supported type code to an Access DDL type name; only DBTYPE_WVARCHAR takes
			' a length, so MaxLength 50 gives TEXT(50). Any other type throws, and the Generate
			' methods turn that into a UserComment.
			Select Case MSAccessColumnTypes
                Case DBEntities.MSAccessColumnTypes.DBTYPE_WLONGVARCHAR
					ColumnType = "MEMO"
                Case DBEntities.MSAccessColumnTypes.DBTYPE_WVARCHAR
					ColumnType = "TEXT"
					ColumnTypeParam = "(" & C.MaxLength & ")"
                Case DBEntities.MSAccessColumnTypes.DBTYPE_DATE
					ColumnType = "DATETIME"
                Case DBEntities.MSAccessColumnTypes.DBTYPE_BOOL
					ColumnType = "BIT"
                Case DBEntities.MSAccessColumnTypes.DBTYPE_UI1
					ColumnType = "BYTE"
                Case DBEntities.MSAccessColumnTypes.DBTYPE_R4
					ColumnType = "SINGLE"
                Case DBEntities.MSAccessColumnTypes.DBTYPE_I2
					ColumnType = "SMALLINT"
                Case DBEntities.MSAccessColumnTypes.DBTYPE_I4
					ColumnType = "INT"
                Case DBEntities.MSAccessColumnTypes.DBTYPE_NUMERIC
					ColumnType = "DECIMAL"
                Case DBEntities.MSAccessColumnTypes.DBTYPE_R8
					ColumnType = "DOUBLE"
                Case DBEntities.MSAccessColumnTypes.DBTYPE_LONGVARBINARY
					ColumnType = "LONGBINARY"
                Case DBEntities.MSAccessColumnTypes.DBTYPE_CY
					ColumnType = "MONEY"
				Case Else

					Throw New Exception("Column " & C.Name(True) & _
					 " has an unsupported data type '" & _
					 C.SqlColumnType.ToString & "'")
			End Select

			Try
				' Every part ends with a space, so a non-nullable DBTYPE_I4 column yields the name
				' followed by " INT NOT NULL ", with a trailing space.
				text = C.Name(True) & " " & ColumnType.ToUpper & ColumnTypeParam & " "
			Catch Ex As Exception
				System.Diagnostics.Trace.WriteLine(Ex.Message, "error")
				Return ""
			End Try

			' AutoIncrement wins over IsNullable: an auto-increment column is always written as
			' IDENTITY NOT NULL, whatever its nullability.
			If C.AutoIncrement Then
				text = text & "IDENTITY NOT NULL "
			Else
				If C.IsNullable Then
					text = text & "NULL "
				Else
					text = text & "NOT NULL "
				End If
			End If

			Return text
		End Function

        Public Overrides Sub LoadTable(ByVal DB As BaseDatabase, ByVal TableName As String, ByVal OwnerName As String)
			If Not TableName.StartsWith("~") Then
				' MS Access keeps temp tables beginning with ~
				Dim tbl As New Table(TableName)
				tbl.Owner = OwnerName
				' Columns are loaded before the table is added, so Tables only ever holds tables
				' whose columns have been read.
				LoadColumns(DB, tbl)
				Me.Tables.Add(tbl)
			Else
				System.Diagnostics.Trace.WriteLine("Ignoring temporary table " & TableName)
			End If
		End Sub


		Protected Overrides Sub LoadColumns(ByVal DB As BaseDatabase, ByRef Table As Table)
			System.Diagnostics.Trace.WriteLine("Checking " & Table.FullName(False, False) & "...", "info")

			' The table name is passed unquoted and without owner prefix, with the owner as a
			' separate argument and an empty third argument.
			Table.Columns.AddRange(DB.db_GetColumns(Table.FullName(False, False), Table.Owner, ""))
		End Sub

		Protected Overrides Sub CompareViews(ByVal DatabaseToCopyInto As BaseInspector)
			Dim MyView As View
			Dim DestView As View
			Dim sDescription As String
			Dim ContentMod As Boolean
			Dim ViewFound As Boolean
			Dim Cmd As SqlCommand
			Dim SqlDef As String

			' Each source view is matched by name against the destination views; a name match ends
			' the inner search, and AbortRequested is checked on every comparison.
			For Each MyView In Me.Views
				ContentMod = False
				ViewFound = False
				sDescription = ""

				For Each DestView In DatabaseToCopyInto.Views
					If AbortRequested Then Exit Sub

					If MyView.Name = DestView.Name Then
						ViewFound = True
						sDescription = DestView.Content
						' compare view source code, if they differ then update the destination 
						' database view:
												
						If (MyView.Length <> DestView.Length) OrElse MyView.Content <> DestView.Content Then
							ContentMod = True
						End If
						Exit For
					End If
				Next

				SqlDef = ""

                ' Only an existing, changed view whose text contains CREATE VIEW is rewritten,
                ' case-insensitively, so "create  view V1 AS ..." becomes "ALTER VIEW V1 AS ...";
                ' a new view keeps its CREATE text as is.
                If ViewFound And ContentMod And System.Text.RegularExpressions.Regex.IsMatch(MyView.Content, _
                  "[.]*create[\s]+view[.]*", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
                    SqlDef = System.Text.RegularExpressions.Regex.Replace(MyView.Content, "create[\s]+view", "ALTER VIEW", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                Else
                    SqlDef = MyView.Content
                End If

				Cmd = Nothing

				' Cmd stays Nothing for a view that exists unchanged, so nothing is queued for it.
				If ViewFound Then
					If ContentMod Then
						' MS Access is weird, it does accept an ALTER VIEW
						' statement, but it doesn't let you run it from 
						' several data providers that otherwise can run other
						' non-standard sql commands...
						Cmd = New SqlCommand(SqlCommandTypes.UpdateView, MyView.Name, "Update view " & MyView.Name, SqlDef)
						Cmd.UserComment.Append("Not all MS Access sql engines support the ALTER VIEW command. This object may need to be updated manually")
					End If
				Else
					Cmd = New SqlCommand(SqlCommandTypes.CreateView, MyView.Name, "Create view " & MyView.Name, SqlDef)
				End If

				' only add db sql command if needed...
				If Not Cmd Is Nothing Then
					' sDescription holds the destination view's text, so it is empty for a view
					' being created.
					Cmd.DescriptionOfCurrentObject.Append(sDescription)

					' check for dependencies:
					Dim SqlBuffer As New StringBuilder("" & vbCrLf & " - ", 100, True)
					Dim ViewMatches As System.Text.RegularExpressions.MatchCollection

					For Each DestView In Me.Views
						If AbortRequested Then Exit Sub

						If Not (DestView Is MyView) Then
							' Another view counts as a dependency when its name appears after a
							' space, "[" or "." and before a space, "]" or non-word character; the
							' appended space lets a name at the very end of the text match, as in
							' "FROM [Orders]".
							ViewMatches = Regex.Matches(MyView.Content & " ", "[ \[\.]+" & Regex.Escape(DestView.Name) & "[ \]\W]+", RegexOptions.IgnoreCase Or RegexOptions.Multiline)
							If ViewMatches.Count > 0 Then SqlBuffer.Append(DestView.Name)
						End If
					Next

					If SqlBuffer.Length > 0 Then
						Cmd.UserComment.Append("This view appears to be dependent on the following objects, which may need to be executed first: " & vbCrLf & " - " & SqlBuffer.ToString)
					End If
					' Commands are queued on the destination inspector, not on this one.
					DatabaseToCopyInto.PendingSql.Add(Cmd)
				End If
			Next
		End Sub

		Protected Overrides Sub LoadStoredProcedures(ByVal DB As BaseDatabase)
			System.Diagnostics.Trace.WriteLine("Checking stored procedures...", "info")
			' Loaded procedures are not compared here, because CompareStoredProcedures is empty.
			Dim dt As DataTable = DB.db_GetStoredProcedures(True)

			Dim row As DataRow
			Dim proc As StoredProcedure

			For Each row In dt.Rows
				If Me.AbortRequested Then Exit Sub

				' Each row must supply name, text and length values that convert to String, String
				' and Long; an abort part way through leaves the list partly filled.
				proc = New StoredProcedure(CType(row("name"), String), CType(row("text"), String), CType(row("length"), Long))

				System.Diagnostics.Trace.WriteLine(proc.Name)

				Me.StoredProcedures.Add(proc)
			Next

		End Sub
	End Class

End Namespace
