' Coordinates a comparison between a source and a destination database for the current profile,
' using a live inspector for each database plus a structure inspector per side. Connect must run
' first, because it builds all four inspectors for the profile's provider type and every other
' method uses them. LoadSource and LoadDestination inspect one database each and derive SQL into
' its structure inspector. Compare derives the difference SQL into the destination inspector and
' adds mapped-table data statements. Background work is awaited by polling IsFinished while
' pumping Windows Forms messages. ApplyRules methods then pass the pending commands through the
' profile's rules, and the Script methods write the selected commands to a file.
Imports System.Windows.Forms
Imports SydaRa.DB.DBInspector.Rules
Imports SydaRa.DB.DBInspector.DBEntities

Namespace DBInspector
Public Class Engine
    Implements IDisposable

    ''' <summary>
    ''' Inspector1 and Inspector2 are built from the profile's source and destination connection
    ''' details. The two Structure inspectors wrap database objects built with no arguments.
    ''' Inspector2 also receives the difference SQL from Compare.
    ''' </summary>
    Public Inspector1 As BaseInspector
    Public Inspector2 As BaseInspector
    Public Inspector1Structure As BaseInspector
    Public Inspector2Structure As BaseInspector

    Public CurrentProfile As Profile

    ''' <summary>
    ''' Disposes whichever inspectors exist but leaves the fields pointing at the disposed objects;
    ''' Connect replaces them later.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        If Inspector1 Is Nothing = False Then Inspector1.Dispose()
        If Inspector2 Is Nothing = False Then Inspector2.Dispose()
        If Inspector1Structure Is Nothing = False Then Inspector1Structure.Dispose()
        If Inspector2Structure Is Nothing = False Then Inspector2Structure.Dispose()
    End Sub

#Region " SqlIsLoaded "

    ''' <summary>
    ''' True once both live inspectors have been created by Connect; it does not show whether either
    ''' database has been loaded.
    ''' </summary>
    Public ReadOnly Property SqlIsLoaded() As Boolean
        Get
            Return Inspector1 Is Nothing = False And Inspector2 Is Nothing = False
        End Get
    End Property

#End Region

#Region " RequestAbort "

    ''' <summary>
    ''' Forwards the abort request to every existing inspector. The polling loops then end once
    ''' IsFinished is set, and the WasAborted checks skip the remaining steps.
    ''' </summary>
    Public Sub RequestAbort()
        If Inspector1 Is Nothing = False Then Inspector1.RequestAbort()
        If Inspector2 Is Nothing = False Then Inspector2.RequestAbort()
        If Inspector1Structure Is Nothing = False Then Inspector1Structure.RequestAbort()
        If Inspector2Structure Is Nothing = False Then Inspector2Structure.RequestAbort()
    End Sub

#End Region

