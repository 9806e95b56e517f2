' Inspects a MySQL database by loading its table and stored procedure lists, comparing views with
' another inspector, and writing ADD COLUMN and ALTER COLUMN statements. View comparison queues
' create or update commands in the other inspector's PendingSql. Views match by exact name and
' count as changed when their Length or case-sensitive Content differs, with no case or keyword
' normalisation. Column types are converted to MSAccessColumnTypes members and mapped to a keyword
' each. GetDBColumnDescription throws for unmapped members, and the generator methods catch that
' error and record it as a user note.
Option Explicit On
Option Strict On
Imports VB = Microsoft.VisualBasic
Imports System.Xml.XPath
Imports SydaRa.DB.DBInspector.DBEntities
Imports System.Text.RegularExpressions

Namespace DBInspector

    ''' <summary>
    ''' Implementation of table detection, creation and modification for MySQL database
    ''' </summary>
    Public Class MySqlInspector
        Inherits BaseInspector

        ''' <summary>
        ''' identify the db provider that this class inspects
        ''' </summary>
        Public Overrides ReadOnly Property DBProvider() As DBProviders
            Get
                Return DBProviders.MySql
            End Get
        End Property


        Public Sub New(ByVal DB As MySql)
            MyBase.New(DB)
        End Sub

#Region " Object comparers "

        Protected Overrides Sub CompareTriggers(ByVal DatabaseToCopyInto As BaseInspector)

        End Sub

        Protected Overrides Sub CompareStoredProcedures(ByVal DatabaseToCopyInto As BaseInspector)

        End Sub

        Protected Overrides Sub CompareFunctions(ByVal DatabaseToCopyInto As BaseInspector)

        End Sub

        Protected Overrides Sub CompareViews(ByVal DatabaseToCopyInto As BaseInspector)

            Dim SourceView, DestinationView, DestView As View

            Dim ViewFound As Boolean
            Dim ViewNeedsToBeUpdated As Boolean

            Dim DBObjectDescription As String

            For Each SourceView In Views

                ViewFound = False
                ViewNeedsToBeUpdated = False
                DBObjectDescription = ""

                For Each DestinationView In DatabaseToCopyInto.Views
                    ' The first destination view with an equal name is used, and the loop exits
                    ' once it has been examined.
                    If SourceView.Name = DestinationView.Name Then
                        ViewFound = True
                        DBObjectDescription = DestinationView.Content
                        ' Length and Content are both compared exactly, so a difference only in
                        ' letter case or whitespace counts as a change.
                        If SourceView.Length <> DestinationView.Length OrElse SourceView.Content <> DestinationView.Content Then
                            ViewNeedsToBeUpdated = True
                        End If
                        Exit For
                    End If
                Next

                Dim NewSql As String = ""

                ' issue an ALTER VIEW command instead of an explicit DROP-CREATE for views
                If ViewFound And ViewNeedsToBeUpdated And SourceView.Content.ToLower.StartsWith("create") Then
                    ' Substring(6) drops the six letters of 'create' whatever their case, so
                    ' 'CREATE VIEW v AS ...' becomes 'ALTER ' followed by ' VIEW v AS ...'. New
                    ' views keep their text unchanged.
                    NewSql = "ALTER " & SourceView.Content.Substring(6)
                Else
                    NewSql = SourceView.Content
                End If

                Dim SqlCmd As SqlCommand = Nothing

                If ViewFound Then
                    If ViewNeedsToBeUpdated Then
                        SqlCmd = New SqlCommand(SqlCommand.SqlCommandTypes.UpdateView, SourceView.Name, "Update view " & SourceView.Name, NewSql)
                        ' This note is attached to every update command.
                        SqlCmd.UserComment.Append("Not all MS Access sql engines support the ALTER VIEW command. This object may need to be updated manually")
                    End If
                Else
                    SqlCmd = New SqlCommand(SqlCommand.SqlCommandTypes.CreateView, SourceView.Name, "Create view " & SourceView.Name, NewSql)
                End If

                If SqlCmd IsNot Nothing Then
                    SqlCmd.DescriptionOfCurrentObject.Append(DBObjectDescription)
                    Dim AppendedLines As New Text.StringBuilder("" & ControlChars.NewLine & " - ", 100, True)
                    For Each DestView In Views
                        If DestView IsNot SourceView Then
                            ' A space is appended so that a name at the end of the text still
                            ' matches. The name must be preceded by a space, '[' or '.', and
                            ' followed by a space, ']' or a non-word character.
                            Dim m As MatchCollection = System.Text.RegularExpressions.Regex.Matches(SourceView.Content & " ", "[ \[\.]+" & Regex.Escape(DestView.Name) & "[ \]\W]+", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                            If m.Count > 0 Then AppendedLines.Append(DestView.Name)
                        End If
                    Next
                    If AppendedLines.Length() > 0 Then
                        SqlCmd.UserComment.Append("This view appears to be dependent on the following objects, which may need to be executed first: " & ControlChars.NewLine & " - " & AppendedLines.ToString)
                    End If
                    DatabaseToCopyInto.PendingSql.Add(SqlCmd)
                End If

            Next

        End Sub

#End Region

#Region " SQL Generators "

        ''' <summary>
        ''' generate an SQL create statement for the specified column
        ''' </summary>
        Public Overrides Sub GenerateCreateColumnSQL(ByVal SqlCmd As SqlCommand, ByVal T As Table, ByVal C As Column)

            Try

                Dim d As String = ""
                Dim ColumnDescription As String = GetDBColumnDescription(C)

                ' No DEFAULT clause is emitted; a DBTYPE_I4 column Qty gives ALTER TABLE <table>
                ' ADD COLUMN Qty INT NOT NULL ;
                SqlCmd.SQL.Add("ALTER TABLE " & T.Name(True, True) & " ADD COLUMN " & ColumnDescription & ";")

            Catch ex As Exception
                ' Exceptions from GetDBColumnDescription, including the one for unsupported types,
                ' end up here as a user note instead of propagating.
                SqlCmd.UserComment.Append(ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' generate an SQL statement for the modification of a column
        ''' </summary>
        Public Overrides Sub GenerateAlterColumnSQL(ByVal SqlCmd As SqlCommand, ByVal T As Table, ByVal SourceCol As Column, ByVal DestCol As Column)

            Try

                Dim ColumnDescription As String = GetDBColumnDescription(SourceCol)

                ' Only the column definition is restated, and defaults on either column are not
                ' touched here.
                SqlCmd.SQL.Add("ALTER TABLE " & T.Name(True, True) & " ALTER COLUMN " & ColumnDescription & ";")

            Catch ex As Exception
                SqlCmd.UserComment.Append(ex.Message)
            End Try

        End Sub


        ''' <summary>
        ''' convert a column definition into a sql column description
        ''' </summary>
        Overrides Function GetDBColumnDescription(ByVal C As Column) As String

            Dim ColumnDescription As String = ""
            Dim ParenthesisDetails As String = ""

            Dim DBColumnTypeDescription As String
            Dim MSAccessColumnType As MSAccessColumnTypes

            Try
                ' The conversion works on the enum's underlying value, so the column type becomes
                ' the MSAccessColumnTypes member with the same number. A failure is traced and
                ' yields an empty description.
                MSAccessColumnType = CType(C.SQLColumnType, MSAccessColumnTypes)
            Catch
                Trace.WriteLine("The column type " & C.SQLColumnType.ToString & " could not be mapped")
                Return ""
            End Try

            Select Case MSAccessColumnType

                Case MSAccessColumnTypes.DBTYPE_WLONGVARCHAR
                    ColumnDescription = "MEMO"

                Case MSAccessColumnTypes.DBTYPE_WVARCHAR
                    ColumnDescription = "TEXT"
                    ' Only this text type carries a length, so MaxLength 255 gives TEXT(255);
                    ' DECIMAL is emitted without precision or scale.
                    ParenthesisDetails = "(" & CType(C.MaxLength, String) & ")"

                Case MSAccessColumnTypes.DBTYPE_DATE
                    ColumnDescription = "DATETIME"

                Case MSAccessColumnTypes.DBTYPE_BOOL
                    ColumnDescription = "BIT"

                Case MSAccessColumnTypes.DBTYPE_UI1
                    ColumnDescription = "BYTE"

                Case MSAccessColumnTypes.DBTYPE_R4
                    ColumnDescription = "SINGLE"

                Case MSAccessColumnTypes.DBTYPE_I2
                    ColumnDescription = "SMALLINT"

                Case MSAccessColumnTypes.DBTYPE_I4
                    ColumnDescription = "INT"

                Case MSAccessColumnTypes.DBTYPE_NUMERIC
                    ColumnDescription = "DECIMAL"

                Case MSAccessColumnTypes.DBTYPE_R8
                    ColumnDescription = "DOUBLE"

                Case MSAccessColumnTypes.DBTYPE_LONGVARBINARY
                    ColumnDescription = "LONGBINARY"

                Case MSAccessColumnTypes.DBTYPE_CY
                    ColumnDescription = "MONEY"

                Case Else
                    ' Any other member throws rather than returning empty, so the generator
                    ' methods record the message on their command.
                    Throw New Exception("Column " & C.Name & " has an unsupported data type '" & C.SQLColumnType.ToString & "'")

            End Select

            Try
                ' Example: a DBTYPE_I4 column named Qty gives 'Qty INT ' before the nullability is
                ' added.
                DBColumnTypeDescription = C.Name & " " & ColumnDescription.ToUpper & ParenthesisDetails & " "
            Catch ex As Exception
                Trace.WriteLine(ex.Message, "error")
                GetDBColumnDescription = ""
                Exit Function
            End Try

            ' AutoIncrement takes precedence over IsNullable and always gives IDENTITY NOT NULL.
            If C.AutoIncrement Then
                DBColumnTypeDescription &= "IDENTITY NOT NULL "
            ElseIf C.IsNullable Then
                DBColumnTypeDescription &= "NULL "
            Else
                DBColumnTypeDescription &= "NOT NULL "
            End If

            Return DBColumnTypeDescription

        End Function


        ''' <param name="DB">The database object</param>
        Overrides Sub LoadTable(ByVal DB As BaseDatabase, ByVal TableName As String, ByVal OwnerName As String)
            ' Names starting with ~ are skipped and never reach Tables.
            If Not TableName.StartsWith("~") Then
                Dim CurrentTable As New Table(TableName)
                CurrentTable.Owner = OwnerName
                LoadColumns(DB, CurrentTable)
                Tables.Add(CurrentTable)
            Else
                Trace.WriteLine("Ignoring temporary table " & TableName)
            End If
        End Sub

        ''' <summary>
        ''' load the columns of the indicated table
        ''' </summary>
        Protected Overrides Sub LoadColumns(ByVal DB As BaseDatabase, ByRef Table As Table)

            Trace.WriteLine("Column detection is not implemented for MySql", "error")

        End Sub

        Protected Overrides Sub LoadStoredProcedures(ByVal DB As BaseDatabase)

            Trace.WriteLine("Checking stored procedures...", "info")

            ' Each row must supply name, text and length; length is cast to Long, which throws on
            ' DBNull. There is no abort check, so every row is read.
            Dim StoredProcedureDataTable As DataTable = DB.db_GetStoredProcedures(True)
            Dim StoredProcedureDataRow As DataRow
            Dim StoredProcedure As StoredProcedure

            For Each StoredProcedureDataRow In StoredProcedureDataTable.Rows
                StoredProcedure = New StoredProcedure(Conversion.ToText(StoredProcedureDataRow("name")), Conversion.ToText(StoredProcedureDataRow("text")), CType(StoredProcedureDataRow("length"), Long))
                Trace.WriteLine(StoredProcedure.Name)
                Me.StoredProcedures.Add(StoredProcedure)
            Next

        End Sub

#End Region

    End Class

End Namespace
