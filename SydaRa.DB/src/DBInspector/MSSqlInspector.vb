' Compares this SQL Server database's stored procedures, triggers, functions and views with those
' of another inspector, and queues create or alter scripts in that other inspector's PendingSql.
' It also builds ALTER TABLE statements for added or changed columns. Objects are matched by name,
' then by lowercased content with any leading create or alter keyword stripped, so scripts that
' differ only in that keyword or in letter case raise no command. A changed object gets its CREATE
' keyword rewritten to ALTER, while a new object keeps its own text. The loaders fill Tables and
' StoredProcedures from a BaseDatabase, and the comparers read those lists.
Option Explicit On
Option Strict On

Imports VB = Microsoft.VisualBasic
Imports System.Xml.XPath
Imports SydaRa.DB.DBInspector.DBEntities
Imports System.Text.RegularExpressions

Namespace DBInspector

    ''' <summary>
    ''' MSSQL Server specific implementation of the DBAnalyser
    ''' </summary>
    Public Class MSSqlInspector
        Inherits BaseInspector

        ''' <summary>
        ''' The pattern of characters under which ALTER is matched
        ''' </summary>
        Private ReplaceCreateOrAlterPrefixPattern As String = "^(create|alter)"

        ''' <summary>
        ''' Each member's name is written into SQL through ToString, both as the regex keyword and,
        ''' upper-cased, after ALTER; function is bracketed only because it is a VB keyword, and its
        ''' ToString is still function.
        ''' </summary>
        Private Enum CreateAlterSqlTypes
            trigger
            [function]
            view
            procedure
        End Enum

        ''' <summary>Identify the database provider used by this inspector</summary>
        Overloads Overrides ReadOnly Property DBProvider() As DBEntities.DBProviders
            Get
                Return DBProviders.MSSQLServer
            End Get
        End Property

        ''' <summary>
        ''' Default constructor
        ''' </summary>
        Public Sub New(ByVal DB As MSSqlServer)
            MyBase.New(CType(DB, BaseDatabase))
        End Sub

#Region " Object comparers "


        ''' <summary>
        ''' Generate sql for object in the sourcegroup that are not present in the destination group (and any missing items
        ''' in the destination that are present in the source)
        ''' </summary>
        Private Sub CompareTextBasedEntities(ByRef DatabaseToCopyInto As BaseInspector, ByRef SourceGroup As ArrayList, ByRef DestinationGroup As ArrayList, ByVal CreateEnum As SqlCommand.SqlCommandTypes, ByVal UpdateEnum As SqlCommand.SqlCommandTypes, ByVal ObjectDescription As String, ByVal CreateAlterSqlType As CreateAlterSqlTypes)

            Dim SourceEntity As BaseTextBasedObject
            Dim DestinationEntity As BaseTextBasedObject

            Dim EntityFound As Boolean
            Dim ObjectNeedsToBeUpdated As Boolean

            Dim DBObjectDescription As String
            Dim NewSql As String
            ' "proc" is taken as the short form of "procedure".
            Dim TypePattern As String = CreateAlterSqlType.ToString.Replace("procedure", "proc(edure)?\b")

            ' Each source object yields at most one command; an object present in both lists with
            ' equivalent text yields none, because NewSql stays empty and none of the patterns
            ' below match it.
            For Each SourceEntity In SourceGroup

                Trace.WriteLine("Comparing " & SourceEntity.Name)

                EntityFound = False
                ObjectNeedsToBeUpdated = False
                DBObjectDescription = ""

                For Each DestinationEntity In DestinationGroup
                    ' An abort stops the whole comparison, and commands already queued in
                    ' PendingSql stay there.
                    If AbortRequested Then Exit Sub
                    ' The first destination object with an equal name is used, and the inner loop
                    ' exits once it has been examined.
                    If SourceEntity.Name = DestinationEntity.Name Then
                        ' The destination's current text is kept so that an update command can
                        ' show what it replaces.
                        DBObjectDescription = DestinationEntity.Content
                        EntityFound = True
                        ' Lowercasing and trimming make case and surrounding whitespace
                        ' irrelevant, so 'CREATE PROC x ' equals 'create proc x'.
                        Dim SourceContent As String = SourceEntity.Content.ToLower.Trim
                        Dim DestinationContent As String = DestinationEntity.Content.ToLower.Trim
                        If SourceContent = DestinationContent Then
                            Exit For
                        End If
                        ' simple comparison failed - compare without leading alters, to avoid differences caused by leading 'create' / 'alter'
                        If Trim(System.Text.RegularExpressions.Regex.Replace(SourceContent, ReplaceCreateOrAlterPrefixPattern, "")) <> _
                        Trim(System.Text.RegularExpressions.Regex.Replace(DestinationContent, ReplaceCreateOrAlterPrefixPattern, "")) Then
                            ' Example: 'create proc x as select 1' and 'alter proc x as select 1'
                            ' both reduce to 'proc x as select 1' and count as equal. 'alter proc
                            ' x as select 2' differs and sets this flag. The prefix pattern is
                            ' anchored with ^, so only a keyword at the very start is removed.
                            ObjectNeedsToBeUpdated = True
                        Else
                            ObjectNeedsToBeUpdated = False
                        End If
                        Exit For
                    End If
                Next

                NewSql = ""
                If EntityFound Then

                    If ObjectNeedsToBeUpdated Then

                        ' for scripts that support the ALTER, issue an alter statement, rather than create
                        If System.Text.RegularExpressions.Regex.IsMatch(SourceEntity.Content, "[.]*create[\s]+" & TypePattern & "[.]*", RegexOptions.IgnoreCase) Then
                            ' Every 'create <type>' in the text is replaced, not only the first,
                            ' whatever its case. With TypePattern 'proc(edure)?\b', 'CREATE PROC
                            ' dbo.GetX AS ...' becomes 'ALTER PROCEDURE dbo.GetX AS ...'.
                            NewSql = System.Text.RegularExpressions.Regex.Replace(CType(SourceEntity, BaseTextBasedObject).Content, "create[\s]+" & TypePattern, "ALTER " & CreateAlterSqlType.ToString.ToUpper, RegexOptions.IgnoreCase)
                        Else ' otherwise recreate the sql for the said object
                            NewSql = SourceEntity.Content
                        End If
                    End If
                Else
                    ' An object missing from the destination keeps its own script, which is then
                    ' classified by its keyword below.
                    NewSql = SourceEntity.Content
                End If

                ' The keyword is searched for anywhere in the text, and alter is tested first. A
                ' new object whose script already says ALTER PROCEDURE is therefore queued as an
                ' update, and one that says only CREATE becomes a create.
                If System.Text.RegularExpressions.Regex.IsMatch(NewSql, "[.]*alter[\s]+" & TypePattern & "[.]*", RegexOptions.IgnoreCase) Then
                    Dim SqlCmd As New SqlCommand(UpdateEnum, SourceEntity.Name, "Update " & ObjectDescription & " " & SourceEntity.Name, NewSql)
                    ' Only update commands carry the destination's previous text; create commands
                    ' leave that description empty.
                    SqlCmd.DescriptionOfCurrentObject.Append(DBObjectDescription)
                    DatabaseToCopyInto.PendingSql.Add(SqlCmd)

                ElseIf System.Text.RegularExpressions.Regex.IsMatch(NewSql, "[.]*create[\s]+" & TypePattern & "[.]*", RegexOptions.IgnoreCase) Then
                    Dim SqlCmd As New SqlCommand(CreateEnum, SourceEntity.Name, "Create " & ObjectDescription & " " & SourceEntity.Name, NewSql)
                    DatabaseToCopyInto.PendingSql.Add(SqlCmd)
                ElseIf NewSql <> "" Then
                    ' Text with neither keyword is reported through Trace and never reaches
                    ' PendingSql.
                    Trace.WriteLine(SourceEntity.Name & " could not be identified as it contains no alter or create keyword", "error")
                End If

            Next

        End Sub

        ''' <summary>
        ''' provides a concrete implementation of a comparer for stored procedures
        ''' </summary>
        Protected Overrides Sub CompareStoredProcedures(ByVal DatabaseToCopyInto As BaseInspector)

            ' This inspector's list is the source and the other inspector's list the destination,
            ' and the commands land in the destination's PendingSql.
            CompareTextBasedEntities(DatabaseToCopyInto, Me.StoredProcedures, DatabaseToCopyInto.StoredProcedures, SqlCommand.SqlCommandTypes.CreateStoredProcedure, SqlCommand.SqlCommandTypes.UpdateStoredProcedure, "stored procedure", CreateAlterSqlTypes.procedure)

        End Sub

        ''' <summary>
        ''' provides a concrete implementation of a comparer for triggers
        ''' </summary>
        Protected Overrides Sub CompareTriggers(ByVal DatabaseToCopyInto As BaseInspector)

            CompareTextBasedEntities(DatabaseToCopyInto, Me.Triggers, DatabaseToCopyInto.Triggers, SqlCommand.SqlCommandTypes.CreateTrigger, SqlCommand.SqlCommandTypes.UpdateTrigger, "trigger", CreateAlterSqlTypes.trigger)

        End Sub

        ''' <summary>
        ''' provides a concrete implementation of a comparer for functions
        ''' </summary>
        Protected Overrides Sub CompareFunctions(ByVal DatabaseToCopyInto As BaseInspector)

            CompareTextBasedEntities(DatabaseToCopyInto, Me.Functions, DatabaseToCopyInto.Functions, SqlCommand.SqlCommandTypes.CreateFunction, SqlCommand.SqlCommandTypes.UpdateFunction, "function", CreateAlterSqlTypes.function)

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

                ' Example: a nullable varchar column with MaxLength 50 and default 'x' gives ALTER
                ' TABLE <table> ADD <name> VARCHAR(50) NULL  DEFAULT 'x'; DefaultValue is pasted
                ' in as it stands, so it must already be valid SQL text.
                d = "ALTER TABLE " & T.Name(True, True) & " ADD " & ColumnDescription
                If C.HasDefault Then d &= " DEFAULT " & C.DefaultValue
                d &= ";"

                SqlCmd.SQL.Add(d)

            Catch ex As Exception
                ' A failure is recorded on the command as a user note instead of propagating to
                ' the caller.
                SqlCmd.UserComment.Append(ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' generate an SQL statement for the modification of a column
        ''' </summary>
        Public Overrides Sub GenerateAlterColumnSQL(ByVal SqlCmd As SqlCommand, ByVal T As Table, ByVal SourceCol As Column, ByVal DestCol As Column)

            Try
                Dim DropConstraintSQL As String
                Dim AddConstraintSQL As String
                ' The order matters: drop the old default, alter the column, then add the new
                ' default. SQL Server refuses ALTER COLUMN while a default constraint is bound to
                ' the column. The destination's constraint is dropped by its own name, and the new
                ' one takes the source constraint's name, which is unique in its schema.
                If DestCol.HasDefault Then
                    DropConstraintSQL = "ALTER TABLE " & T.Name(True, True) & " DROP CONSTRAINT " & DestCol.DefaultConstraintName(True)
                    SqlCmd.SQL.Add(DropConstraintSQL)
                End If

                Dim ColumnDescription As String = GetDBColumnDescription(SourceCol)
                ' The full source definition is restated, because SQL Server's ALTER COLUMN needs
                ' the type and nullability together.
                SqlCmd.SQL.Add("ALTER TABLE " & T.Name(True, True) & " ALTER COLUMN " & ColumnDescription & ";")

                If SourceCol.HasDefault Then
                    AddConstraintSQL = "ALTER TABLE " & T.Name(True, True) & " ADD CONSTRAINT " & SourceCol.DefaultConstraintName(True) & " DEFAULT " & SourceCol.DefaultValue & " FOR " & SourceCol.Name(True)
                    SqlCmd.SQL.Add(AddConstraintSQL)
                End If

            Catch ex As Exception
                ' If a later step throws, statements added before it stay in SqlCmd.SQL, so the
                ' command may hold only the DROP CONSTRAINT.
                SqlCmd.UserComment.Append(ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' convert a column definition into a sql column description
        ''' </summary>
        Public Overrides Function GetDBColumnDescription(ByVal C As Column) As String

            Dim ColumnDescription As String = ""
            Dim ParenthesisDetails As String = ""

            Dim DBColumnTypeDescription As String

            ' The enum member name serves as the SQL type name, and the Select compares by that
            ' text, so varchar becomes VARCHAR after ToUpper.
            ColumnDescription = C.SQLColumnType.ToString

            Select Case ColumnDescription
                Case ColumnTypes.varchar.ToString, ColumnTypes.nvarchar.ToString, ColumnTypes.nchar.ToString, _
                ColumnTypes.binary.ToString, ColumnTypes.varbinary.ToString, ColumnTypes.char.ToString
                    ' Length types take MaxLength as it stands, so nvarchar with MaxLength 50
                    ' gives (50).
                    ParenthesisDetails = "(" & C.MaxLength & ")"
                Case ColumnTypes.Decimal.ToString
                    ' Precision 18 with scale 2 gives (18,2), and a negative scale gives (18). A
                    ' precision of 0 or less omits the parentheses, leaving the server's default.
                    If C.Precision > 0 Then
                        ParenthesisDetails = "(" & C.Precision
                        If C.Scale >= 0 Then ParenthesisDetails &= "," & C.Scale
                        ParenthesisDetails &= ")"
                    End If
            End Select

            If ColumnDescription = "" Then Return ""

            Try
                ' The result ends with a space that separates it from whatever callers append,
                ' such as 'Price DECIMAL(18,2) ' followed by the nullability.
                DBColumnTypeDescription = C.Name(True) & " " & ColumnDescription.ToUpper & ParenthesisDetails & " "
            Catch ex As Exception
                Trace.WriteLine(ex.Message, "error")
                GetDBColumnDescription = ""
                Exit Function
            End Try

            ' AutoIncrement takes precedence over IsNullable, so an identity column is declared
            ' NOT NULL even when it is marked nullable.
            If C.AutoIncrement Then
                DBColumnTypeDescription &= "IDENTITY NOT NULL "
            ElseIf C.IsNullable Then
                DBColumnTypeDescription &= "NULL "
            Else
                DBColumnTypeDescription &= "NOT NULL "
            End If

            Return DBColumnTypeDescription

        End Function


        ''' <summary>
        ''' populate the collection to contain the names of the tables in the database
        ''' </summary>
        ''' <param name="TableName">The table to be loaded</param>
        Overrides Sub LoadTable(ByVal DB As BaseDatabase, ByVal TableName As String, ByVal OwnerName As String)
            ' Owner is set before LoadColumns, because the column query is keyed by both table
            ' name and owner.
            Dim Table As New Table(TableName)
            Table.Owner = OwnerName
            LoadColumns(DB, Table)
            Me.Tables.Add(Table)
        End Sub

        ''' <summary>
        ''' Load columns for the specified table from your data source
        ''' </summary>
        ''' <param name="DB">The database object</param>
        ''' <remarks> You may need to overwrite this in your own code.</remarks>
        Protected Overrides Sub LoadColumns(ByVal DB As BaseDatabase, ByRef Table As Table)

            Trace.WriteLine("Checking " & Table.Name & "...")

            ' The returned columns are appended, so loading the same Table object twice would hold
            ' each column twice.
            Table.Columns.AddRange(DB.db_GetColumns(Table.Name, Table.Owner))

        End Sub

        Protected Overrides Sub LoadStoredProcedures(ByVal DB As BaseDatabase)

            Dim StoredProcedure As StoredProcedure
            Dim StoredProcedureDataRow As DataRow

            Trace.WriteLine("Checking stored procedures...", "info")

            ' Each row must supply name, text and length; length is converted to Long with CType,
            ' which throws on DBNull.
            Dim StoredProcedureDataTable As DataTable = DB.db_GetStoredProcedures(False)
            For Each StoredProcedureDataRow In StoredProcedureDataTable.Rows
                ' An abort keeps the procedures that were already added.
                If AbortRequested Then Exit Sub
                StoredProcedure = New StoredProcedure(Conversion.ToText(StoredProcedureDataRow("name")), Conversion.ToText(StoredProcedureDataRow("text")), CType(StoredProcedureDataRow("length"), Long))
                Trace.WriteLine(StoredProcedure.Name)
                Me.StoredProcedures.Add(StoredProcedure)
            Next

        End Sub

        ''' <summary>
        ''' Views use the same matching as CompareTextBasedEntities, except that content is
        ''' lowercased without trimming. Each queued command also gets a note built from the other
        ''' source views whose names occur in its text.
        ''' </summary>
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
                    If AbortRequested Then Exit Sub
                    If SourceView.Name = DestinationView.Name Then
                        DBObjectDescription = DestinationView.Content
                        ViewFound = True
                        Dim SourceContent As String = SourceView.Content.ToLower
                        Dim DestinationContent As String = DestinationView.Content.ToLower
                        If SourceContent = DestinationContent Then
                            Exit For
                        End If
                        ' simple comparison failed - compare without leading alters, to avoid differences caused by leading 'create' / 'alter'
                        If Trim(System.Text.RegularExpressions.Regex.Replace(SourceContent, ReplaceCreateOrAlterPrefixPattern, "", RegexOptions.IgnoreCase)) <> _
                        Trim(System.Text.RegularExpressions.Regex.Replace(DestinationContent, ReplaceCreateOrAlterPrefixPattern, "")) Then
                            ViewNeedsToBeUpdated = True
                        Else
                            ViewNeedsToBeUpdated = False
                        End If
                        Exit For
                    End If
                Next
                Dim NewSql As String = ""

                If ViewFound Then

                    If ViewNeedsToBeUpdated Then

                        ' issue an ALTER VIEW command instead of an explicit DROP-CREATE for views
                        If System.Text.RegularExpressions.Regex.IsMatch(SourceView.Content, "[.]*create[\s]+view[.]*", RegexOptions.IgnoreCase) Then
                            ' Example: 'CREATE VIEW v AS SELECT 1' becomes 'ALTER VIEW v AS SELECT
                            ' 1'; every occurrence in the text is rewritten.
                            NewSql = System.Text.RegularExpressions.Regex.Replace(SourceView.Content, "create[\s]+view", "ALTER VIEW", RegexOptions.IgnoreCase)
                        Else ' otherwise recreate the sql for the said object
                            NewSql = SourceView.Content
                        End If

                    End If
                Else
                    NewSql = SourceView.Content
                End If
                ' SqlCmd stays Nothing for a view that exists with equivalent text, so nothing is
                ' queued for it.
                Dim SqlCmd As SqlCommand = Nothing

                If ViewFound Then
                    If ViewNeedsToBeUpdated Then

                        SqlCmd = New SqlCommand(SqlCommand.SqlCommandTypes.UpdateView, SourceView.Name, "Update view " & SourceView.Name, NewSql)
                    End If
                Else
                    ' A new view is queued as a create using its own text, without the keyword
                    ' check that CompareTextBasedEntities makes.
                    SqlCmd = New SqlCommand(SqlCommand.SqlCommandTypes.CreateView, SourceView.Name, "Create view " & SourceView.Name, NewSql)
                End If

                If SqlCmd IsNot Nothing Then
                    SqlCmd.DescriptionOfCurrentObject.Append(DBObjectDescription)
                    Dim AppendedLines As New Text.StringBuilder("" & ControlChars.NewLine & " - ", 100, True)
                    For Each DestView In Views
                        If AbortRequested Then Exit Sub
                        ' Views are compared by reference, so a view is never checked against
                        ' itself.
                        If DestView IsNot SourceView Then
                            ' A space is appended so that a name at the very end still has a
                            ' following character. In 'select * from dbo.[Orders]', view Orders
                            ' matches through '.[' before it and ']' after it. Regex.Escape keeps
                            ' dots or brackets in the name literal.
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

End Class
End Namespace
