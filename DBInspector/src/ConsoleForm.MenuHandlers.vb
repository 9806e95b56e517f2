Partial Public Class ConsoleForm
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Stamps today's date before opening the page, so the start-up reminder stays quiet for
	''' another month even if the browser cannot be opened.
	''' </summary>
	Private Sub BtnCheckForUpdates_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnCheckForUpdates.Click, MMCheckForUpdates.Click
		' Stored in the format the start-up check reads back with CDate.
		[Global].Settings.SetSetting(Settings.Keys.WhenLastUpdateChecked, Date.Now.ToString("d MMM yyyy"))
		Try
			Process.Start("http://www.fernhillsoftware.example/dbinspector")
		Catch ex As Exception
			' Shown when the page cannot be opened.
			MsgBox("Visit www.fernhillsoftware.example for the latest version", MsgBoxStyle.OkOnly, "Check for Updates")
		End Try
	End Sub

	Private Sub BtnCreateCommandLine_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles BtnCreateCommandLine.LinkClicked
		' Without a saved, named profile there is nothing for the command line to load, so the box
		' is left unchanged.
		If CurrentProfile Is Nothing OrElse CurrentProfile.Name = "" Then Exit Sub
		' The script is named after the profile and sits beside the executable, so a profile named
		' Sales gives Sales.sql in the program folder.
		Dim SaveTo As String = IO.Path.Combine(IO.Path.GetDirectoryName(Application.ExecutablePath), CurrentProfile.Name & ".sql")
		' Each value is wrapped in quotes so paths containing spaces stay single arguments.
		TxtCommandLineInfo.Text = """" & Application.ExecutablePath & """ -profile """ & CurrentProfile.Name & """ -saveto """ & SaveTo & """"
	End Sub

	Private Sub MIMappings_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIMappings.Click
		TabOptions.SelectedTab = TPMappingTables
	End Sub

	Private Sub MIRulesWizard_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIRulesWizard.Click
		TabOptions.SelectedTab = TPRules
	End Sub

	Private Sub MIScriptSql_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIScriptSql.Click
		ScriptSql()
	End Sub

	Private Sub MISelectAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MISelectAll.Click
		' Acts on whichever list opened the context menu.
		For Each Item As ListViewItem In DirectCast(CMCurrentSQL.SourceControl, ListView).Items
			Item.Selected = True
		Next
	End Sub

	Private Sub ViewRulesControl1_RulesHaveChanged() Handles ViewRulesControl1.RulesHaveChanged
		' The changed rules are saved first. They are reapplied only once SQL has been loaded.
		SaveCurrentProfile()
		If SqlIsLoaded Then ApplyRules()
	End Sub

End Class
