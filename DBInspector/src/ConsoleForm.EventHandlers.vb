' Event handlers for the main console form. They create and delete saved profiles, handle keyboard
' and menu commands, and edit pending SQL commands. They also filter and search the result lists,
' turn a selected command into a rule, and launch external command lines against a selected
' command. LoadInspectorToListBox fills each list from an inspector's PendingSql and stores the
' SqlCommand in each item's Tag, which the edit, rule and command-line handlers read back.
' Profiles, CurrentProfile, CommandLines and DefaultCommandLine are shared form state that these
' handlers change and then persist through SaveCurrentProfile and SaveCommandLinesToDisk.
#Region " Imports "

Imports System.IO
Imports System.Xml
Imports System.Reflection
Imports System.Text
Imports System.Text.RegularExpressions
Imports SydaRa.Forms
Imports SydaRa.IO
Imports SydaRa.DB
Imports SydaRa.Objects
Imports SydaRa.DB.DBInspector
Imports SydaRa.DB.DBInspector.DBEntities
Imports SydaRa.DB.DBInspector.DBEntities.SqlCommand
Imports SydaRa.DB.DBInspector.Rules

Imports LicenseManager
Imports DBInspectorLicense

#End Region

' Methods on the main form
' -------------------------

Partial Public Class ConsoleForm
    Inherits System.Windows.Forms.Form

