' A Windows Forms dialog that creates or edits one rule for a profile. On load it fills the
' object-type list from the SqlCommandTypes enum, fills the name-match drop-down with fixed
' options, and fills the rule-type drop-down with rule instances from LoadRulesFromAssembly. It
' then copies an existing rule's values into those controls. Choosing a rule type swaps a settings
' control into PnlRuleSettings, which loads, validates and saves the type-specific settings. Save
' gathers every validation message before writing anything, then leaves the result in CurrentRule
' and sets RuleAdded for the caller to read after the form closes.
Imports SydaRa.DB.DBInspector.Rules

Public Class EditRuleForm

    ''' <summary>
    ''' Nothing means a new rule. After a successful save this holds the rule-type instance picked
    ''' from DrpRuleType, not necessarily the object passed to the constructor.
    ''' </summary>
    Public CurrentRule As BaseRule
    Public CurrentProfile As SydaRa.DB.DBInspector.Profile
    ''' <summary>
    ''' Stays False on cancel or a failed save. It is set only after every field has been written.
    ''' </summary>
    Public RuleAdded As Boolean = False

    ''' <summary>
    ''' RuleToEdit is only copied into CurrentRule, so assigning CurrentRule later does not change
    ''' the caller's variable.
    ''' </summary>
    Public Sub New(ByVal CurrentProfile As SydaRa.DB.DBInspector.Profile, ByRef RuleToEdit As BaseRule)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The profile's Rules list is needed by the name-uniqueness check in BtnSave_Click.
        If CurrentProfile Is Nothing Then
            Throw New Exception("A valid profile must be passed to the rules engine")
        End If

        'Add any initialization after the InitializeComponent() call
        CurrentRule = RuleToEdit
        Me.CurrentProfile = CurrentProfile

    End Sub

    Private Sub BindRuleTypes()
        DrpRuleType.DisplayMember = "FriendlyName"
        ' Each entry is a rule instance, and the instance itself becomes the list item. On save,
        ' the selected instance becomes CurrentRule.
        Dim ruleTypes As ArrayList = SydaRa.DB.DBInspector.Rules.BaseRule.LoadRulesFromAssembly
        For Each rule As SydaRa.DB.DBInspector.Rules.BaseRule In ruleTypes
            DrpRuleType.Items.Add(rule)
        Next
    End Sub

    Private Sub BindNameTypes()
        DrpNameType.Items.Clear()
        ' ListViewItems serve only as carriers. Text is displayed, and Tag holds the
        ' NameMatchTypes value that BindData and BtnSave_Click read back. The adding order is the
        ' display order.
        Dim LsiNameTypes As ListViewItem = New ListViewItem("matches")
        LsiNameTypes.Tag = NameMatchTypes.matches
        DrpNameType.Items.Add(LsiNameTypes)

        LsiNameTypes = New ListViewItem("starts with")
        LsiNameTypes.Tag = NameMatchTypes.startswith
        DrpNameType.Items.Add(LsiNameTypes)

        LsiNameTypes = New ListViewItem("ends with")
        LsiNameTypes.Tag = NameMatchTypes.endswith
        DrpNameType.Items.Add(LsiNameTypes)

        LsiNameTypes = New ListViewItem("does not match")
        LsiNameTypes.Tag = NameMatchTypes.doesnotmatch
        DrpNameType.Items.Add(LsiNameTypes)

        LsiNameTypes = New ListViewItem("matches (regex)")
        LsiNameTypes.Tag = NameMatchTypes.regex
        DrpNameType.Items.Add(LsiNameTypes)

        DrpNameType.DisplayMember = "Text"
    End Sub

    Private Sub BindObjectTypes()
        LstObjectType.Items.Clear()
        For Each objType As SydaRa.DB.DBInspector.DBEntities.SqlCommand.SqlCommandTypes In [Enum].GetValues(GetType(SydaRa.DB.DBInspector.DBEntities.SqlCommand.SqlCommandTypes))
            Dim objItem As ListViewItem = New ListViewItem()
            ' A value named, for example, CreateView would show as "Create View". Only the Create
            ' and Update prefixes get a space, and other names show unchanged.
            objItem.Text = objType.ToString().Replace("Create", "Create ").Replace("Update", "Update ")
            objItem.Tag = objType
            LstObjectType.Items.Add(objItem)
        Next
    End Sub

    ''' <summary>
    ''' The three lists must be filled before BindData, because BindData selects items within them.
    ''' </summary>
    Private Sub EditRuleForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        BindObjectTypes()
        BindNameTypes()
        BindRuleTypes()
        BindData()
    End Sub

    Private Sub BindData()
        ' A new rule leaves every control empty.
        If CurrentRule Is Nothing Then
            Exit Sub
        End If
        TxtRuleName.Text = CurrentRule.Name
        TxtObjectName.Text = CurrentRule.ObjectName
        If Not CurrentRule.ObjectTypes Is Nothing Then
            For Each objInfo As ListViewItem In LstObjectType.Items
                Dim commandType As SydaRa.DB.DBInspector.DBEntities.SqlCommand.SqlCommandTypes = CType(objInfo.Tag, SydaRa.DB.DBInspector.DBEntities.SqlCommand.SqlCommandTypes)
                ' IndexOf returns -1 when the value is absent. Each type in the rule's array
                ' selects its own row, so several rows can end up selected.
                If Array.IndexOf(CurrentRule.ObjectTypes, commandType) <> -1 Then
                    objInfo.Selected = True
                End If
            Next
        End If
        For Each objInfo As ListViewItem In DrpNameType.Items
            ' If no option matches, the drop-down stays unselected, and saving will then ask for a
            ' filter type.
            If CType(objInfo.Tag, NameMatchTypes) = CurrentRule.NameMatchType Then
                DrpNameType.SelectedItem = objInfo
                Exit For
            End If
        Next

        For Each objRule As SydaRa.DB.DBInspector.Rules.BaseRule In DrpRuleType.Items
            ' The match is by exact runtime type, because the drop-down holds separate instances
            ' rather than CurrentRule itself.
            If objRule.GetType Is CurrentRule.GetType Then
                DrpRuleType.SelectedItem = objRule
                ' Setting SelectedItem raises DrpRuleType_SelectedIndexChanged, which fills
                ' PnlRuleSettings, so Controls(0) is the settings control for this rule type when
                ' LoadRule reads it. A rule type without settings leaves the panel empty.
                If Me.PnlRuleSettings.Controls.Count > 0 Then CType(Me.PnlRuleSettings.Controls(0), DBInspector.Rules.SettingsControlBase).LoadRule(Me.CurrentRule)
                Exit For
            End If
        Next

    End Sub

    Private Sub BtnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click
        ' Messages accumulate here, and saving stops if any were appended.
        Dim errMsg As SydaRa.Text.StringBuilder = New SydaRa.Text.StringBuilder(vbCrLf, 100, True)

        'name required
        TxtRuleName.Text = Trim(TxtRuleName.Text)
        ' The trimmed text is written back, so the saved name carries no surrounding spaces.
        If TxtRuleName.Text = "" Then
            errMsg.Append("Please specify a name for this rule")
        Else
            'name must be unique
            For Each objRule As SydaRa.DB.DBInspector.Rules.BaseRule In Me.CurrentProfile.Rules
                ' The comparison ignores case, so "Rule1" and "rule1" count as the same name.
                If objRule.Name.ToLower = TxtRuleName.Text.ToLower Then
                    ' When editing, the object held in CurrentRule is not counted as a clash with
                    ' itself.
                    If Me.CurrentRule Is Nothing OrElse Not Me.CurrentRule Is objRule Then
                        errMsg.Append("A rule with this name already exists. Please select another")
                    End If
                End If
            Next
        End If

        'at least one object type must be selected
        If LstObjectType.SelectedItems.Count = 0 Then
            errMsg.Append("Please specify the type of object")
        End If

        'object name matching behaviour required
        If DrpNameType.SelectedItem Is Nothing Then
            errMsg.Append("Please specify a filter type for the object name")
        Else

            If CType(CType(DrpNameType.SelectedItem, ListViewItem).Tag, NameMatchTypes) = NameMatchTypes.regex Then
                Try
                    ' An invalid pattern throws while the Regex is built, and the exception
                    ' message is shown to the user. The IsMatch call runs the pattern once against
                    ' a fixed string.
                    Dim objRegEx As System.Text.RegularExpressions.Regex = New System.Text.RegularExpressions.Regex(Me.TxtObjectName.Text)
                    objRegEx.IsMatch("testinputstring")
                Catch ex As Exception
                    errMsg.Append("The regular expression could not be parsed (" & ex.Message & ")")
                End Try
            ElseIf CType(CType(DrpNameType.SelectedItem, ListViewItem).Tag, NameMatchTypes) <> NameMatchTypes.matches And Trim(Me.TxtObjectName.Text) = "" Then
                errMsg.Append("Please enter an object name to apply the match to, or select the 'matches' or 'regex' match types")
            ElseIf CType(CType(DrpNameType.SelectedItem, ListViewItem).Tag, NameMatchTypes) = NameMatchTypes.matches And Trim(Me.TxtObjectName.Text) = "" Then
                ' With "matches" and a blank name, the user must confirm. No leaves at once
                ' without showing other collected errors, and Yes carries on validating.
                If MsgBox("Matching the object name to an empty string will result in a positive match for all objects which are compared with this rule. Are you sure you wish to continue?", MsgBoxStyle.YesNo, "Confirm Global Match") = MsgBoxResult.No Then
                    Exit Sub
                End If
            End If

        End If

        'a rule type must be selected
        If DrpRuleType.SelectedItem Is Nothing Then
            errMsg.Append("Please select a rule type")
        End If

        'verify the settings are correctly defined
        If Me.PnlRuleSettings.Controls.Count > 0 Then
            ' Whatever text the settings control's ValidateRule returns is appended to the other
            ' messages.
            errMsg.Append(CType(Me.PnlRuleSettings.Controls(0), DBInspector.Rules.SettingsControlBase).ValidateRule)
        End If

        ' Nothing is written to a rule until every check above has passed.
        If errMsg.Length > 0 Then
            MsgBox(errMsg.ToString, MsgBoxStyle.OkOnly, "Rules Wizard")
            Exit Sub
        End If

        Try
            ' The values are written into the drop-down's instance. When editing, this replaces
            ' the original object in CurrentRule, so the caller should read CurrentRule
            ' afterwards.
            CurrentRule = CType(DrpRuleType.SelectedItem, SydaRa.DB.DBInspector.Rules.BaseRule)
            CurrentRule.Name = TxtRuleName.Text
            CurrentRule.ObjectName = TxtObjectName.Text
            CurrentRule.NameMatchType = CType(CType(DrpNameType.SelectedItem, ListViewItem).Tag, NameMatchTypes)
            If Me.PnlRuleSettings.Controls.Count > 0 Then
                CType(Me.PnlRuleSettings.Controls(0), DBInspector.Rules.SettingsControlBase).SaveRule(Me.CurrentRule)
            End If
            ' The array starts empty and grows by one slot per selected row. ReDim with upper
            ' bound Length adds a slot, so two selected rows go from 0 to 1 to 2 elements.
            CurrentRule.ObjectTypes = New SydaRa.DB.DBInspector.DBEntities.SqlCommand.SqlCommandTypes() {}
            For Each objInfo As ListViewItem In LstObjectType.SelectedItems
                ReDim Preserve CurrentRule.ObjectTypes(CurrentRule.ObjectTypes.Length)
                CurrentRule.ObjectTypes(CurrentRule.ObjectTypes.Length - 1) = CType(objInfo.Tag, SydaRa.DB.DBInspector.DBEntities.SqlCommand.SqlCommandTypes)
            Next
            Me.RuleAdded = True
            Me.Close()
        Catch ex As Exception
            ' Any exception while writing keeps the form open, with RuleAdded still False.
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Rules")
        End Try

    End Sub

    Private Sub BtnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        Me.Close()
    End Sub

    Private Sub DrpNameType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DrpNameType.SelectedIndexChanged
        ' The hint appears only when switching to regex while the object name box is empty.
        If CType(CType(DrpNameType.SelectedItem, ListViewItem).Tag, NameMatchTypes) = NameMatchTypes.regex AndAlso Me.TxtObjectName.Text = "" Then
            SydaRa.Forms.Highlight.ShowHighlight(Me, Me.TxtObjectName, SydaRa.Forms.Highlight.HighlightAlign.AlignRight, "Please type a regular expression into the object name textbox. All objects whose name is matched by this expression will have this rule applied to them", False)
        End If
    End Sub

    Private Sub DrpRuleType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DrpRuleType.SelectedIndexChanged
        ' The panel is cleared first, so a previous type's control never lingers. If no rule type
        ' is selected, the panel stays empty.
        Me.PnlRuleSettings.Controls.Clear()
        Dim objRuleSetting As DBInspector.Rules.SettingsControlBase
        Dim objRule As SydaRa.DB.DBInspector.Rules.BaseRule = CType(DrpRuleType.SelectedItem, SydaRa.DB.DBInspector.Rules.BaseRule)
        If objRule Is Nothing Then
            Exit Sub
        End If

        ' Types are compared by full type name. Ignore and IgnoreWhiteSpace share the Ignore
        ' settings control. Any other type leaves objRuleSetting as Nothing, so the panel stays
        ' empty and load, validate and save all skip settings.
        Dim ruleSelected As String = objRule.GetType.ToString
        If ruleSelected = GetType(SydaRa.DB.DBInspector.Rules.Ignore).ToString Then
            objRuleSetting = New DBInspector.Rules.Ignore.SettingsControl
        ElseIf ruleSelected = GetType(SydaRa.DB.DBInspector.Rules.IgnoreWhiteSpace).ToString Then
            objRuleSetting = New DBInspector.Rules.Ignore.SettingsControl
        ElseIf ruleSelected = GetType(SydaRa.DB.DBInspector.Rules.ReplaceText).ToString Then
            objRuleSetting = New DBInspector.Rules.ReplaceText.SettingsControl
        End If

        If objRuleSetting Is Nothing Then
            Exit Sub
        End If

        ' The control is sized to the panel's current dimensions.
        objRuleSetting.Width = Me.PnlRuleSettings.Width
        objRuleSetting.Height = Me.PnlRuleSettings.Height
        Me.PnlRuleSettings.Controls.Add(objRuleSetting)

    End Sub
End Class