#Region " Compare "

    Public Sub Compare(ByVal IncludeAdvanced As Boolean)
        ' Any error is traced and swallowed, so the caller gets no exception when the comparison
        ' fails.
        Try
            'Compare the two DBs
            Inspector1.OpenConnection()
            Inspector2.OpenConnection()
            LoadDifference(Inspector1, Inspector2, IncludeAdvanced)
        Catch ex As Exception
            Trace.WriteLine("The mapped tables could not be synchronized: " & ex.Message, "error")
        Finally
            ' Both connections are closed even when opening one of them was what failed.
            Inspector1.CloseConnection()
            Inspector2.CloseConnection()
        End Try
    End Sub

    ''' <summary>
    ''' Runs the threaded schema comparison, then the mapped-table data check. The resulting pending
    ''' commands on DestinationDB are backed up so that ApplyRules can later restore them.
    ''' </summary>
    Private Sub LoadDifference(ByVal SourceDB As BaseInspector, ByVal DestinationDB As BaseInspector, ByVal IncludeAdvanced As Boolean)
        'Functions
        Dim CallbackDelegate As New BaseInspector.CompleteDelegate(AddressOf OnInspectorComplete)

        Trace.WriteLine("Comparing databases")
        ' All options but one follow IncludeAdvanced; the remaining flag is always True.
        SourceDB.CompareThreaded(DestinationDB, IncludeAdvanced, True, IncludeAdvanced, IncludeAdvanced, IncludeAdvanced, CallbackDelegate)
        ' The completion callback does nothing, so the end of the background work is detected only
        ' by this poll. DoEvents keeps the Windows Forms UI responsive while it waits.
        While SourceDB.IsFinished = False
            Application.DoEvents()
        End While
        ' After an abort, no mapped-table commands are added and nothing is backed up.
        If SourceDB.WasAborted() Then Return

        'Lastly, create the DataTable and StoredProcedure objects and add these to the array
        Trace.WriteLine("Loading mapping tables")
        CreateSqlCmdsForMappedTables(CurrentProfile.MappingTables, SourceDB, DestinationDB)
        ' This runs after the mapped-table commands are added, so they are also snapshotted.
        ' ApplyRules restores each command from this snapshot, which stops repeated rule runs from
        ' compounding their edits.
        For Each CurCmd As SqlCommand In DestinationDB.PendingSql
            CurCmd.BackupSql()
        Next

    End Sub

    ''' <summary>
    ''' Left empty on purpose; completion is tracked through IsFinished instead.
    ''' </summary>
    Private Sub OnInspectorComplete(ByVal Success As Boolean)
        'Do nothing - this subclass of BaseInspector class is expected to have full ownership of the object until all actions have ceased.
    End Sub

#End Region

#Region " ScriptSource "

    ''' <summary>
    ''' Source and destination scripts come from the Structure inspectors, while the difference
    ''' script comes from Inspector2.
    ''' </summary>
    Public Sub ScriptSource(ByVal FileName As String)
        ScriptSql(Inspector1Structure, FileName)
    End Sub

#End Region

#Region " ScriptDestination "

    Public Sub ScriptDestination(ByVal FileName As String)
        ScriptSql(Inspector2Structure, FileName)
    End Sub

#End Region

#Region " ScriptDifference "

    Public Sub ScriptDifference(ByVal FileName As String)
        ScriptSql(Inspector2, FileName)
    End Sub

#End Region

#Region " ScriptSql "

    ''' <summary>
    ''' Raised once for each SQL line written, so a listener can keep the UI alive during long
    ''' scripts.
    ''' </summary>
    Public Event DoEvents()

    ''' <summary>
    ''' Scripts the specified SqlCommands to file
    ''' </summary>
    ''' <param name="Inspector">A reference to the base inspector object containing the SqlCommands</param>
    ''' <param name="FileName">The path and file name of the output script</param>
    Private Sub ScriptSql(ByVal Inspector As BaseInspector, ByVal FileName As String)

        'Attempt to create the directory
        Dim Path As String
        Try
            ' GetDirectoryName returns the folder part of the path, which is created if it does
            ' not exist yet.
            Path = System.IO.Path.GetDirectoryName(FileName)
            ' A bare file name has no folder to create; it is written to the current folder.
            If Path <> "" AndAlso System.IO.Directory.Exists(Path) = False Then
                System.IO.Directory.CreateDirectory(Path)
            End If
        Catch ex As Exception
            ' Creation failures are rethrown with a message aimed at the user of the Script
            ' Wizard.
            Throw New Exception("The path '" & Path & "' could not be created. Please try creating manually, then return to the Script Wizard")
        End Try

        'Variables
        Dim Stm As IO.StreamWriter
        Dim OpeningDelim As String = ""
        Dim ClosingDelim As String = ""
        
        'Initialise file for writing
        Select Case CurrentProfile.Type
            Case ConnectionSettings.ProfileTypes.SqlServer
                OpeningDelim = "/*"
                ClosingDelim = "*/"
            Case Else
                'Do nothing
        End Select
        Try
            Stm = IO.File.CreateText(FileName)
            If OpeningDelim <> "" Then
                Stm.WriteLine(OpeningDelim)
                ' The header contains the profile name and the current time, written as day,
                ' abbreviated month, year and 12-hour clock time.
                Stm.WriteLine(CurrentProfile.Name & vbCrLf & Date.Now.ToString("d MMM yyyy, h:mm tt"))
                Stm.WriteLine(ClosingDelim)
                ' A GO line separates the header from the first command.
                Stm.WriteLine("GO" & vbCrLf)
            End If

            'Loop through each pending command and write its stored SQL to file
            Dim SqlCmds As ArrayList = Inspector.SelectedSql
            Dim Len As Integer = SqlCmds.Count
            Dim Ctr As Integer = 0
            For Each SqlCmd As SqlCommand In SqlCmds
                Ctr += 1
                ' Reports progress as a percentage, e.g. the first of 4 commands shows 25%. With
                ' no commands the loop body never runs, so Len is never used as a divisor.
                Trace.WriteLine("Scripting..." & (Ctr / Len).ToString("P"))
                For Each Item As String In SqlCmd.SQL
                    ' Empty statement strings are skipped.
                    If Item <> "" Then
                        Stm.WriteLine(Item)
                        RaiseEvent DoEvents()
                    End If
                Next
                ' Every command ends with a blank line and its own GO, whatever the profile type.
                Stm.WriteLine(vbCrLf)
                Stm.WriteLine("GO" & vbCrLf)
            Next

            Trace.WriteLine("Script saved to " & FileName, "info")
        Catch ex As Exception
            ' Any write failure is rethrown as a new exception that carries only the original
            ' message.
            Throw New Exception("There was an unexpected error: " & ex.Message)
        Finally
            ' The Finally block flushes and closes the file whether or not writing succeeded.
            If Stm Is Nothing = False Then
                Stm.Flush()
                Stm.Close()
            End If
        End Try
    End Sub