#Region " Profile handlers "

    ''' <summary>
    ''' Creates a profile only while Profiles.Count is below MaximumSavedProfiles. Every new profile
    ''' starts with one Ignore rule that skips create and update stored procedure commands whose
    ''' object name starts with "dt_". The profile is added to Profiles before LoadProfile shows it.
    ''' </summary>
    Private Sub BtnNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MMNewProfile.Click, BtnNew.Click
        ' The test is >=, so with a limit of 3 and three profiles already saved, a fourth is
        ' refused.
        If Profiles.Count >= MaximumSavedProfiles Then
            MsgBox("Your current license permits you a maximum of " & MaximumSavedProfiles & " concurrently saved profiles. Please delete an existing profile, or upgrade to the Professional version to save an unlimited number of profiles", MsgBoxStyle.OKOnly, "Profile Save")
            Exit Sub
        End If
        TabOptions.SelectedTab = TPConnection
        Dim p As New Profile
        Dim r As New SydaRa.DB.DBInspector.Rules.Ignore
        r.Name = "Ignore objects beginning with dt_"
        r.NameMatchType = NameMatchTypes.startswith
        r.ObjectTypes = New SqlCommand.SqlCommandTypes() {SqlCommand.SqlCommandTypes.CreateStoredProcedure, SqlCommand.SqlCommandTypes.UpdateStoredProcedure}
        r.ObjectName = "dt_"
        p.Rules.Add(r)
        p.WhenLastAccessed = DateTime.Now
        Profiles.Add(p)
        LoadProfile(p)
        TxtProfileName.Focus()
    End Sub
    ''' <summary>
    ''' Removes only the first profile whose Name equals CurrentProfile.Name, deletes its
    ''' &lt;name&gt;.bbs file under PathToProfiles if the file exists, and then reloads the profile
    ''' list.
    ''' </summary>
    Private Sub BtnDeleteSettings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MMDeleteProfile.Click, BtnDeleteSettings.Click
        If MsgBox("Delete this profile?", MsgBoxStyle.YesNo, "Confirm Profile Delete") <> MsgBoxResult.Yes Then Exit Sub
        For Each p As Profile In Profiles
            Try
                ' Profiles are matched by name, so two profiles with the same name cannot be told
                ' apart here.
                If p.Name = CurrentProfile.Name Then
                    Profiles.Remove(p)
                    Dim f As New FileInfo(Path.Combine(PathToProfiles.FullName, p.Name & ".bbs"))
                    If f.Exists Then
                        f.Delete()
                    End If
                    ' Leaving the loop right after Remove keeps the For Each from advancing over a
                    ' collection that has just changed.
                    Exit For
                End If
            Catch ex As Exception
                ' Catch the delete so we can keep going
                MsgBox("Your file could not be deleted: " & ex.Message & ". Try editing " & PathToProfiles.FullName & " directly")
            End Try
        Next
        LoadExistingProfiles(True)
    End Sub
    ''' <summary>
    ''' The header label falls back to the product title whenever the profile name box is empty.
    ''' </summary>
    Private Sub TxtProfileName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtProfileName.TextChanged
        If TxtProfileName.Text = "" Then
            LblProfileName.Text = "SydaRa Database Inspector"
        Else
            LblProfileName.Text = TxtProfileName.Text
        End If
    End Sub

#End Region

#Region " Command handlers "

    Private Sub Console_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Ctrl + S = Save, Ctrl + Enter = Start / Stop, Escape = Stop
        If e.Control And e.KeyCode = Keys.S Then
            SaveCurrentProfile()
        ElseIf e.Control And e.KeyCode = Keys.Enter Then
            ' Ctrl+Enter toggles: it stops when IsRunning is set and starts otherwise, passing
            ' Nothing as sender and event arguments.
            If IsRunning Then
                BtnStop_Click(Nothing, Nothing)
            Else
                BtnStart_Click(Nothing, Nothing)
            End If
        ElseIf e.KeyCode = Keys.Escape Then
            ' Escape calls the stop handler whether or not a run is in progress.
            BtnStop_Click(Nothing, Nothing)
        End If
    End Sub
    Private Sub MMExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MMExit.Click
        Me.Close()
    End Sub
    Private Sub MMRegister_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MMRegister.Click
        ' The title is rebuilt after the license check so it reflects any new registration.
        CheckLicense(True, True)
        SetTitle()
    End Sub
    Private Sub MMAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MMAbout.Click
        ' The form is declared outside the Try so the Finally can dispose it even when the
        ' constructor or ShowDialog throws; such errors are swallowed without a message.
        Dim Frm As AboutForm = Nothing
        Try
            Frm = New AboutForm
            Frm.ShowDialog()
        Catch ex As Exception
            ' Do not inform the user of any exceptions
        Finally
            If Not Frm Is Nothing Then Frm.Dispose()
        End Try
    End Sub

#End Region

#Region " Sql handlers "

    Private Sub MIEditSql_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIEditSql.Click
        EditSelectedItem()
    End Sub
    ''' <summary>
    ''' Works only when a result list exists and exactly one item is selected. The command's
    ''' statements are appended in order to a SydaRa StringBuilder built with a double line break,
    ''' 100 and True, and the resulting text opens in the editor.
    ''' </summary>
    Private Sub EditSelectedItem()
        Dim Frm As EditSqlForm = Nothing
        Dim Lst As ListView = CurrentResultList()

        If Lst Is Nothing Then Exit Sub
        If Lst.SelectedItems.Count <> 1 Then Exit Sub

        Try
            Dim Sql As SqlCommand = DirectCast(Lst.SelectedItems(0).Tag, SqlCommand)
            Dim Output As New SydaRa.Text.StringBuilder(vbCrLf & vbCrLf, 100, True)
            For Each SqlStr As String In Sql.SQL
                Output.Append(SqlStr)
            Next
            Frm = New EditSqlForm(Output.ToString)
            Frm.ShowDialog()
            ' Once the editor is closed with OK, all of the command's statements
            ' are replaced by the single block of editor text.
            If Frm.IsSaved Then
                Sql.SQL.Clear()
                Sql.SQL.Add(Frm.RTBSqlEditor.Text)
            End If
            ' The preview is refreshed whether or not the editor was saved.
            ShowPreview(Sql)
        Catch ex As Exception
            MsgBox("Your sql could not be edited: " & ex.Message, MsgBoxStyle.OKOnly, "Sql Editor")
        Finally
            If Not Frm Is Nothing Then Frm.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Edit, run and apply-rule are shown only for LstResults. Edit and apply-rule need exactly one
    ''' selected item, run and script need at least one, and select-all needs any items. For
    ''' example, with two items selected, run and script are enabled while edit and apply-rule are
    ''' disabled.
    ''' </summary>
    Private Sub CMCurrentSQL_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles CMCurrentSQL.Popup
        Dim Lst As ListView
        Lst = DirectCast(CType(sender, ContextMenu).SourceControl, ListView)

        Dim Vis As Boolean = (Lst Is LstResults)
        MIEditSql.Visible = Vis
        MIRunSql.Visible = Vis
        MIApplyRule.Visible = Vis

        Dim Count As Integer = Lst.SelectedItems.Count
        MIEditSql.Enabled = Count = 1
        MIRunSql.Enabled = Count > 0
        MIApplyRule.Enabled = Count = 1
        MIScriptSql.Enabled = Count > 0
        MISelectAll.Enabled = Lst.Items.Count > 0
    End Sub
    Private Sub DrpProfileType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DrpProfileType.SelectedIndexChanged
        ' Index 0 hides both connection panels. Indexes 1 to 3 choose Access, Sql Server or MySql,
        ' and source and destination always get the same type.
        Select Case DrpProfileType.SelectedIndex
            Case 0
                Destination.Visible = False
                Source.Visible = False
            Case 1
                Destination.ProfileType = ConnectionSettings.ProfileTypes.MSAccess
                Source.ProfileType = ConnectionSettings.ProfileTypes.MSAccess
                Destination.Visible = True
                Source.Visible = True
            Case 2
                Destination.ProfileType = ConnectionSettings.ProfileTypes.SqlServer
                Source.ProfileType = ConnectionSettings.ProfileTypes.SqlServer
                Destination.Visible = True
                Source.Visible = True
            Case 3
                Destination.ProfileType = ConnectionSettings.ProfileTypes.MySql
                Source.ProfileType = ConnectionSettings.ProfileTypes.MySql
                Destination.Visible = True
                Source.Visible = True
        End Select
    End Sub
