' Reads a database schema into in-memory lists and turns the differences between two such schemas
' into a list of pending SQL commands. Load (directly or on a worker thread through LoadThreaded)
' fills the lists in a fixed order: primary keys, tables, indexes, views, stored procedures,
' functions, then triggers. Compare is run on the source inspector and writes its commands into
' the destination inspector's PendingSql, using the destination's own SQL generators. Both runs
' share the IsFinished and AbortRequested flags, test the abort flag between steps, and always end
' by calling the completion delegate through Complete. Provider-specific details are left to the
' abstract members.
Imports System.Threading

Namespace DBInspector
    Public MustInherit Class BaseInspector : Implements IDisposable

        ''' <summary>
        ''' Connection owned by this inspector; Dispose disposes it.
        ''' </summary>
        Protected DB As BaseDatabase
        Private StatusChangedMarshaller As StatusChangedDelegate
        Private CompleteMarshaller As CompleteDelegate
        ''' <summary>
        ''' True while idle. Initialize clears it at the start of a run and Complete sets it back,
        ''' so it starts True to mark a fresh inspector as idle.
        ''' </summary>
        Public IsFinished As Boolean = True
        ''' <summary>
        ''' Polled by the load and compare loops; a True value makes them leave at their next check.
        ''' </summary>
        Protected AbortRequested As Boolean = False

        ''' <summary>
        ''' The schema lists are public and are read by the other inspector during Compare, for
        ''' example TableExists on Tables and the index loop on Indexes.
        ''' </summary>
        Public Tables As ArrayList
        Public PendingSql As ArrayList
        Public PrimaryKeys As ArrayList
        Public StoredProcedures As ArrayList
        Public Functions As ArrayList
        Public Views As ArrayList
        Public Triggers As ArrayList
        Public Indexes As ArrayList
        ''' <summary>
        ''' Set by CompareThreaded and read by Compare; until it is set, Compare fails with an
        ''' exception and reports Complete(False).
        ''' </summary>
        Private DatabaseToCopyInto As BaseInspector

        ''' <summary>
        ''' These flags are likewise only set by CompareThreaded and select which object kinds
        ''' Compare also checks after the tables.
        ''' </summary>
        Private IncludeViews As Boolean
        Private IncludeStoredProcedures As Boolean
        Private IncludeIndexes As Boolean
        Private IncludeFunctions As Boolean
        Private IncludeTriggers As Boolean

        Public MustOverride ReadOnly Property DBProvider() As DBEntities.DBProviders
        Public MustOverride Function GetDBColumnDescription(ByVal C As DBEntities.Column) As String
        Public MustOverride Sub GenerateCreateColumnSQL(ByVal SqlCmd As DBEntities.SqlCommand, ByVal T As DBEntities.Table, ByVal C As DBEntities.Column)
        Public MustOverride Sub GenerateAlterColumnSQL(ByVal SqlCmd As DBEntities.SqlCommand, ByVal T As DBEntities.Table, ByVal SourceCol As DBEntities.Column, ByVal DestCol As DBEntities.Column)
        ''' <summary>
        ''' Called by Load once for each row returned by db_GetTables, with that row's tablename and
        ''' ownername.
        ''' </summary>
        Public MustOverride Sub LoadTable(ByVal DB As BaseDatabase, ByVal TableName As String, ByVal OwnerName As String)

        Protected MustOverride Sub LoadColumns(ByVal DB As BaseDatabase, ByRef Table As DBEntities.Table)
        Protected MustOverride Sub CompareViews(ByVal DatabaseToCopyInto As BaseInspector)
        Protected MustOverride Sub CompareStoredProcedures(ByVal DatabaseToCopyInto As BaseInspector)
        Protected MustOverride Sub CompareFunctions(ByVal DatabaseToCopyInto As BaseInspector)
        Protected MustOverride Sub CompareTriggers(ByVal DatabaseToCopyInto As BaseInspector)

        Public Sub OpenConnection()
            DB.OpenConnection()
        End Sub

        Public Sub CloseConnection()
            DB.CloseConnection()
        End Sub

        Public Function GetConnection() As BaseDatabase
            Return DB
        End Function

        Private Sub DefaultStatusChanged(ByVal Msg As String)
            Trace.WriteLine(Msg)
        End Sub

        ''' <summary>
        ''' Sends a message to the status delegate; the constructor points that delegate at
        ''' DefaultStatusChanged, which writes to Trace.
        ''' </summary>
        Private WriteOnly Property Status() As String
            Set(ByVal Value As String)
                If Not StatusChangedMarshaller Is Nothing Then
                    StatusChangedMarshaller.Invoke(Value)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Marks the run as finished before the callback runs, so a handler can start another run
        ''' straight away.
        ''' </summary>
        Private Sub Complete(ByVal Success As Boolean)
            IsFinished = True
            If Not CompleteMarshaller Is Nothing Then
                CompleteMarshaller.Invoke(Success)
            End If
        End Sub

        ''' <summary>
        ''' Builds a new list on each read, holding the PendingSql commands whose IsSelected is
        ''' True, in their original order.
        ''' </summary>
        Public ReadOnly Property SelectedSql() As ArrayList
            Get
                Dim SC As DBEntities.SqlCommand
                Dim Res As New ArrayList

                For Each SC In PendingSql
                    If SC.IsSelected Then
                        Res.Add(SC)
                    End If
                Next

                SelectedSql = Res
            End Get
        End Property

        Public Delegate Sub StatusChangedDelegate(ByVal Msg As String)
        Public Delegate Sub CompleteDelegate(ByVal Success As Boolean)

        ''' <summary>
        ''' Every schema list is created here, so none is Nothing even before Load runs.
        ''' </summary>
        Public Sub New()
            StatusChangedMarshaller = AddressOf DefaultStatusChanged
            Tables = New ArrayList
            PendingSql = New ArrayList
            PrimaryKeys = New ArrayList
            StoredProcedures = New ArrayList
            Functions = New ArrayList
            Views = New ArrayList
            Triggers = New ArrayList
            Indexes = New ArrayList
        End Sub
        Public Sub New(ByVal DB As BaseDatabase)
            Me.New()
            Me.DB = DB
        End Sub

        ''' <summary>
        ''' A run clears AbortRequested when it starts, so an abort requested between a threaded
        ''' start and its worker thread is kept.
        ''' </summary>
        Private Sub Initialize()
            If IsFinished Then AbortRequested = False
            IsFinished = False
        End Sub

        ''' <summary>
        ''' Matches on FullName without regard to case, so Dbo.Users finds dbo.users. If nothing
        ''' matches, the function returns Nothing, which Compare takes to mean the table must be
        ''' created.
        ''' </summary>
        Public Function TableExists(ByVal T As DBEntities.Table) As DBEntities.Table
            Dim Current As DBEntities.Table

            For Each Current In Tables
                If Current.FullName.ToLower = T.FullName.ToLower Then
                    TableExists = Current
                    Exit Function
                End If
            Next
        End Function

        ''' <summary>
        ''' Stores the options in fields so that the parameterless Compare can read them on the new
        ''' thread. OnComplete replaces the stored callback only when it is not Nothing, so a
        ''' previous callback is kept otherwise.
        ''' </summary>
        Public Sub CompareThreaded(ByVal DatabaseToCopyInto As BaseInspector, ByVal IncludeViews As Boolean, ByVal IncludeStoredProcedures As Boolean, ByVal IncludeIndexes As Boolean, ByVal IncludeFunctions As Boolean, ByVal IncludeTriggers As Boolean, ByVal OnComplete As CompleteDelegate)
            Initialize()
            If Not OnComplete Is Nothing Then
                CompleteMarshaller = OnComplete
            End If
            Me.DatabaseToCopyInto = DatabaseToCopyInto
            Me.IncludeViews = IncludeViews
            Me.IncludeStoredProcedures = IncludeStoredProcedures
            Me.IncludeIndexes = IncludeIndexes
            Me.IncludeFunctions = IncludeFunctions
            Me.IncludeTriggers = IncludeTriggers
            Dim ChildThread As New Thread(AddressOf Compare)
            ChildThread.Start()
        End Sub

        ''' <summary>
        ''' Must be called on the source inspector with Tables, Indexes and PrimaryKeys loaded on
        ''' both sides. An abort leaves through Exit Sub inside the Try, so the Finally still
        ''' reports Complete(True); callers can tell an aborted run apart with WasAborted.
        ''' </summary>
        Public Sub Compare()
            'DatabaseToCopyInto is the destination database
            'Me is the source

            Dim bFail As Boolean
            Initialize()
            bFail = False
            Try
                ' The check uses the runtime types, so two inspectors for different providers are
                ' refused with an exception, which ends the run as failed.
                If DatabaseToCopyInto.GetType Is Me.GetType Then
                Else
                    Throw New Exception("You may only compare databases of the same type")
                End If

                Dim Table As DBEntities.Table
                Dim DestinationTable As DBEntities.Table
                ' Earlier commands are discarded, so each run leaves only its own results in the
                ' destination.
                DatabaseToCopyInto.PendingSql.Clear()

                Trace.WriteLine("Comparing tables", "info")

                For Each Table In Tables
                    If AbortRequested Then Exit Sub
                    Trace.WriteLine("Comparing table " & Table.FullName)

                    DestinationTable = DatabaseToCopyInto.TableExists(Table)
                    If DestinationTable Is Nothing Then
                        'need to create the table...generate the sql to create the table now
                        Dim SqlCmd As DBEntities.SqlCommand
                        SqlCmd = New DBEntities.SqlCommand(DBEntities.SqlCommand.SqlCommandTypes.CreateTable, Table.FullName, "Create table " & Table.FullName, "")
                        ' The destination's generator is used so that the CREATE statement is
                        ' written in the destination's dialect.
                        DatabaseToCopyInto.GenerateCreateTableSQL(SqlCmd, Table)
                        DatabaseToCopyInto.PendingSql.Add(SqlCmd)
                    Else
                        'the table already exists...do we need to update any columns?
                        Dim CurrentColumn As DBEntities.Column
                        Dim DestinationColumn As DBEntities.Column
                        For Each CurrentColumn In Table.Columns
                            If AbortRequested Then Exit Sub
                            DestinationColumn = DestinationTable.ColumnExists(CurrentColumn)
                            Dim SqlCmd As DBEntities.SqlCommand
                            Dim StrColDescription As String

                            If DestinationColumn Is Nothing Then
                                'need to create this column
                                SqlCmd = New DBEntities.SqlCommand(DBEntities.SqlCommand.SqlCommandTypes.CreateColumn, CurrentColumn.Name, "Create column " & Table.FullName & "." & CurrentColumn.Name, "")
                                DatabaseToCopyInto.GenerateCreateColumnSQL(SqlCmd, Table, CurrentColumn)
                                DatabaseToCopyInto.PendingSql.Add(SqlCmd)
                            Else
                                'column already exists...see if we need to update it
                                'see if the source column is the same as the destination
                                Dim ChangedColumn As DBEntities.Column
                                ' A Nothing result is treated as a column whose definition
                                ' differs, and only then is an update command built.
                                ChangedColumn = DestinationTable.ColumnMatches(CurrentColumn)
                                If ChangedColumn Is Nothing Then
                                    SqlCmd = New DBEntities.SqlCommand(DBEntities.SqlCommand.SqlCommandTypes.UpdateColumn, CurrentColumn.Name, "Update column " & Table.FullName & "." & CurrentColumn.Name, "")
                                    'need to update this column
                                    StrColDescription = DatabaseToCopyInto.GetDBColumnDescription(DestinationColumn)
                                    ' The description shows the destination column as it is now,
                                    ' e.g. "int (DEFAULT 0)", so that the user sees the current
                                    ' definition next to the change.
                                    If DestinationColumn.HasDefault And DestinationColumn.DefaultValue <> "" Then
                                        StrColDescription = StrColDescription & " (DEFAULT " & DestinationColumn.DefaultValue & ")"
                                    End If
                                    SqlCmd.DescriptionOfCurrentObject.Append(StrColDescription)

                                    ' The destination's copy of the column is fetched by name and
                                    ' passed to GenerateAlterColumnSQL as the column being
                                    ' changed.
                                    ChangedColumn = DestinationTable.GetColumnByName(CurrentColumn)

                                    DatabaseToCopyInto.GenerateAlterColumnSQL(SqlCmd, Table, CurrentColumn, ChangedColumn)
                                    ' This must run after GenerateAlterColumnSQL, because it scans
                                    ' the SQL that call added for IDENTITY changes.
                                    AddColumnUpdateComments(SqlCmd, CurrentColumn, DestinationColumn)
                                    DatabaseToCopyInto.PendingSql.Add(SqlCmd)
                                End If
                            End If
                        Next
                    End If

                    Try
                        Trace.WriteLine("Comparing primary keys", "info")
                        'CHECKING THE CONSTRAINT OF ANY PRIMARY KEYS...
                        Dim BNeedToUpdateKey As Boolean = False
                        ' Source key column names are collected lower-cased in a builder made with
                        ' a comma separator; its text later goes directly into PRIMARY KEY(...).
                        Dim StrSourceKeyFieldNames As New SydaRa.Text.StringBuilder(",", 100, True)
                        Dim PKColumn As DBEntities.Column

                        'Get the nominal primary key columns of the source
                        For Each PKColumn In Table.Columns
                            If AbortRequested Then Exit Sub
                            If PKColumn.PrimaryKey Then
                                StrSourceKeyFieldNames.Append(PKColumn.Name(True).ToLower)
                            End If
                        Next

                        'Get the nominal primary key fields of the destination
                        Dim sbDestBuilder As New SydaRa.Text.StringBuilder(",", 100, True)

                        ' When the destination table does not exist its builder stays empty, so a
                        ' source table with any key column fails the length test below and gets a
                        ' create-key command.
                        If Not DestinationTable Is Nothing Then
                            Dim StrKeyField As String
                            For Each PKColumn In DestinationTable.Columns
                                If AbortRequested Then Exit Sub
                                If PKColumn.PrimaryKey Then
                                    StrKeyField = PKColumn.Name(True).ToLower
                                    If StrSourceKeyFieldNames.ToString.IndexOf(StrKeyField) = -1 Then BNeedToUpdateKey = True
                                    sbDestBuilder.Append(StrKeyField)
                                End If
                            Next
                        End If

                        ' The joined lengths are compared to catch a different number of key
                        ' columns, e.g. a source "id,code" (7 characters) against a destination
                        ' "id" (2).
                        If StrSourceKeyFieldNames.Length <> sbDestBuilder.Length Then BNeedToUpdateKey = True
                        Dim StrDestinationPrimaryKeyName As String
                        Dim StrPrimaryKeyName As String

                        ' Lookup failures are ignored and leave the name Nothing, which VB string
                        ' comparison treats the same as "".
                        Try
                            StrDestinationPrimaryKeyName = DatabaseToCopyInto.GetPrimaryKeyName(Table)
                        Catch
                        End Try

                        Try
                            StrPrimaryKeyName = GetPrimaryKeyName(Table)
                        Catch
                        End Try

                        ' A source table with key columns but no recorded key name gets a made-up
                        ' one; a FullName of Order Items gives PK_Order_Items.
                        If StrSourceKeyFieldNames.Length > 0 Then
                            If StrPrimaryKeyName = "" Then
                                StrPrimaryKeyName = "PK_" & Table.FullName.Replace(" ", "_")
                            End If
                        End If

                        ' Both sides with no key give equal empty names and equal lengths, so no
                        ' command is added. A destination key with no source key gives a drop
                        ' command and no ADD.
                        If StrDestinationPrimaryKeyName <> StrPrimaryKeyName OrElse BNeedToUpdateKey Then
                            'we need to update the name of the primary key constraint on the destination database to match the source...first drop the existing key name
                            Dim SqlCmd As DBEntities.SqlCommand = Nothing
                            If StrDestinationPrimaryKeyName <> "" Then
                                ' The existing constraint is dropped first so that the ADD below
                                ' can recreate it under the source name and columns.
                                Dim StrAlterSql As String = "ALTER TABLE " & Table.FullName(True, True) & " DROP CONSTRAINT " & StrDestinationPrimaryKeyName & ";"
                                SqlCmd = New DBEntities.SqlCommand(DBEntities.SqlCommand.SqlCommandTypes.UpdatePrimaryKey, StrPrimaryKeyName, "Update " & Table.FullName & " primary key", StrAlterSql)
                                SqlCmd.DescriptionOfCurrentObject.Append("The current key is " & StrDestinationPrimaryKeyName)
                            Else
                                SqlCmd = New DBEntities.SqlCommand(DBEntities.SqlCommand.SqlCommandTypes.CreatePrimaryKey, StrPrimaryKeyName, "Create " & Table.FullName & " primary key", "")
                                SqlCmd.DescriptionOfCurrentObject.Append("There is no current primary key")
                            End If
                            ' The ADD is appended after any DROP already in the command, so the
                            ' statements run drop first, then add.
                            If StrSourceKeyFieldNames.Length > 0 Then SqlCmd.SQL.Add("ALTER TABLE " & Table.FullName(True, True) & " ADD CONSTRAINT " & StrPrimaryKeyName & " PRIMARY KEY(" & StrSourceKeyFieldNames.ToString & ");")
                            DatabaseToCopyInto.PendingSql.Add(SqlCmd)
                        End If
                    Catch E As Exception
                        Trace.WriteLine("The primary keys could not be compared", "error")
                    End Try

                    ' Indexes are handled inside the table loop, once per source table, so a
                    ' failure here affects only the current table's indexes.
                    If IncludeIndexes Then
                        Try
                            Trace.WriteLine("Comparing indexes", "info")
                            Dim Index As DBEntities.Index
                            Dim DI As DBEntities.Index
                            For Each Index In Indexes
                                If AbortRequested Then Exit Sub
                                ' Unlike TableExists, this match is case sensitive and uses
                                ' FullName as LoadIndexes stored it.
                                If Index.Table = Table.FullName Then
                                    Dim ExistingIndex As Boolean = False
                                    Dim DestinationIndex As DBEntities.Index = Nothing
                                    ' With no destination table, every source index on the table
                                    ' is treated as new.
                                    If DestinationTable Is Nothing Then
                                        ExistingIndex = False
                                    Else
                                        For Each DI In DatabaseToCopyInto.Indexes
                                            If DI.Name = Index.Name And DI.Table = Index.Table Then
                                                DestinationIndex = DI
                                                ExistingIndex = True
                                                Exit For
                                            End If
                                        Next
                                    End If

                                    Dim SqlCmd As DBEntities.SqlCommand = Nothing
                                    If ExistingIndex Then
                                        ' Any change in clustering, uniqueness, duplicate-key
                                        ' handling or the column list counts as a change; an index
                                        ' with nothing changed gets no command.
                                        If Index.Clustered <> DestinationIndex.Clustered OrElse Index.NonClustered <> DestinationIndex.NonClustered OrElse Index.Unique <> DestinationIndex.Unique OrElse Index.IgnoreDuplicateKeys <> DestinationIndex.IgnoreDuplicateKeys OrElse Not Index.HasColumns(DestinationIndex.ColumnNames) Then
                                            'need to update the index
                                            SqlCmd = New DBEntities.SqlCommand(DBEntities.SqlCommand.SqlCommandTypes.UpdateIndex, Index.Name, "Update index " & Index.Table & "." & Index.Name, "")
                                            GenerateCreateIndexSql(SqlCmd, Index, DestinationIndex)
                                        End If
                                    Else
                                        'need to create the index
                                        SqlCmd = New DBEntities.SqlCommand(DBEntities.SqlCommand.SqlCommandTypes.CreateIndex, Index.Name, "Create index " & Index.Table & "." & Index.Name, "")
                                        GenerateCreateIndexSql(SqlCmd, Index, DestinationIndex)
                                    End If

                                    ' SqlCmd is still Nothing only when an existing index has no
                                    ' differences.
                                    If Not SqlCmd Is Nothing Then DatabaseToCopyInto.PendingSql.Add(SqlCmd)
                                End If
                            Next
                        Catch E As Exception
                            Trace.WriteLine("The indexes could not be compared: " & E.Message, "error")
                        End Try
                    End If
                Next

                ' The remaining object kinds are each compared by the provider-specific override,
                ' and only when the matching option was set.
                If AbortRequested Then Exit Sub

                If IncludeViews Then
                    Trace.WriteLine("Comparing views", "info")
                    CompareViews(DatabaseToCopyInto)
                End If

                If AbortRequested Then Exit Sub

                If IncludeStoredProcedures Then
                    Trace.WriteLine("Comparing stored procedures", "info")
                    CompareStoredProcedures(DatabaseToCopyInto)
                End If

                If AbortRequested Then Exit Sub

                If IncludeFunctions Then
                    Trace.WriteLine("Comparing functions", "info")
                    CompareFunctions(DatabaseToCopyInto)
                End If

                If AbortRequested Then Exit Sub

                If IncludeTriggers Then
                    Trace.WriteLine("Comparing triggers", "info")
                    CompareTriggers(DatabaseToCopyInto)
                End If
            Catch E As Exception
                bFail = True
            Finally
                Complete(Not bFail)
            End Try
        End Sub

        ''' <summary>
        ''' Adds the SQL for one index to SqlCmd. A Nothing DestInd means the index is new and only
        ''' the create statement is added.
        ''' </summary>
        Public Sub GenerateCreateIndexSql(ByRef SqlCmd As DBEntities.SqlCommand, ByVal SourceInd As DBEntities.Index, ByVal DestInd As DBEntities.Index)
            Dim StrTbl As String = SourceInd.Table
            Dim StrInd As String = SourceInd.Name

            ' Names are wrapped in square brackets unless already bracketed; Users becomes [Users]
            ' and [Users] is left as it is.
            If Not StrTbl.StartsWith("[") Then StrTbl = "[" & StrTbl
            If Not StrTbl.EndsWith("]") Then StrTbl &= "]"
            If Not StrInd.StartsWith("[") Then StrInd = "[" & StrInd
            If Not StrInd.EndsWith("]") Then StrInd &= "]"

            If DestInd Is Nothing Then
            Else
                ' Only a change from clustered to non-clustered adds an explicit DROP INDEX before
                ' the create statement.
                If DestInd.Clustered And SourceInd.NonClustered Then
                    SqlCmd.SQL.Add("DROP INDEX " & StrTbl & "." & StrInd)
                End If
                ' The current destination index, written out as create SQL, is recorded as the
                ' description of what will be replaced.
                SqlCmd.DescriptionOfCurrentObject.Append(DestInd.GenerateCreateIndexSql(Nothing))
            End If
            ' The source index generates its statement with the destination index passed in, so
            ' the statement can take the existing index into account.
            SqlCmd.SQL.Add(SourceInd.GenerateCreateIndexSql(DestInd))
        End Sub

        ''' <summary>
        ''' Adds plain-language warnings to UserComment for changes the destination provider is
        ''' known to refuse. It only adds notes and leaves the SQL as it is.
        ''' </summary>
        Private Sub AddColumnUpdateComments(ByVal SqlCmd As DBEntities.SqlCommand, ByVal CurrentColumn As DBEntities.Column, ByVal DestinationColumn As DBEntities.Column)

            If DestinationColumn.DBProvider = DBEntities.DBProviders.MSAccess Then
                If CurrentColumn.AutoIncrement AndAlso Not DestinationColumn.AutoIncrement Then
                    SqlCmd.UserComment.Append("MS Access does not allow any column to be converted to an Auto Number, even if there is no data in that column")
                End If
            End If
            If DestinationColumn.DBProvider = DBEntities.DBProviders.MSSQLServer Then
                ' This warns only when a destination text or ntext column would change to another
                ' type.
                If SqlCmd.Type = DBEntities.SqlCommand.SqlCommandTypes.UpdateColumn AndAlso ((DestinationColumn.SQLColumnType = DBEntities.ColumnTypes.text Or DestinationColumn.SQLColumnType = DBEntities.ColumnTypes.ntext) AndAlso DestinationColumn.SQLColumnType <> CurrentColumn.SQLColumnType) Then
                    SqlCmd.UserComment.Append("Sql Server does not allow large text columns to be downsized. Try creating a temporary column, copying the data across, removing the original column, then renaming the temporary column")
                End If
            End If

            If DestinationColumn.DBProvider = DBEntities.DBProviders.MSSQLServer Then
                Dim SQL As String
                ' Each statement already added to the command is scanned for both "alter" and "
                ' identity ".
                For Each SQL In SqlCmd.SQL
                    If SQL.ToLower.IndexOf("alter") <> -1 Then
                        If SQL.ToLower.IndexOf(" identity ") <> -1 Then
                            SqlCmd.UserComment.Append("Sql Server does not allow columns to be converted to IDENTITY types after the table has been created")
                        End If
                    End If
                Next

                ' The description holds the destination column's current definition built in
                ' Compare, so its type name is matched here. Because of ElseIf, only the first
                ' match among ntext, image and text adds a note.
                Dim StrDescription As String = SqlCmd.DescriptionOfCurrentObject.ToString.ToLower
                If StrDescription.IndexOf(" ntext") <> -1 Then
                    SqlCmd.UserComment.Append("Sql Server does not allow columns of type ntext to be modified")
                ElseIf StrDescription.IndexOf(" image") <> -1 Then
                    SqlCmd.UserComment.Append("Sql Server does not allow columns of type image to be modified")
                ElseIf StrDescription.IndexOf(" text") <> -1 Then
                    SqlCmd.UserComment.Append("Sql Server does not allow columns of type text to be modified")
                End If

                ' This covers a destination key column that is NOT NULL while the source column is
                ' nullable and not part of a key.
                If DestinationColumn.PrimaryKey And Not DestinationColumn.IsNullable And CurrentColumn.IsNullable And Not CurrentColumn.PrimaryKey Then
                    SqlCmd.UserComment.Append("You must remove the primary key from this column before marking it as nullable")
                End If
            End If
        End Sub

        ''' <summary>
        ''' Builds one CREATE TABLE statement: the header line, each column description joined by a
        ''' comma and a line break, then ");".
        ''' </summary>
        Public Sub GenerateCreateTableSQL(ByRef SqlCmd As DBEntities.SqlCommand, ByVal T As DBEntities.Table)
            Dim StrSql As New SydaRa.Text.StringBuilder(vbCrLf, 100, True)
            Dim StrFields As New SydaRa.Text.StringBuilder("," & vbCrLf, 100, True)

            Dim C As DBEntities.Column
            Dim StrFieldDescription As String

            StrSql.Append("CREATE TABLE " & T.FullName(True, True) & "(")
            For Each C In T.Columns
                Try
                    StrFieldDescription = GetDBColumnDescription(C)
                    ' Unlike the description in Compare, the default goes straight into the column
                    ' definition, e.g. "... DEFAULT 0", with no parentheses.
                    If C.HasDefault Then
                        StrFieldDescription = StrFieldDescription & " DEFAULT " & C.DefaultValue
                    End If
                    StrFields.Append(StrFieldDescription)
                Catch E As Exception
                    SqlCmd.UserComment.Append(E.Message)
                End Try
            Next

            StrSql.Append(StrFields.ToString)
            StrSql.Append(");")
            SqlCmd.SQL.Add(StrSql.ToString)
        End Sub

        ''' <summary>
        ''' Adds one Index entry for each row flagged as a primary key. It appends to the list, so
        ''' Load clears PrimaryKeys before calling it.
        ''' </summary>
        Public Sub LoadPrimaryKeys(ByVal DB As BaseDatabase)
            Dim DT As DataTable = DB.db_GetPrimaryKeys("table_name", "index_name", "primary_key")
            Dim DR As DataRow
            For Each DR In DT.Rows
                If DR("primary_key") Then
                    PrimaryKeys.Add(New DBEntities.Index(DR("table_name"), DR("index_name"), True))
                End If
            Next
        End Sub

        ''' <summary>
        ''' Reads the indexes of each loaded table, so it must run after the tables are loaded. The
        ''' index is stored under the table's unbracketed FullName, which is the name Compare
        ''' matches on.
        ''' </summary>
        Public Sub LoadIndexes(ByVal DB As BaseDatabase)
            Dim DT As DataTable
            Dim T As DBEntities.Table
            Dim DR As DataRow
            Dim Ind As DBEntities.Index
            Dim StrColumnNames As String()
            Dim strColName As String
            Dim ColCount As Integer
            Dim Cols As ArrayList

            For Each T In Tables
                DT = DB.db_GetIndexes(T.FullName(True, True))
                For Each DR In DT.Rows
                    Cols = New ArrayList()
                    ' The column list is split on commas, with empty pieces skipped and the rest
                    ' trimmed; "id, name," gives id and name.
                    StrColumnNames = CStr(DR("column_names")).Split(",")
                    For ColCount = 0 To StrColumnNames.Length - 1
                        strColName = StrColumnNames(ColCount)
                        If strColName = "" Then Continue For
                        Cols.Add(strColName.Trim)
                    Next
                    Ind = New DBEntities.Index(T.FullName, DR("index_name"), DR("IsClustered"), DR("IsNonClustered"), DR("IsUnique"), DR("IgnoreDuplicateKeys"), Cols)
                    Indexes.Add(Ind)
                Next
            Next
        End Sub

        ''' <summary>
        ''' Matches the table name without regard to case. It returns Nothing when the table has no
        ''' loaded primary key.
        ''' </summary>
        Public Function GetPrimaryKeyName(ByVal T As DBEntities.Table) As String
            Dim PK As DBEntities.Index
            For Each PK In PrimaryKeys
                If PK.Table.ToLower = T.FullName.ToLower Then
                    GetPrimaryKeyName = PK.Name
                    Exit Function
                End If
            Next
        End Function

        ''' <summary>
        ''' The message is logged only for the first request made while a run is in progress. The
        ''' flag is set even when idle, but the next run clears it in Initialize because IsFinished
        ''' is then True.
        ''' </summary>
        Public Sub RequestAbort()
            If Not IsFinished Then
                If Not AbortRequested Then
                    Trace.WriteLine("Process cancelled by user...cleaning up")
                End If
            End If
            AbortRequested = True
        End Sub

        Public Function WasAborted() As Boolean
            Return AbortRequested
        End Function

        ''' <summary>
        ''' The callback is stored even when it is Nothing, which clears any earlier one.
        ''' </summary>
        Public Sub LoadThreaded(ByVal OnComplete As CompleteDelegate)
            Initialize()
            CompleteMarshaller = OnComplete

            Dim ChildThread As New Thread(AddressOf Load)
            ChildThread.Start()
        End Sub

        Public Sub Load()
            Initialize()
            Dim bFail As Boolean = False
            ' Every other list is cleared before the Try; Tables is replaced further down, only
            ' once the table query has succeeded.
            PrimaryKeys.Clear() : Indexes.Clear() : Views.Clear() : StoredProcedures.Clear() : Functions.Clear() : Triggers.Clear()

            Try
                ' This exception is caught below, so a missing database ends the run with
                ' Complete(False).
                If DB Is Nothing Then Throw New Exception("No database has been specified")

                ' The password is masked before logging; "Server=x;Password=abc" is logged as
                ' "Server=x;Password=*****".
                Trace.WriteLine("Loading schema for " & System.Text.RegularExpressions.Regex.Replace(DB.DBConn.ConnectionString, "(password|pwd)=[^;]*", "$1=*****", System.Text.RegularExpressions.RegexOptions.IgnoreCase), "info")

                ' A failure to load keys is logged and the load carries on, which leaves
                ' PrimaryKeys empty.
                Try
                    LoadPrimaryKeys(DB)
                Catch E As Exception
                    Trace.WriteLine("The primary keys could not be loaded: " & E.ToString, "error")
                End Try

                If AbortRequested Then Exit Sub
                Dim DT As DataTable = DB.db_GetTables

                ' Each row is read by the names tablename and ownername, so any other column
                ' layout is rejected before any table is read.
                If DT.Columns.Count <> 2 Then
                    'It is expected that the DT will contain only 2 columns
                    '   tablename - the name of the table that has been returned
                    Throw New Exception("The inspector expects only two returned columns for db_GetTables()")
                End If

                Dim OwnerName, TableName As String
                ' Tables is reset here; PrimaryKeys, Indexes, Views and the other lists were
                ' cleared when the load began.
                Tables = New ArrayList(DT.Rows.Count())
                Dim DR As DataRow
                For Each DR In DT.Rows
                    If AbortRequested Then Exit Sub
                    TableName = DR("tablename")
                    OwnerName = DR("ownername")

                    ' A table that fails to load is logged and skipped, so the rest of the schema
                    ' is still read.
                    Try
                        LoadTable(DB, TableName, OwnerName)
                    Catch E As Exception
                        Trace.WriteLine("Could not load table " & OwnerName & "." & TableName & ": " & E.Message, "error")
                    End Try
                Next

                If AbortRequested Then Exit Sub

                Try
                    LoadIndexes(DB)
                Catch E As Exception
                    Trace.WriteLine("The indexes could not be loaded: " & E.ToString, "error")
                End Try

                If AbortRequested Then Exit Sub

                ' These four calls have no Try of their own, so an error in any of them ends the
                ' whole load as failed.
                LoadViews(DB)
                If AbortRequested Then Exit Sub
                LoadStoredProcedures(DB)
                If AbortRequested Then Exit Sub
                LoadFunctions(DB)
                If AbortRequested Then Exit Sub
                LoadTriggers(DB)
            Catch E As Exception
                bFail = True
            Finally
                Complete(Not bFail)
            End Try
        End Sub

        ''' <summary>
        ''' Each loader reads the name, text and length columns of its query's rows and appends one
        ''' object for each row.
        ''' </summary>
        Private Sub LoadViews(ByVal DB As BaseDatabase)
            Trace.WriteLine("Checking views...", "info")
            Dim DT As DataTable = DB.db_GetViews
            Dim DR As DataRow
            Dim View As DBEntities.View
            For Each DR In DT.Rows
                If AbortRequested Then Exit Sub
                View = New DBEntities.View(DR("name"), DR("text"), DR("length"))
                Trace.WriteLine(View.Name)
                Views.Add(View)
            Next
        End Sub

        ''' <summary>
        ''' This one is Overridable so that a provider can load stored procedures in its own way.
        ''' </summary>
        Protected Overridable Sub LoadStoredProcedures(ByVal DB As BaseDatabase)
            Trace.WriteLine("Checking stored procedures...", "info")
            Dim DT As DataTable = DB.db_GetStoredProcedures(True)
            Dim DR As DataRow
            Dim SP As DBEntities.StoredProcedure
            For Each DR In DT.Rows
                If AbortRequested Then Exit Sub
                SP = New DBEntities.StoredProcedure(DR("name"), DR("text"), DR("length"))
                Trace.WriteLine(SP.Name)
                StoredProcedures.Add(SP)
            Next
        End Sub

        Private Sub LoadFunctions(ByVal DB As BaseDatabase)
            Trace.WriteLine("Checking functions...", "info")
            Dim DT As DataTable = DB.db_GetFunctions
            Dim DR As DataRow
            Dim Func As DBEntities.UserDefinedFunction
            For Each DR In DT.Rows
                If AbortRequested Then Exit Sub
                Func = New DBEntities.UserDefinedFunction(DR("name"), DR("text"), DR("length"))
                Trace.WriteLine(Func.Name)
                Functions.Add(Func)
            Next
        End Sub

        Private Sub LoadTriggers(ByVal DB As BaseDatabase)
            Trace.WriteLine("Checking triggers...", "info")
            Dim DT As DataTable = DB.db_GetTriggers
            Dim DR As DataRow
            Dim Trig As DBEntities.Trigger
            For Each DR In DT.Rows
                If AbortRequested Then Exit Sub
                Trig = New DBEntities.Trigger(DR("name"), DR("text"), DR("length"))
                Trace.WriteLine(Trig.Name)
                Triggers.Add(Trig)
            Next
        End Sub

        ''' <summary>
        ''' Disposes the connection given to the constructor.
        ''' </summary>
        Public Sub Dispose() Implements System.IDisposable.Dispose
            If DB IsNot Nothing Then DB.Dispose()
        End Sub
    End Class
End Namespace
