' Drives the inspector window's main workflow: deferred start-up, loading the source and
' destination schemas, comparing them, applying rules, and scripting or running the resulting SQL
' commands. A button or load event checks the shared IsRunning flag, saves the profile, connects
' the Engine, then calls a loader that fills one of three result lists from an Engine inspector.
' IsRunning is the only cancellation signal, and it is checked between stages. Re-entry is
' possible because ShowResultPane and RunSelectedItem call Application.DoEvents. So each entry
' point first asks whether to stop the activity already running.
Imports SydaRa.DB
Imports SydaRa.Forms
Imports DBInspectorLicense.DBInspectorLicenseGenerator
Imports System.DBNull
Imports System.IO

Partial Public Class ConsoleForm
    Inherits System.Windows.Forms.Form

    Private Sub Console_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The toolbar stays disabled until Initialise re-enables it in its Finally block. This
            ' blocks actions before the lists and profiles are set up.
            Cursor.Current = Cursors.WaitCursor
            Me.SystemWorking1.Visible = False
            Me.ToolBar1.Enabled = False
            ' A short timer defers Initialise until after Load returns, so the form can appear
            ' before the slower set-up runs. Initialise stops and disposes this timer, so it fires
            ' only once.
            Dim Tmr As New Timer
            Tmr.Interval = 100
            AddHandler Tmr.Tick, AddressOf Initialise
            Tmr.Start()
        Catch ex As Exception
            Trace.WriteLine("The application may not have loaded correctly: " & ex.Message, "error")
        End Try
    End Sub

    ''' <summary>
    ''' Slides TxtTrace in 15-pixel steps, either down below the results group or up to the group's
    ''' top, and then snaps it exactly into place. Example: Top=100 and target 160 give three steps
    ''' to 145; the gap is then 15, so the loop returns, and Finally sets Top to 160.
    ''' </summary>
    Private Sub ShowResultPane(ByVal ShowResults As Boolean)

        Me.GBResults.Visible = ShowResults
        Dim Bottom As Integer = 0
        Dim Anchor As AnchorStyles

        Try
            ' TxtTrace is anchored without Top while it moves, so a resize during DoEvents does
            ' not stretch it. The final anchor is applied in Finally.
            Me.TxtTrace.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom
            If ShowResults Then
                Bottom = Me.GBResults.Top + Me.GBResults.Height + 10
                Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom
            Else
                Bottom = Me.GBResults.Top
                Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom Or AnchorStyles.Top
            End If
            Dim Counter As Integer = 0

            ' When Top already equals Bottom, the sign chosen here does not matter, because the
            ' loop body never runs.
            Dim Increment As Integer = IIf(Bottom > Me.TxtTrace.Top, 15, -15)
            While Math.Abs(Me.TxtTrace.Top - Bottom) > 0
                Counter += 1
                ' The counter caps the animation at 100 steps, so an unreachable target cannot
                ' hang the UI. Finally still snaps TxtTrace into place.
                If Counter > 100 Then Exit While
                ' A Return inside Try still runs Finally, which covers the last partial step.
                If Math.Abs(Me.TxtTrace.Top - Bottom) <= 15 Then Return
                Me.TxtTrace.Top += Increment
                Application.DoEvents()
                System.Threading.Thread.Sleep(5)
            End While
        Catch ex As Exception
            'Do nothing
        Finally
            Me.TxtTrace.Top = Bottom
            Me.TxtTrace.Anchor = Anchor
            ' The height is recomputed from the form height, so the trace box fills the remaining
            ' space whichever position was chosen.
            Me.TxtTrace.Height = Me.Height - Me.TxtTrace.Top - 80

        End Try


    End Sub

    Private Sub SetTitle()
        ' There is no Case Else, so any other license version leaves the title unchanged.
        Select Case [Global].License.Version
            Case DBInspectorVersion.VeryDBInspector : Me.Text = "Very Simple Database Inspector (Unregistered)"
            Case DBInspectorVersion.VeryDBInspectorPlus : Me.Text = "Very Simple Database Inspector"
            Case DBInspectorVersion.SydaRaDBInspector : Me.Text = "Nimbus Database Inspector, Professional Edition"
        End Select
    End Sub

    ''' <summary>
    ''' Obj is the timer that raised Tick. Passing Nothing lets the method be called directly
    ''' without a timer to dispose.
    ''' </summary>
    Private Sub Initialise(ByVal Obj As Object, ByVal e As System.EventArgs)
        Try
            If Obj IsNot Nothing Then
                DirectCast(Obj, Timer).Stop()
                DirectCast(Obj, Timer).Dispose()
            End If
            ShowResultPane(False)
            ShowCommandLineInstructions()
            Me.LstResults.ColumnTypes(0) = SydaRa.Forms.Controls.ListView.ColumnType.Text
            Me.LstResults.ColumnTypes(1) = SydaRa.Forms.Controls.ListView.ColumnType.Integer
            Me.LstSource.ColumnTypes(0) = SydaRa.Forms.Controls.ListView.ColumnType.Text
            Me.LstSource.ColumnTypes(1) = SydaRa.Forms.Controls.ListView.ColumnType.Integer
            Me.LstDestination.ColumnTypes(0) = SydaRa.Forms.Controls.ListView.ColumnType.Text
            Me.LstDestination.ColumnTypes(1) = SydaRa.Forms.Controls.ListView.ColumnType.Integer
            ' The tabs are selected in turn, so TPConnection is the one left showing.
            Me.TabOptions.SelectedTab = TPRules
            Me.TabOptions.SelectedTab = TPMappingTables
            Me.TabOptions.SelectedTab = TPConnection
            SetTitle()

            Trace.WriteLine("Initialising")
            LoadExistingProfiles(True)
            LoadExistingCommandLines()
            BindRuleTypes()


        Catch ex As Exception
            Trace.WriteLine(ex.ToString, "error")
        Finally
            ' This runs even if set-up failed, so the toolbar disabled in Console_Load is always
            ' given back.
            Me.ToolBar1.Enabled = True
            Cursor.Current = Cursors.Default
        End Try
#Region "Check for new updates"
        ' The update reminder is isolated in its own Try. An unparsable stored value only writes
        ' an info trace and cannot disturb start-up.
        Try
            Dim LastChecked As String = [Global].Settings.GetSetting(Settings.Keys.WhenLastUpdateChecked, "")
            Dim Lastdate As Date
            ' On the first run, today is stored, so the reminder first appears a month later
            ' rather than straight away.
            If LastChecked = "" Then
                Lastdate = Date.Now
                [Global].Settings.SetSetting(Settings.Keys.WhenLastUpdateChecked, Lastdate.ToString("d MMM yyyy"))
            Else
                Lastdate = CDate(LastChecked)
            End If
            ' The highlight is shown only when the stored date is more than one month old.
            If Lastdate < Date.Now.AddMonths(-1) Then
                Highlight.ShowHighlight(Me, Me.BtnCheckForUpdates, Highlight.HighlightAlign.Below, "You last checked for updates on " & Lastdate.ToString("d MMM yyyy") & ". Regular checks are recommended here...", True)
            End If
        Catch ex As Exception
            Trace.WriteLine("Please check for new updates via the Help menu", "info")
        End Try
#End Region

    End Sub

    Private Sub BindRuleTypes()
        Try
            ' The menu is cleared first, so calling this again does not duplicate the entries.
            Me.MIApplyRule.MenuItems.Clear()
            Dim Rules As ArrayList = SydaRa.DB.DBInspector.Rules.BaseRule.LoadRulesFromAssembly
            For Each r As SydaRa.DB.DBInspector.Rules.BaseRule In Rules
                Dim MI As New MenuItem
                ' Every item shares MIApplyRule_Click and carries only the rule's FriendlyName as
                ' its text.
                MI.Text = r.FriendlyName
                AddHandler MI.Click, AddressOf MIApplyRule_Click
                Me.MIApplyRule.MenuItems.Add(MI)
            Next
        Catch ex As Exception
            Trace.WriteLine("The rule types could not be bound to the interface (" & ex.Message & ")", "error")
        End Try
    End Sub

#Region "Main actions"

    Private Sub BtnStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnStop.Click
        If Not IsRunning Then Exit Sub
        ' This only clears the flag. Work already in progress finishes its current stage;
        ' BtnStart_Click then sees the flag at its next check and stops.
        IsRunning = False
    End Sub

    Private Sub BtnStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnStart.Click


        ' Cancel leaves before the Try, so the running comparison keeps its flags and pane.
        If IsRunning Then
            Dim Ans As MsgBoxResult = MsgBox("The Database Inspector is already running.  Would you like to stop the current activity and restart?", MsgBoxStyle.OkCancel, "Stop current activity")
            If Ans = MsgBoxResult.Ok Then
                ' Clearing IsRunning here makes the older run stop at its next check while this
                ' call carries on.
                Me.BtnStop_Click(Nothing, Nothing)
                Trace.WriteLine("Restarting...")
            Else
                Exit Sub
            End If
        End If
        Try
            Dim Valid As Boolean = SaveCurrentProfile()
            ' Exiting inside Try still runs Finally, so the result pane is shown again and
            ' IsRunning is cleared.
            If Valid = False Then Exit Sub


            ' The two flags choose the sides to connect. Both are set here, while the single-side
            ' loaders pass (True, False) for source and (False, True) for destination.
            Engine.Connect(True, True)
            Me.IsRunning = True
            ShowResultPane(False)
            Me.TabOptions.SelectedTab = TPConnection
            Me.TxtSearchSource.Text = ""
            Me.TxtSearchDestination.Text = ""
            Me.TxtTrace.Focus()
            Cursor.Current = Cursors.WaitCursor
            Me.TxtTrace.Text = ""
            Me.TxtPreview.Clear()
            Me.LstResults.Items.Clear()
            Me.LstSource.Items.Clear()
            Me.LstDestination.Items.Clear()
            Highlight.ShowHighlight(Me, Me.BtnStart, Highlight.HighlightAlign.Above, "Your databases are being compared", False)
            ' The source load hides the pane without reopening it. The destination load then
            ' reopens it.
            Valid = LoadSource(True, False)
            If Valid = False Then Exit Sub
            ' Each stage is followed by a flag check, so Stop or a restart takes effect between
            ' stages.
            If IsRunning = False Then Exit Sub
            Valid = LoadDestination(False, True)
            If Valid = False Then Exit Sub
            If IsRunning = False Then Exit Sub
            Engine.Compare(True)
            If IsRunning = False Then Exit Sub
            ApplyRules()
            ' The count is read after ApplyRules has reloaded LstResults, so it reflects
            ' differences after the rules.
            If Me.LstResults.Items.Count = 0 Then
                Highlight.ShowHighlight(Me, Me.PBFilterResults, Highlight.HighlightAlign.Right, "No synchronization is required", False)
            Else
                Highlight.ShowHighlight(Me, Me.PBFilterResults, Highlight.HighlightAlign.Right, "The database differences are highlighted here", False)
            End If
            ' Tab indices match the loaders: 0 for results, 1 for source (LoadSource) and 2 for
            ' destination (LoadDestination).
            Me.TabResults.SelectedIndex = 0
            Me.LstResults.Focus()

        Catch ex As Exception
            Trace.WriteLine(ex.Message, "error")
            MsgBox(ex.Message)
        Finally
            Me.ShowResultPane(True)
            Cursor.Current = Cursors.Default
            ' Resetting this makes RunSelectedItem show the countdown again after each new
            ' comparison in the unregistered version.
            Me.HasShownRegistrationPrompt = False
            Me.IsRunning = False
        End Try
    End Sub

    ''' <summary>
    ''' Reloads only the destination when the destination control raises LoadDatabase. There is no
    ''' Catch, so an exception from SaveCurrentProfile or Connect reaches the event raiser, though
    ''' Finally still clears IsRunning.
    ''' </summary>
    Private Sub LoadDestination() Handles Destination.LoadDatabase


        If IsRunning Then
            Dim Ans As MsgBoxResult = MsgBox("The Database Inspector is already running.  Would you like to stop the current activity and restart?", MsgBoxStyle.OkCancel, "Stop current activity")
            If Ans = MsgBoxResult.Ok Then
                Me.BtnStop_Click(Nothing, Nothing)
                Trace.WriteLine("Restarting...")
            Else
                Exit Sub
            End If
        End If
        Try
            If SaveCurrentProfile() = False Then Exit Sub
            Engine.Connect(False, True)
            IsRunning = True
            Me.LoadDestination(True, True)
        Finally
            IsRunning = False
        End Try

    End Sub
    ''' <summary>
    ''' Returns Engine.LoadDestination's result and fills LstDestination only on success. Exceptions
    ''' are reported to the user and turned into False, and the pane is reopened in Finally, even on
    ''' failure, when OpenResults is set.
    ''' </summary>
    Private Function LoadDestination(ByVal CloseResults As Boolean, ByVal OpenResults As Boolean) As Boolean
        Try
            If CloseResults Then ShowResultPane(False)
            Me.TxtSearchDestination.Text = ""
            Me.TxtTrace.Focus()
            Cursor.Current = Cursors.WaitCursor
            Me.TxtPreview.Clear()
            Highlight.ShowHighlight(Me, Me.Destination.PBSearch, Highlight.HighlightAlign.Left, "Interrogating destination database", False)
            Dim Result As Boolean = Engine.LoadDestination
            If Result Then
                LoadInspectorToListBox(Me.LstDestination, Engine.Inspector2Structure, False, True, Nothing, "")
                Me.TabResults.SelectedIndex = 2
            End If
            Return Result
        Catch ex As Exception
            Trace.WriteLine("Your destination database could not be loaded: " & ex.Message, "error")
            MsgBox("Your destination database could not be loaded: " & ex.Message, MsgBoxStyle.OkOnly, "Database Inspector")
            Return False
        Finally
            If OpenResults Then ShowResultPane(True)
            Cursor.Current = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' The source counterpart of the destination handler. It connects only the source side and runs
    ''' the same confirm, save, load and clear-flag sequence.
    ''' </summary>
    Private Sub LoadSource() Handles Source.LoadDatabase

        If IsRunning Then
            Dim Ans As MsgBoxResult = MsgBox("The Database Inspector is already running.  Would you like to stop the current activity and restart?", MsgBoxStyle.OkCancel, "Stop current activity")
            If Ans = MsgBoxResult.Ok Then
                Me.BtnStop_Click(Nothing, Nothing)
                Trace.WriteLine("Restarting...")
            Else
                Exit Sub
            End If
        End If
        Try
            If SaveCurrentProfile() = False Then Exit Sub
            Engine.Connect(True, False)
            Me.IsRunning = True
            Me.LoadSource(True, True)
        Finally
            Me.IsRunning = False
        End Try

    End Sub
    ''' <summary>
    ''' Mirrors LoadDestination for the source side. It fills LstSource from Inspector1Structure and
    ''' selects tab 1 on success.
    ''' </summary>
    Private Function LoadSource(ByVal CloseResults As Boolean, ByVal OpenResults As Boolean) As Boolean
        Try
            If CloseResults Then ShowResultPane(False)
            Me.TxtSearchSource.Text = ""
            Me.TxtTrace.Focus()
            Cursor.Current = Cursors.WaitCursor
            Me.TxtPreview.Clear()
            Highlight.ShowHighlight(Me, Me.Source.PBSearch, Highlight.HighlightAlign.Below, "Interrogating source database", False)
            Dim Result As Boolean = Engine.LoadSource
            If Result Then
                LoadInspectorToListBox(Me.LstSource, Engine.Inspector1Structure, False, True, Nothing, "")
                Me.TabResults.SelectedIndex = 1
            End If
            Return Result
        Catch ex As Exception
            Trace.WriteLine("Your source database could not be loaded: " & ex.Message, "error")
            MsgBox("Your source database could not be loaded: " & ex.Message, MsgBoxStyle.OkOnly, "Database Inspector")
            Return False
        Finally
            If OpenResults Then ShowResultPane(True)
            Cursor.Current = Cursors.Default
        End Try
    End Function
   

    Private Sub OnInspectorComplete(ByVal Success As Boolean)

    End Sub

    Private Sub OnDBLst_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LstSource.SelectedIndexChanged, LstDestination.SelectedIndexChanged
        Dim Ctrl As ListView = sender
        If Ctrl.SelectedItems.Count <> 1 Then Exit Sub

    End Sub


    ''' <summary>
    ''' Passes the same Results table instance to all three rule passes, in the order difference,
    ''' destination, source. It then reloads all three lists so rule effects become visible.
    ''' </summary>
    Private Sub ApplyRules()
        Dim NumRecords As Integer = 0
        Dim Results As New Hashtable
        Dim NumRules As Integer = 0
        Engine.ApplyRulesToDifference(MaximumRules, Results, NumRecords, NumRules)
        Engine.ApplyRulesToDestination(MaximumRules, Results, NumRecords, NumRules)
        Engine.ApplyRulesToSource(MaximumRules, Results, NumRecords, NumRules)

        ' The results list is built from Inspector2, while the destination list uses
        ' Inspector2Structure.
        LoadInspectorToListBox(Me.LstResults, Engine.Inspector2, False, True, Nothing, "")
        LoadInspectorToListBox(Me.LstSource, Engine.Inspector1Structure, False, True, Nothing, "")
        LoadInspectorToListBox(Me.LstDestination, Engine.Inspector2Structure, False, True, Nothing, "")

    End Sub

    Private Sub ScriptSql()
        Dim Lst As ListView = CurrentResultList()
        If Lst Is Nothing Then Exit Sub
        ' The unregistered version is refused here, before any selection check.
        If [Global].License.Version = DBInspectorVersion.VeryDBInspector Then
            MsgBox("The ability to create a sql script is only available to registered users. Please visit www.nimbustools.example to enquire about upgrading", MsgBoxStyle.OkOnly, "Please Upgrade")
        Else
            If Lst.SelectedItems.Count = 0 Then
                MsgBox("Please select the items you wish to script.  To select multiple items, hold down the control (Ctl) key while selecting", MsgBoxStyle.OkOnly, "Script Wizard")
            Else
                ' An open-file dialog is used as a save dialog. With CheckFileExists and
                ' CheckPathExists off, a new name can be typed, and the overwrite question is
                ' asked in OnScriptFileSelected.
                Dim SD As New OpenFileDialog
                With SD
                    .Title = "Where would you like to save this script file?"
                    ' All the scripting work happens in the FileOk handler while the dialog is
                    ' still open, so the return value of ShowDialog is ignored.
                    AddHandler .FileOk, AddressOf OnScriptFileSelected
                    .Multiselect = False
                    .CheckPathExists = False
                    .CheckFileExists = False
                    .AddExtension = True
                    .Filter = ".sql|*.sql"
                    Try
                        ' The last script path is pre-filled. Any settings failure just leaves the
                        ' name blank.
                        Dim LastFile As String = CType([Global].Settings.GetSetting(Settings.Keys.SqlScriptFileName, ""), String)
                        If LastFile <> "" Then .FileName = LastFile
                    Catch ex As Exception
                        'Do nothing here
                    End Try
                    Try
                        .ShowDialog()
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Script Wizard")
                    End Try
                End With
            End If
        End If
    End Sub

    Private Sub OnScriptFileSelected(ByVal Obj As Object, ByVal E As System.ComponentModel.CancelEventArgs)
        ' Runs in the dialog's FileOk. Returning without setting Cancel lets the dialog close
        ' whatever happened.
        If E.Cancel Then Exit Sub
        Dim FI As FileInfo
        Dim Insp As SydaRa.DB.DBInspector.BaseInspector
        Dim Lst As ListView = CurrentResultList()
        ' Each list is tied to its own inspector and its own Engine script call further down, so
        ' the two mappings must be kept in step.
        If Lst Is LstResults Then
            Insp = Engine.Inspector2
        ElseIf Lst Is LstSource Then
            Insp = Engine.Inspector1Structure
        ElseIf Lst Is LstDestination Then
            Insp = Engine.Inspector2Structure
        End If
        If Lst Is Nothing Then Exit Sub
        Try
            FI = New FileInfo(DirectCast(Obj, OpenFileDialog).FileName)
        Catch ex As Exception
            MsgBox("An invalid filename was given", MsgBoxStyle.OkOnly, "Script Wizard")
            Exit Sub
        End Try
        Try
            ' The path is remembered before the overwrite question, so it is kept even if the user
            ' declines.
            [Global].Settings.SetSetting(Settings.Keys.SqlScriptFileName, FI.FullName)
        Catch ex As Exception
            'Do nothing here
        End Try
        If FI.Exists Then
            If MsgBox("The specified file already exists. Overwrite?", MsgBoxStyle.YesNo, "Script Wizard") = MsgBoxResult.No Then Exit Sub
        End If
        Try
            Cursor.Current = Cursors.WaitCursor
            ' Clearing every pending command first means only the rows highlighted now are
            ' scripted, not ones left marked from earlier.
            For Each sql As SydaRa.DB.DBInspector.DBEntities.SqlCommand In Insp.PendingSql
                sql.IsSelected = False ' We cant assume that the user just wants to perform the selected command only
            Next
            For Each Item As ListViewItem In Lst.SelectedItems
                ' Each list row's Tag must hold its SqlCommand. Marking IsSelected here is what
                ' the Engine script call reads.
                Dim SQL As SydaRa.DB.DBInspector.DBEntities.SqlCommand = Item.Tag
                SQL.IsSelected = True
            Next
            If Lst Is LstResults Then
                Engine.ScriptDifference(FI.FullName)
            ElseIf Lst Is LstSource Then
                Engine.ScriptSource(FI.FullName)
            ElseIf Lst Is LstDestination Then
                Engine.ScriptDestination(FI.FullName)
            End If
            MsgBox("Your script was successfully saved to " & FI.FullName, MsgBoxStyle.OkOnly, "Script Wizard Successfully Completed")
            Trace.WriteLine("Scripting complete", "info")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Script Wizard Failed")
            Trace.WriteLine(ex.Message, "error")
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Runs the selected commands against the connection from Engine.Inspector2, colouring each row
    ''' green or red. It then moves the selection to the row after the last one run, so repeated
    ''' double-clicks step down the list.
    ''' </summary>
    Private Sub RunSelectedItem()
        Dim Lst As ListView = CurrentResultList()
        If Lst Is Nothing Then Exit Sub
        If Lst.SelectedItems.Count = 0 Then
            MsgBox("Please select the items you wish to run", MsgBoxStyle.OkOnly, "No items are selected...")
            Exit Sub
        End If
        ' The countdown appears at most once per comparison, because the flag is set in Finally
        ' even if the form fails.
        If [Global].License.Version = DBInspectorVersion.VeryDBInspector AndAlso Not Me.HasShownRegistrationPrompt Then
            Dim CDF As CountdownForm = Nothing
            Try
                CDF = New CountdownForm
                CDF.ShowDialog()
            Catch ex As Exception
                ' Do nothing here
            Finally
                If CDF IsNot Nothing Then CDF.Dispose()
                Me.HasShownRegistrationPrompt = True
            End Try
        End If
        Dim Dest2 As SydaRa.DB.BaseDatabase = Nothing
        Try
            Cursor.Current = Cursors.WaitCursor
            ' One connection is opened for all selected items and closed in the outer Finally.
            Dest2 = Engine.Inspector2.GetConnection
            Dest2.OpenConnection()
            Dim SelectedIndex As Integer = 0
            For Each Item As ListViewItem In Lst.SelectedItems
                SelectedIndex = Lst.Items.IndexOf(Item)
                Dim SQL As SydaRa.DB.DBInspector.DBEntities.SqlCommand = Item.Tag

                Try
                    ' Lines run in order and blank ones are skipped. The first failing line
                    ' abandons the rest of that command, but later selected items still run.
                    For Each Line As String In SQL.SQL
                        If Line <> "" Then
                            Trace.WriteLine(Line)
                            Dest2.RunSQL(Line)
                            Application.DoEvents()
                        End If
                    Next
                    Item.ForeColor = Color.Green
                    SQL.LastError = ""
                Catch ex As Exception
                    SQL.LastError = ex.Message
                    Item.ForeColor = Color.Red
                    Trace.WriteLine(ex.Message, "error")
                Finally
                    ' HasBeenRun is set on both success and failure, with LastError telling the
                    ' two apart.
                    SQL.HasBeenRun = True
                    Item.Selected = False
                    ' Repaints and handles input between commands. Stop and other buttons can
                    ' therefore fire mid-run.
                    Application.DoEvents()
                End Try

            Next

            Try
                ' Example: with rows 0 to 4 and row 2 last run, row 3 becomes selected. When the
                ' last row was run, nothing is selected.
                If SelectedIndex < Lst.Items.Count - 1 Then
                    Lst.Items(SelectedIndex + 1).Selected = True
                End If
            Catch ex As Exception
                'Do nothing here
            End Try
        Finally
            Cursor.Current = Cursors.Default
            If Dest2 IsNot Nothing Then Dest2.CloseConnection()
            ' The list is repainted, so the new row colours appear immediately.
            Lst.Update()
        End Try


    End Sub


    ''' <summary>
    ''' Double-clicking a row and the Run SQL menu item share the same run path.
    ''' </summary>
    Private Sub LstResults_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LstResults.DoubleClick, MIRunSql.Click
        RunSelectedItem()
    End Sub
#End Region

End Class