#End Region

#Region " Reporting methods / event handlers "

    ''' <summary>
    ''' Acts like a radio group: all ten menu items are unchecked and then the clicked one is
    ''' checked. The click is mapped to either a flag or a list of command types, and the
    ''' difference, source and destination lists are refilled with it.
    ''' </summary>
    Private Sub BtnFilterPendingSql(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
     MIShowAll.Click, MIShowTables.Click, MIShowViews.Click, MIShowSps.Click, MIShowFunctions.Click, _
     MIShowIndexes.Click, MIShowPrimaryKeys.Click, MIShowTriggers.Click, MIShowIgnored.Click, MIShowMirroredData.Click
        Dim ShowIgnored As Boolean = False
        Dim ShowAll As Boolean = False
        Try
            MIShowAll.Checked = False
            MIShowFunctions.Checked = False
            MIShowIndexes.Checked = False
            MIShowPrimaryKeys.Checked = False
            MIShowSps.Checked = False
            MIShowTables.Checked = False
            MIShowTriggers.Checked = False
            MIShowViews.Checked = False
            MIShowIgnored.Checked = False
            MIShowMirroredData.Checked = False
            DirectCast(sender, MenuItem).Checked = True

            ' Types starts empty, so Show All and Show Ignored depend only on their flags. An
            ' empty array matches no type in LoadInspectorToListBox.
            Dim Types() As SqlCommandTypes = New SqlCommandTypes() {}
            If sender Is MIShowAll Then
                ShowAll = True
            ElseIf sender Is MIShowIgnored Then
                ShowIgnored = True
            ElseIf sender Is MIShowSps Then
                Types = New SqlCommandTypes() {SqlCommandTypes.CreateStoredProcedure, SqlCommandTypes.UpdateStoredProcedure}
            ElseIf sender Is MIShowFunctions Then
                Types = New SqlCommandTypes() {SqlCommandTypes.CreateFunction, SqlCommandTypes.UpdateFunction}
            ElseIf sender Is MIShowIndexes Then
                Types = New SqlCommandTypes() {SqlCommandTypes.CreateIndex, SqlCommandTypes.UpdateIndex}
            ElseIf sender Is MIShowPrimaryKeys Then
                Types = New SqlCommandTypes() {SqlCommandTypes.CreatePrimaryKey, SqlCommandTypes.UpdatePrimaryKey}
            ElseIf sender Is MIShowTables Then
                ' The tables filter also includes column create and update commands.
                Types = New SqlCommandTypes() {SqlCommandTypes.CreateTable, SqlCommandTypes.UpdateTable, SqlCommandTypes.CreateColumn, SqlCommandTypes.UpdateColumn}
            ElseIf sender Is MIShowTriggers Then
                Types = New SqlCommandTypes() {SqlCommandTypes.CreateTrigger, SqlCommandTypes.UpdateTrigger}
            ElseIf sender Is MIShowViews Then
                Types = New SqlCommandTypes() {SqlCommandTypes.CreateView, SqlCommandTypes.UpdateView}
            ElseIf sender Is MIShowMirroredData Then
                Types = New SqlCommandTypes() {SqlCommandTypes.MirrorData}
            End If

            ' A list is refilled only when its inspector is not Nothing; otherwise it keeps its
            ' current items.
            If Not Engine.Inspector2 Is Nothing Then LoadInspectorToListBox(LstResults, Engine.Inspector2, ShowIgnored, ShowAll, Types)
            If Not Engine.Inspector1Structure Is Nothing Then LoadInspectorToListBox(LstSource, Engine.Inspector1Structure, ShowIgnored, ShowAll, Types)
            If Not Engine.Inspector2Structure Is Nothing Then LoadInspectorToListBox(LstDestination, Engine.Inspector2Structure, ShowIgnored, ShowAll, Types)
        Catch ex As Exception
            MsgBox("Your results could not be shown: " & ex.Message, MsgBoxStyle.OKOnly, "Database Inspector")
        Finally
            LstResults.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' An ignored command is listed only when ShowIgnored is True. A non-ignored command is listed
    ''' when ShowAll is True or its Type is in AllowedTypes. With ShowIgnored True, ShowAll False
    ''' and empty types, only ignored commands appear. Because of AndAlso/OrElse short-circuiting,
    ''' IndexOf is reached only for non-ignored commands when ShowAll is False, so the search
    ''' callers, which pass ShowAll True and Nothing for the types, never index into a null array.
    ''' </summary>
    Private Sub LoadInspectorToListBox(ByVal Lst As ListView, ByVal Inspector As BaseInspector, ByVal ShowIgnored As Boolean, ByVal ShowAll As Boolean, ByVal AllowedTypes() As SqlCommandTypes, Optional ByVal Filter As String = "")
        Try
            ' Filter is a case-insensitive regular expression. An invalid pattern throws here,
            ' before Clear, so the list keeps its previous items and the error goes only to Trace.
            Dim FilterRegex As New Regex(Filter, RegexOptions.IgnoreCase)

            Lst.BeginUpdate()
            Lst.Items.Clear()
            For Each Sql As SqlCommand In Inspector.PendingSql
                If (Sql.Ignore = True AndAlso ShowIgnored = True) OrElse (Sql.Ignore = False AndAlso ShowAll = True) OrElse (Sql.Ignore = False AndAlso Array.IndexOf(AllowedTypes, Sql.Type) <> -1) Then

                    ' The statements are joined with line breaks so the filter can match the SQL
                    ' text as well as the description.
                    Dim Str As String = ""
                    For Each OneSql As String In Sql.SQL
                        Str &= OneSql & vbCrLf
                    Next
                    If Filter = "" OrElse (FilterRegex.IsMatch(Sql.Description) OrElse FilterRegex.IsMatch(Str)) Then
                        Dim Item As New ListViewItem
                        Item.Text = Sql.Description
                        ' The second column shows the numeric command type, and the same integer
                        ' selects the image. The list's image order therefore has to follow the
                        ' enum's values.
                        Item.SubItems.Add(SydaRa.Conversion.ToInteger(Sql.Type).ToString)
                        ' Tag carries the command itself, which the edit, run and rule handlers
                        ' cast back from the selected item.
                        Item.Tag = Sql
                        Item.ImageIndex = SydaRa.Conversion.ToInteger(Sql.Type)
                        Lst.Items.Add(Item)
                    End If
                End If
            Next
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine("The results could not be bound: " & ex.Message, "error")
        Finally
            Lst.EndUpdate()
        End Try
    End Sub
    Private Sub PBFilterResults_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PBFilterResults.Click
        ' Opens the filter menu 5 pixels beyond the bottom-right corner of the picture box.
        CMFilterResults.Show(PBFilterResults, New Point(PBFilterResults.Width + 5, PBFilterResults.Height + 5))
    End Sub

