' Shows a profile's rules in a list and lets the user add, edit and delete them through
' EditRuleForm, keeping the profile's Rules collection in step with the list. BindData has to be
' called first: it stores the profile in CurrentProfile, which every other method reads, and then
' fills the list and sets the button states. After each committed change, the whole Rules
' collection is rebuilt from the list items in list order, and then RulesHaveChanged is raised.
Imports SydaRa.DB
Imports SydaRa.DB.DBInspector.Rules

Public Class ViewRulesControl


    ''' <summary>
    ''' Nothing until BindData runs, so BindRules and SaveRulesToProfile would throw a null
    ''' reference if they ran before it.
    ''' </summary>
    Private CurrentProfile As SydaRa.DB.DBInspector.Profile

    Public Sub BindData(ByRef P As SydaRa.DB.DBInspector.Profile)
        CurrentProfile = P

        BindRules()
        ' The handler is called directly so that Edit and Delete start disabled, because the
        ' refilled list has no selection.
        LstRules_SelectedIndexChanged(Nothing, Nothing)
    End Sub
    Private Sub BindRules()
        LstRules.Items.Clear()
        For Each R As SydaRa.DB.DBInspector.Rules.BaseRule In CurrentProfile.Rules
            Dim LI As New ListViewItem(R.Name)
            LI.Tag = R
            LstRules.Items.Add(LI)
        Next
    End Sub
    Private Sub LstRules_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LstRules.SelectedIndexChanged
        ' Both buttons are enabled only with exactly one selected item; with zero or several
        ' selected, both are disabled.
        BtnEdit.Enabled = LstRules.SelectedItems.Count = 1
        BtnDelete.Enabled = LstRules.SelectedItems.Count = 1
    End Sub

    ''' <summary>
    ''' Rule is Nothing for a new rule. When overwriting, the code replaces the text and tag of the
    ''' first selected item, relying on callers to ensure a selection exists. The list and profile
    ''' change only when EF.RuleAdded is true, so cancelling the dialog leaves both untouched.
    ''' </summary>
    Private Sub EditRule(ByVal Rule As BaseRule, ByVal OverwriteExistingRule As Boolean)
        Dim EF As EditRuleForm = Nothing
        Try

            Cursor.Current = Cursors.WaitCursor

            EF = New EditRuleForm(CurrentProfile, Rule)
            EF.ShowDialog()
            If EF.RuleAdded Then
                If OverwriteExistingRule = True Then
                    LstRules.SelectedItems(0).Text = EF.CurrentRule.Name
                    LstRules.SelectedItems(0).Tag = EF.CurrentRule
                Else
                    Dim LI As New ListViewItem(EF.CurrentRule.Name)
                    LI.Tag = EF.CurrentRule
                    LstRules.Items.Add(LI)
                End If

                SaveRulesToProfile()

                RaiseEvent RulesHaveChanged()
            End If
        Catch ex As Exception
            MsgBox("There was a problem editing your rule (" & ex.Message & ")", MsgBoxStyle.OKOnly, "Database Inspector")
        Finally
            Cursor.Current = Cursors.Default
            ' The form is disposed whether the dialog completed or an exception was thrown.
            If EF IsNot Nothing Then
                EF.Dispose()
                EF = Nothing
            End If

        End Try
    End Sub

    Private Sub BtnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNew.Click
        ' A new rule is refused once the list size reaches MaximumRules; for example, with a limit
        ' of 5 and 5 items listed, the dialog never opens.
        If MaximumRules <= LstRules.Items.Count Then
            MsgBox("Please upgrade to the Professional version to apply more rules", MsgBoxStyle.OKOnly, "Rules Wizard")
            Return
        End If

        EditRule(Nothing, False)
    End Sub

    Private Sub BtnEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnEdit.Click, LstRules.DoubleClick
        ' A double-click also lands here, and it can happen without a selection, so the count is
        ' checked again.
        If LstRules.SelectedItems.Count <> 1 Then Return
        EditRule(LstRules.SelectedItems(0).Tag, True)
    End Sub

    Private Sub BtnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnDelete.Click
        If LstRules.SelectedItems.Count = 0 Then Return

        If MsgBox("Are you certain you wish to delete this rule?", MsgBoxStyle.YesNo, "Rules Wizard") = MsgBoxResult.No Then Return


        For Each LI As ListViewItem In LstRules.SelectedItems
            LstRules.Items.Remove(LI)
        Next

        SaveRulesToProfile()
        RaiseEvent RulesHaveChanged()
    End Sub

    Private Sub SaveRulesToProfile()
        ' The profile's rule order becomes the list order, and deleting every item leaves Rules
        ' empty.
        CurrentProfile.Rules.Clear()
        For Each Item As ListViewItem In LstRules.Items
            CurrentProfile.Rules.Add(Item.Tag)
        Next
    End Sub

    Public Event RulesHaveChanged()

End Class