#End Region

#Region " Load Source / Destination etc. "

    ''' <summary>
    ''' Returns False only when the connection cannot be opened. A failure during inspection is
    ''' traced, and the function still returns True.
    ''' </summary>
    Public Function LoadSource() As Boolean

        Dim Success As Boolean = True
        'Open database connection
        Try
            Inspector1.OpenConnection()
        Catch ex As Exception
            Success = False
            Trace.WriteLine("Connection to source aborted (" & ex.Message & ")", "error")
        End Try

        If Success = True Then
            Try
                'Inspect source database
                Dim CallbackDelegate As New BaseInspector.CompleteDelegate(AddressOf OnInspectorComplete)
                Inspector1.LoadThreaded(CallbackDelegate)
                While Inspector1.IsFinished = False
                    Application.DoEvents()
                End While
                If Inspector1.WasAborted() = False Then
                    ' The source inspector's results go into Inspector1Structure along the same
                    ' path as Compare, with all advanced options on.
                    LoadDifference(Inspector1, Inspector1Structure, True)
                End If
            Catch ex As Exception
                Trace.WriteLine("The source database could not be inspected: " & ex.Message, "error")
            Finally
                ' The connection is closed in the Finally block even when inspection throws.
                Inspector1.CloseConnection()
            End Try
        End If
        Return Success
    End Function

    ''' <summary>
    ''' Mirrors LoadSource for the destination, feeding Inspector2Structure.
    ''' </summary>
    Public Function LoadDestination() As Boolean

        Dim Success As Boolean = True
        'Open database connection
        Try
            Inspector2.OpenConnection()
        Catch ex As Exception
            Success = False
            Trace.WriteLine("Connection to destination aborted (" & ex.Message & ")", "error")
        End Try

        If Success = True Then
            Try
                'Inspect destination database
                Dim CallbackDelegate As New BaseInspector.CompleteDelegate(AddressOf OnInspectorComplete)
                Inspector2.LoadThreaded(CallbackDelegate)
                While Inspector2.IsFinished = False
                    Application.DoEvents()
                End While
                If Inspector2.WasAborted() = False Then
                    LoadDifference(Inspector2, Inspector2Structure, True)
                End If

            Catch ex As Exception
                Trace.WriteLine("The destination database could not be inspected: " & ex.Message, "error")
            Finally
                Inspector2.CloseConnection()
            End Try
        End If
        Return Success
    End Function

#End Region

#Region " Connect "

    ''' <summary>
    ''' Connects the source and destination databases
    ''' </summary>
    ''' <param name="ResetSource">True to start a new source transaction, False to continue existing transaction</param>
    ''' <param name="ResetDestination">True to start a new destination transaction, False to continue existing transaction</param>
    Public Function Connect(ByVal ResetSource As Boolean, ByVal ResetDestination As Boolean) As Boolean
        'Ensure we have a CurrentProfile object
        If CurrentProfile Is Nothing Then
            ' Checked before anything is disposed, so a missing profile leaves the existing
            ' inspectors untouched.
            Throw New Exception("No CurrentProfile has been set for the Inspector Engine")
        End If

        'Reset the mirror databases
        If ResetSource = True Then
            ' Only Inspector1 is tested before both are disposed. The branches below always create
            ' the live and structure inspectors in pairs.
            If Inspector1 Is Nothing = False Then
                Inspector1.Dispose()
                Inspector1Structure.Dispose()
            End If
        End If
        If ResetDestination = True Then
            If Inspector2 Is Nothing = False Then
                Inspector2.Dispose()
                Inspector2Structure.Dispose()
            End If
        End If

        ' Profile types other than the three listed here create no inspectors.
        Select Case CurrentProfile.Type
            ' An empty workgroup path falls back to System.mdw under the user's application data
            ' folder. The fallback is written back into the profile so later calls reuse it, and
            ' the method throws if that file does not exist.
            Case ConnectionSettings.ProfileTypes.MSAccess
                'Check Access workgroup files
                If CurrentProfile.Source.MsAccessWorkgroup = "" Then
                    'Check default directory for workgroup file
                    CurrentProfile.Source.MsAccessWorkgroup = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Microsoft\Access\System.mdw")
                    If IO.File.Exists(CurrentProfile.Source.MsAccessWorkgroup) = False Then
                        Throw New Exception("Please specify the path to your Microsoft Access Workgroup file (*.mdw) using the '-sourceworkgroup' switch")
                    End If
                    Trace.WriteLine("No workgroup file has been specified - using default at " & CurrentProfile.Source.MsAccessWorkgroup, "info")
                End If
                If CurrentProfile.Destination.MsAccessWorkgroup = "" Then
                    'Check default directory for workgroup file
                    CurrentProfile.Destination.MsAccessWorkgroup = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Microsoft\Access\System.mdw")
                    If IO.File.Exists(CurrentProfile.Destination.MsAccessWorkgroup) = False Then
                        Throw New Exception("Please specify the path to your Microsoft Access Workgroup file (*.mdw) using the '-destinationworkgroup' switch")
                    End If
                    Trace.WriteLine("No workgroup file has been specified - using default at " & CurrentProfile.Destination.MsAccessWorkgroup, "info")
                End If

                'Create the mirror databases
                If ResetSource = True Then
                    ' The live inspector gets the profile's file and credentials, while the
                    ' structure inspector wraps an Access object built with no arguments.
                    Inspector1 = New MSAccessInspector(New MSAccess(CurrentProfile.Source.MsAccessFile, CurrentProfile.Source.MsAccessWorkgroup, CurrentProfile.Source.MsAccessUsername, CurrentProfile.Source.MsAccessPassword))
                    Inspector1Structure = New MSAccessInspector(New MSAccess())
                End If
                If ResetDestination = True Then
                    Inspector2 = New MSAccessInspector(New MSAccess(CurrentProfile.Destination.MsAccessFile, CurrentProfile.Destination.MsAccessWorkgroup, CurrentProfile.Destination.MsAccessUsername, CurrentProfile.Destination.MsAccessPassword))
                    Inspector2Structure = New MSAccessInspector(New MSAccess())
                End If

            Case ConnectionSettings.ProfileTypes.SqlServer
                If ResetSource = True Then
                    Inspector1 = New MSSqlInspector(New MSSqlServer(CurrentProfile.Source.MsSqlServer, CurrentProfile.Source.MsSqlDatabase, CurrentProfile.Source.MsSqlUsername, CurrentProfile.Source.MsSqlPassword, CurrentProfile.Name))
                    Inspector1Structure = New MSSqlInspector(New MSSqlServer())
                End If
                If ResetDestination = True Then
                    Inspector2 = New MSSqlInspector(New MSSqlServer(CurrentProfile.Destination.MsSqlServer, CurrentProfile.Destination.MsSqlDatabase, CurrentProfile.Destination.MsSqlUsername, CurrentProfile.Destination.MsSqlPassword, CurrentProfile.Name))
                    Inspector2Structure = New MSSqlInspector(New MSSqlServer())
                End If

            Case ConnectionSettings.ProfileTypes.MySql
                If ResetSource = True Then
                    Inspector1 = New MySqlInspector(New MySql(CurrentProfile.Source.MySqlServer, CurrentProfile.Source.MySqlDatabase, CurrentProfile.Source.MySqlPort, CurrentProfile.Source.MySqlUsername, CurrentProfile.Source.MySqlPassword))
                    Inspector1Structure = New MySqlInspector(New MySql())
                End If
                If ResetDestination = True Then
                    Inspector2 = New MySqlInspector(New MySql(CurrentProfile.Destination.MySqlServer, CurrentProfile.Destination.MySqlDatabase, CurrentProfile.Destination.MySqlPort, CurrentProfile.Destination.MySqlUsername, CurrentProfile.Destination.MySqlPassword))
                    Inspector2Structure = New MySqlInspector(New MySql())
                End If

        End Select
        ' Always returns True; every failure surfaces as an exception instead.
        Return True
    End Function