#End Region

#Region " Rules "

    ''' <summary>
    ''' Has no Handles clause. The clicked menu item's text is taken as a rule's FriendlyName. The
    ''' matching rule is pre-set to target exactly the selected command's object name and type, then
    ''' opened in the rule editor.
    ''' </summary>
    Private Sub MIApplyRule_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Frm As EditRuleForm = Nothing
        ' Set up the rule
        Dim RuleName As String = DirectCast(sender, MenuItem).Text
        Dim Lst As ListView = CurrentResultList()
        ' Exactly one selected command is required, because the new rule is built from that
        ' command's name and type.
        If Lst.SelectedItems.Count <> 1 Then Exit Sub

        Try
            Dim Sql As SqlCommand = DirectCast(Lst.SelectedItems(0).Tag, SqlCommand)
            ' Each concrete BaseRule subclass in the rule assembly is created by its full name
            ' just to read its FriendlyName, so every such class needs a constructor with no
            ' arguments.
            Dim Assembly As Reflection.Assembly = Assembly.GetAssembly(GetType(BaseRule))
            For Each Tp As Type In Assembly.GetTypes
                If Tp.IsSubclassOf(GetType(BaseRule)) And Not Tp.IsAbstract Then
                    Dim NewRule As BaseRule = DirectCast(Assembly.CreateInstance(Tp.FullName), BaseRule)
                    If NewRule.FriendlyName = RuleName Then
                        NewRule.Name = RuleName & " - " & Sql.ObjectName
                        NewRule.NameMatchType = NameMatchTypes.matches
                        NewRule.ObjectName = Sql.ObjectName
                        NewRule.ObjectTypes = New SqlCommand.SqlCommandTypes() {Sql.Type}

                        ' Create the editor for the new rule
                        Frm = New EditRuleForm(CurrentProfile, NewRule)
                        Frm.ShowDialog()

                        ' Only when the editor reports an added rule is it stored on the profile,
                        ' saved, shown in the rules view and applied to the current results.
                        If Frm.RuleAdded Then
                            CurrentProfile.Rules.Add(Frm.CurrentRule)
                            SaveCurrentProfile()
                            ViewRulesControl1.BindData(CurrentProfile)
                            ApplyRules()
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            MsgBox("Your rule could not be created: " & ex.Message, MsgBoxStyle.OKOnly, "Rules Wizard")
        Finally
            If Not Frm Is Nothing Then Frm.Dispose()
        End Try
    End Sub

#End Region

#Region " Command lines "

    ''' <summary>
    ''' Runs the first command line whose FriendlyName equals the clicked menu text. If none
    ''' matches, Cmd stays Nothing and RunCommand opens the command line editor instead.
    ''' </summary>
    Private Sub OnCommandLineClicked(ByVal obj As Object, ByVal E As EventArgs)
        Try
            Dim Name As String = DirectCast(obj, MenuItem).Text
            Dim Cmd As CommandLine = Nothing
            For Each item As CommandLine In CommandLines
                If item.FriendlyName = Name Then
                    Cmd = item
                    Exit For
                End If
            Next
            RunCommand(Cmd)
        Catch ex As Exception
            MsgBox("An unexpected error occurred when executing your command line (" & ex.Message & ")", MsgBoxStyle.OKOnly, "Database Inspector")
        End Try
    End Sub
    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        If e.Button Is BtnRunSql2 Then
            RunSelectedItem()
        ElseIf e.Button Is BtnEditSql2 Then
            EditSelectedItem()
        ElseIf e.Button Is BtnCommandLine Then
            RunCommand(DefaultCommandLine)
        ElseIf (e.Button Is BtnScriptSql) Then
            ScriptSql()
        End If
    End Sub

    ''' <summary>
    ''' Writes the first selected command's SQL to source.sql and its DescriptionOfCurrentObject to
    ''' destination.sql in PathToTemp. It then starts the command's program with placeholder
    ''' arguments replaced by those file paths. A Nothing command opens the editor, and a default
    ''' command line whose program file is missing shows an About dialog instead of running.
    ''' </summary>
    Private Sub RunCommand(ByVal Cmd As CommandLine)
        Dim Lst As ListView = CurrentResultList()
        If Lst Is Nothing Then Exit Sub

        If Cmd Is Nothing Then
            MIEditCommandLines_Click(Nothing, Nothing)
            Exit Sub
        ElseIf Cmd.DefaultCommandLine Then
            ' Errors while checking the program file are ignored, and the run carries on to
            ' Process.Start.
            Try
                Dim F As New FileInfo(Cmd.FilePath)
                If Not F.Exists Then
                    Using FrmAbout As New AboutCommandLinesForm(Cmd.ApplicationName, Cmd.Description)
                        FrmAbout.ShowDialog()
                        Exit Sub
                    End Using
                End If
            Catch ex As Exception
                ' Ignore any errors while checking the file
            End Try
        End If

        If Lst.SelectedItems.Count = 0 Then
            Highlight.ShowHighlight(Me, Lst, Highlight.HighlightAlign.East, "Please select the sql command you would like to run this item against", False)
            Exit Sub
        End If

        ' The command becomes DefaultCommandLine before the launch, so the toolbar button repeats
        ' it even if starting the process fails.
        Cmd.WhenLastAccessed = DateTime.Now
        DefaultCommandLine = Cmd

        Dim File1 As New FileInfo(Path.Combine(PathToTemp.FullName, "source.sql"))
        Dim File2 As New FileInfo(Path.Combine(PathToTemp.FullName, "destination.sql"))
        ' Only the first selected item is used, even though the run menu item is enabled for any
        ' number of selected items.
        Dim SqlCommand As SqlCommand = Lst.SelectedItems(0).Tag

        Dim Sql As String = ""
        ' Statements are concatenated with no separator, unlike the editor, which joins them with
        ' a double line break.
        For Each val As String In SqlCommand.SQL
            Sql &= val
        Next

        ' CreateText overwrites the temp files on each run, so the files always hold the latest
        ' selection.
        Dim W As StreamWriter = IO.File.CreateText(File1.FullName)
        W.Write(Sql)
        W.Flush()
        W.Close()
        W = IO.File.CreateText(File2.FullName)
        W.Write(SqlCommand.DescriptionOfCurrentObject)
        W.Flush()
        W.Close()

        ' For example, arguments of "[dbinspectorsource] [dbinspectordestination]" become the full
        ' paths of the two temp files. The placeholders must appear in exactly this lower-case
        ' form to be replaced.
        Dim Args As String = Cmd.CommandLineArgs
        Args = Args.Replace("[dbinspectorsource]", File1.FullName)
        Args = Args.Replace("[dbinspectordestination]", File2.FullName)
        Try
            System.Diagnostics.Process.Start(Cmd.FilePath, Args)
        Catch ex As Exception
            ' On failure, the full command is shown so the user can try it by hand.
            MsgBox("The command could not be run (" & ex.Message & "). The command was..." & vbCrLf & vbCrLf & Cmd.FilePath & " " & Args, MsgBoxStyle.OKOnly, "Database Inspector")
        End Try
    End Sub

    ''' <summary>
    ''' Only when the dialog reports a change are the command lines saved to disk and reloaded. A
    ''' toolbar hint is then shown if the results group is visible.
    ''' </summary>
    Private Sub MIEditCommandLines_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIEditCommandLines.Click
        Try
            Dim Frm As New ViewCommandLinesForm
            Frm.ShowDialog()
            If Frm.HasChanged Then
                SaveCommandLinesToDisk()
                LoadExistingCommandLines()
                If GBResults.Visible Then
                    Highlight.ShowHighlight(Me, ToolBar1, Highlight.HighlightAlign.North, "You may call your command lines via the SQL toolbar", False)
                End If
            End If
            Frm.Dispose()
        Catch ex As Exception
            MsgBox("Your command lines could not be updated: " & ex.Message, MsgBoxStyle.OKOnly, "Database Inspector")
        End Try
    End Sub
    ''' <summary>
    ''' Saves each command line as its own XML document: a "data" root element wrapping the
    ''' serialized object, written to &lt;FriendlyName&gt;.bbs under PathToCommandLines.
    ''' </summary>
    Private Sub SaveCommandLinesToDisk()
        Try
            Cursor.Current = Cursors.WaitCursor
            For Each item As CommandLine In CommandLines
                Dim Serialized As New XmlDocument
                Dim data As XmlElement = Serialized.CreateElement("data")
                Serialized.AppendChild(data)

                Dim p As XmlElement = SydaRa.Objects.Serialization.Serialize(item, "")
                ' The serialized element belongs to another XmlDocument, so it must be imported
                ' before it can be appended here.
                data.AppendChild(Serialized.ImportNode(p, True))

                Dim Path As String = IO.Path.Combine(PathToCommandLines.FullName, item.FriendlyName & ".bbs")
                Serialized.Save(Path)
            Next
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            MsgBox("Your command lines could not be saved: " & ex.Message, MsgBoxStyle.OKOnly, "Database Inspector")
        End Try
    End Sub

#End Region

#Region " Miscellaneous "

    ''' <summary>
    ''' The SQL toolbar is visible only on the difference tab, and choosing the source or
    ''' destination tab moves focus to that tab's search box.
    ''' </summary>
    Private Sub TabResults_TabIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabResults.SelectionChanged
        Try
            ToolBar1.Visible = TabResults.SelectedTab Is TPDifference
            If TabResults.SelectedTab Is TPSource Then TxtSearchSource.Focus()
            If TabResults.SelectedTab Is TPDestination Then TxtSearchDestination.Focus()
        Catch
            ' Ignore NullReferences and the like for the time being
        End Try
    End Sub

#End Region

#Region " Searching "

    ''' <summary>
    ''' The search lists every non-ignored command of the source structure whose description or SQL
    ''' matches the box text as a case-insensitive regular expression.
    ''' </summary>
    Private Sub BtnSearchSource_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSearchSource.Click
        LoadInspectorToListBox(LstSource, Engine.Inspector1Structure, False, True, Nothing, TxtSearchSource.Text)
    End Sub
    Private Sub TxtSearchSource_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtSearchSource.KeyUp
        ' Enter in the search box runs the same search as the button.
        If e.KeyCode = Keys.Enter Then BtnSearchSource_Click(Nothing, Nothing)
    End Sub
    Private Sub BtnSearchDestination_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSearchDestination.Click
        ' Same search as the source side, run against the destination structure.
        LoadInspectorToListBox(LstDestination, Engine.Inspector2Structure, False, True, Nothing, TxtSearchDestination.Text)
    End Sub
    Private Sub TxtSearchDestination_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtSearchDestination.KeyUp
        If e.KeyCode = Keys.Enter Then BtnSearchDestination_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Only shows instructions; no search runs from this menu item.
    ''' </summary>
    Private Sub MISearchDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MISearchDatabase.Click
        MsgBox("To search a database, simply create a profile then click the magnifying glass beside the source or destination database. The database entities will be displayed at the bottom of the screen and may be searched via the search textbox above them", MsgBoxStyle.OKOnly, "Search")
    End Sub

#End Region

End Class