#End Region

#Region " Apply Rules to Sql "

    ''' <summary>
    ''' Each public overload picks the inspector whose pending commands are filtered. The ByRef
    ''' counters are added to rather than reset, so the caller must initialise them.
    ''' </summary>
    Public Overloads Sub ApplyRulesToDifference(ByVal MaximumRules As Integer, ByRef SqlCommandCount As Hashtable, ByRef RulesApplied As Integer, ByRef IgnoredItems As Integer)
        ApplyRules(Inspector2, MaximumRules, SqlCommandCount, RulesApplied, IgnoredItems)
    End Sub

    Public Overloads Sub ApplyRulesToSource(ByVal MaximumRules As Integer, ByRef SqlCommandCount As Hashtable, ByRef RulesApplied As Integer, ByRef IgnoredItems As Integer)
        ApplyRules(Inspector1Structure, MaximumRules, SqlCommandCount, RulesApplied, IgnoredItems)
    End Sub

    Public Overloads Sub ApplyRulesToDestination(ByVal MaximumRules As Integer, ByRef SqlCommandCount As Hashtable, ByRef RulesApplied As Integer, ByRef IgnoredItems As Integer)
        ApplyRules(Inspector2Structure, MaximumRules, SqlCommandCount, RulesApplied, IgnoredItems)
    End Sub

    Private Overloads Sub ApplyRules(ByVal Inspector As BaseInspector, ByVal MaximumRules As Integer, ByRef SqlCommandCount As Hashtable, ByRef RulesApplied As Integer, ByRef IgnoredItems As Integer)
        ' Returns silently, leaving the counters unchanged, when there is no inspector or no
        ' profile.
        If Inspector Is Nothing Then Exit Sub
        If CurrentProfile Is Nothing Then Exit Sub

        'Apply the rules to each pending command
        For Each SqlCmd As SqlCommand In Inspector.PendingSql
            Try
                'Wipe any previous notes
                SqlCmd.ReplaceTextRuleMsg = New Text.StringBuilder(vbCrLf, 100, True)
                SqlCmd.Ignore = False
                SqlCmd.RestoreOriginalSql()

                'Apply each exclusion rule to the property raising the rule as necessary
                Dim RuleCount As Integer = 0
                For Each Rule As BaseRule In CurrentProfile.Rules
                    ' MaximumRules caps how many rules run on each command. For example, with a
                    ' cap of 2 and 3 rules, the first two run and the third triggers the trace,
                    ' and that message repeats for every command.
                    If MaximumRules > RuleCount Then
                        If Rule.Apply(SqlCmd) = True Then
                            ' This counts rule applications across all commands, not distinct
                            ' rules: 2 rules matching 5 commands adds 10.
                            RulesApplied += 1
                        End If
                        RuleCount += 1
                    Else
                        Trace.WriteLine("The Rules Wizard has aborted as the number of rules exceeds that allowed by your license", "error")
                        Exit For
                    End If
                Next

                'Count the commands that are not ignored
                If SqlCmd.Ignore = False Then
                    ' A missing Hashtable key reads as Nothing, which CType turns into 0, so the
                    ' first command of a type stores 1.
                    SqlCommandCount(SqlCmd.Type) = CType(SqlCommandCount(SqlCmd.Type), Integer) + 1
                Else
                    IgnoredItems += 1
                End If
            Catch ex As Exception
                ' A failing command is traced and skipped, and none of the counters change for it.
                Trace.WriteLine("The rule could not be applied: " & ex.Message, "error")
            End Try
        Next

        ' The message reports the cumulative total, including any count the caller passed in.
        Select Case RulesApplied
            Case 0 : Trace.WriteLine("No rules were applied")
            Case 1 : Trace.WriteLine("One rule was applied to the result set")
            Case Else : Trace.WriteLine(CType(RulesApplied, String) & " rules were applied to the result set")
        End Select

    End Sub

#End Region

#Region " CreateSqlCmdsForMappedTables "

    ''' <summary>
    ''' For each mapped table, builds insert statements from the source rows and from the
    ''' destination rows and compares them. When they differ, it queues a delete-then-insert command
    ''' on the destination inspector.
    ''' </summary>
    Private Sub CreateSqlCmdsForMappedTables(ByVal MappedTables As ArrayList, ByVal SourceDB As BaseInspector, ByVal DestinationDB As BaseInspector)
        Dim DestinationSqlCmd As SqlCommand
        For Each MappedTableDetails As Profile.MappedTable In MappedTables
            DestinationSqlCmd = Nothing
            Try
                ' Source rows are read from the source but formatted by the destination
                ' connection, so both command lists use the same text and can be compared
                ' directly.
                Dim SourceSqlCmd As SqlCommand = GetRowsForMappedTable(MappedTableDetails, SourceDB.GetConnection(), DestinationDB.GetConnection())
                Try
                    ' Any failure reading the destination leaves DestinationSqlCmd as Nothing,
                    ' which below counts as a difference.
                    DestinationSqlCmd = GetRowsForMappedTable(MappedTableDetails, DestinationDB.GetConnection(), DestinationDB.GetConnection())
                Catch ex As Exception
                    'Do nothing - no mapped data is fine also
                End Try

                'Check whether the source data differs from the destination data
                Dim DifferenceExists As Boolean = False
                ' Statements are matched by exact text, and a single unmatched source statement is
                ' enough to mark a difference. For example, source rows A, B against destination
                ' rows A, B, C give no difference.
                If SourceSqlCmd Is Nothing = False Then
                    If DestinationSqlCmd Is Nothing = False Then
                        For Each Item As String In SourceSqlCmd.SQL
                            Dim ItemFound As Boolean = False
                            For Each DestinationItem As String In DestinationSqlCmd.SQL
                                If Item = DestinationItem Then
                                    ItemFound = True
                                    Exit For
                                End If
                            Next
                            If ItemFound = False Then
                                DifferenceExists = True
                                Exit For
                            End If
                        Next
                    Else
                        DifferenceExists = True
                    End If
                End If

                If DifferenceExists = True Then
                    ' An empty source table queues nothing, even when the destination holds rows.
                    If SourceSqlCmd.SQL.Count > 0 Then
                        ' The delete is inserted at index 0, so the script clears the destination
                        ' table before any row is inserted.
                        SourceSqlCmd.SQL.Insert(0, "delete from " & DestinationDB.GetConnection().FormatTableName(MappedTableDetails.Name, MappedTableDetails.Owner))
                        SourceSqlCmd.DescriptionOfCurrentObject.Append("Any data currently in this table will be deleted from the destination database")
                        SourceSqlCmd.UserComment.Append("Warning: running this SQL will clear all existing data from the destination table. Proceed with caution")
                        ' Adding the command to PendingSql means it is backed up in LoadDifference
                        ' and later passes through the rules like any other command.
                        DestinationDB.PendingSql.Add(SourceSqlCmd)
                    End If
                End If
            Catch ex As Exception
                ' A failure is traced for this table only, and the loop goes on with the next
                ' mapped table.
                Trace.WriteLine("Could not check mapped table '" & MappedTableDetails.Name & "': " & ex.Message, "error")
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Produces one MirrorData command holding one insert statement per row of the table read
    ''' through SourceDB. Names and values are formatted by DestinationDB.
    ''' </summary>
    Private Function GetRowsForMappedTable(ByVal T As Profile.MappedTable, ByVal SourceDB As BaseDatabase, ByVal DestinationDB As BaseDatabase) As SqlCommand
        'Generate sql for inserting the rows in the required table
        Dim SqlCmd As New SqlCommand(SqlCommand.SqlCommandTypes.MirrorData, "Mirror data in " & T.Name & " table", "Mirror data in " & T.Name & " table", "")
        ' Reads every row of the table.
        Dim Dt As DataTable = SourceDB.GetDT("select * from " & SourceDB.FormatTableName(T.Name, T.Owner), False)

        'Now get an array containing all the columns
        Dim Cols As ArrayList = SourceDB.db_GetColumns(T.Name, T.Owner, "")

        For Each R As DataRow In Dt.Rows
            Dim Cmd As String
            Dim ColsList As New Text.StringBuilder(", ", 100, True)
            Dim ValsList As New Text.StringBuilder(", ", 100, True)
            Dim CurVal As String
            For I As Integer = 0 To Dt.Columns.Count - 1
                'Iterate through each column in the table
                Dim C As DataColumn = Dt.Columns(I)
                ' Column names are lower-cased on both sides, so the match against the schema
                ' columns ignores case.
                Dim ColNm As String = C.ColumnName.ToLower
                Dim ColumnType As ColumnTypes = ColumnTypes.none

                'First get a matching column object for the current column (Hack)
                For Each CurCol As Column In Cols
                    If CurCol.Name().ToLower = ColNm Then
                        ColumnType = CurCol.SQLColumnType
                        Exit For
                    End If
                Next
                ' A column with no known type aborts the whole table; the caller catches this
                ' exception.
                If ColumnType = ColumnTypes.none Then Throw New Exception("The mapped data could not be added because no column type could be found for column '" & ColNm & "'")

                ' The lower-cased name is the one written into the insert. The column and value
                ' lists are built in the same order, so their positions line up.
                ColsList.Append(DestinationDB.FormatColumnName(ColNm))
                ' A null value is written as the literal NULL, which bypasses FormatFieldValue.
                If R.IsNull(I) Then
                    ValsList.Append("NULL")
                    Continue For
                End If
                ' Every non-null value is converted to a string before the destination formats it
                ' for the column's type.
                CurVal = CType(R.Item(I), String)
                ValsList.Append(DestinationDB.FormatFieldValue(CurVal, ColumnType))
            Next

            Cmd = "insert into " & DestinationDB.FormatTableName(T.Name, T.Owner) & "(" & ColsList.ToString & ") values (" & ValsList.ToString & ")"
            SqlCmd.SQL.Add(Cmd)
        Next

        'Return the SqlCommand object
        Return SqlCmd
    End Function

#End Region

End Class
End Namespace
