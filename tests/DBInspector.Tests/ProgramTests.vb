Imports System.Windows.Forms
Imports DBInspector
Imports SydaRa.DB.DBInspector.DBEntities

''' <summary>The main window's jobs, driven as a user drives them.</summary>
Public Class ProgramTests
    Implements IDisposable

    Private F As ConsoleForm

    Public Sub Dispose() Implements IDisposable.Dispose
        If F IsNot Nothing Then F.Dispose()
    End Sub

    ''' <summary>
    ''' A profile of the MySql type reaching the two MariaDB databases, saved: the blank one the
    ''' window starts with, else a New one.
    ''' </summary>
    Private Sub NewMariaDBProfile(ByVal Name As String, Optional ByVal Save As Boolean = True)
        If F.TxtProfileName.Text <> "" Then F.BtnNew.PerformClick()
        F.TxtProfileName.Text = Name
        F.DrpProfileType.SelectedIndex = 3
        For Each Side As DBSettings In New DBSettings() {F.Source, F.Destination}
            Side.MySql_Server.Text = MariaDB.Server
            Side.MySql_Database.Text = If(Side Is F.Source, SourceDatabase, DestinationDatabase)
            Side.MySql_Username.Text = User
            Side.MySql_Password.Text = Password
        Next
        If Save Then F.BtnSaveSettings.PerformClick()
    End Sub

    ''' <summary>Two MariaDB databases whose difference is the invoices table, compared with Ctrl+Enter.</summary>
    Private Sub Compare()
        MariaDB.Reset(SourceDatabase, "create table customers (id int)", "create table invoices (id int)")
        MariaDB.Reset(DestinationDatabase, "create table customers (id int)")
        F = StartApp()
        NewMariaDBProfile("MariaDB")
        Invoke(F, "Console_KeyDown", F, New KeyEventArgs(Keys.Control Or Keys.Enter))
    End Sub

    Private Shared Function Texts(ByVal Lst As ListView) As String()
        Return Lst.Items.Cast(Of ListViewItem).Select(Function(I) I.Text).ToArray()
    End Function

    Private Shared Function Item(ByVal Lst As ListView, ByVal Text As String) As ListViewItem
        Return Lst.Items.Cast(Of ListViewItem).First(Function(I) I.Text = Text)
    End Function

    Private Shared Function ProfileFile(ByVal Name As String) As String
        Return Path.Combine(Home.FullName, "profiles", Name & ".bbs")
    End Function

    <Fact>
    Public Sub StartOpensTheMainWindow()
        Dim Settings As New SydaRa.Forms.Settings
        Settings.SetSetting(DBInspector.Settings.Keys.WhenLastUpdateChecked, Date.Now.AddMonths(-2).ToString("d MMM yyyy"))
        F = StartApp()
        Assert.Equal("Very Simple Database Inspector (Unregistered)", F.Text)
        Assert.StartsWith("Welcome", F.TxtPreview.Text)
        Assert.Contains("-help", F.TxtCommandLineInfo.Text)
        Assert.True(F.ToolBar1.Enabled)
        Dim Balloon As Label = Find(Of Label)(F, "Highlight")
        Assert.EndsWith("Regular checks are recommended here...", Balloon.Text)
        Assert.True(F.ClientRectangle.Contains(Balloon.Bounds))
        Dim Room As Drawing.Size = Balloon.ClientSize - New Drawing.Size(Balloon.Padding.Horizontal, Balloon.Padding.Vertical)
        Assert.True(TextRenderer.MeasureText(Balloon.Text, Balloon.Font, New Drawing.Size(Room.Width, 0), TextFormatFlags.WordBreak).Height <= Room.Height, "The balloon cuts its message")
    End Sub

    <Fact>
    Public Sub ProfilesAreSavedListedReopenedRenamedAndDeleted()
        F = StartApp()
        Assert.Equal("Ignore objects beginning with dt_", DirectCast(F.ViewRulesControl1.LstRules.Items(0).Tag, SydaRa.DB.DBInspector.Rules.BaseRule).Name)
        NewMariaDBProfile("Alpha")
        NewMariaDBProfile("Beta", Save:=False)
        Invoke(F, "Console_KeyDown", F, New KeyEventArgs(Keys.Control Or Keys.S))
        Assert.Contains("<Name>Beta</Name>", File.ReadAllText(ProfileFile("Beta")))
        Assert.Equal(New String() {"Alpha", "Beta"}, F.CMPreviousSynchs.MenuItems.Cast(Of MenuItem).Select(Function(M) M.Text).ToArray())
        Assert.Equal(2, F.MMOpenProfile.MenuItems.Count)

        F.TxtProfileName.Text = "Gamma"
        F.MMSaveProfile.PerformClick()
        Assert.False(File.Exists(ProfileFile("Beta")))
        Assert.True(File.Exists(ProfileFile("Gamma")))

        F.Dispose()
        F = StartApp(KeepFiles:=True)
        Assert.Equal("Gamma", F.TxtProfileName.Text)
        Assert.Equal(3, F.DrpProfileType.SelectedIndex)
        F.CMPreviousSynchs.MenuItems(0).PerformClick()
        Assert.Equal("Alpha", F.TxtProfileName.Text)
        Assert.Equal(MariaDB.Server, F.Source.MySql_Server.Text)

        Assert.Equal(New String() {"Confirm Profile Delete"}, Dialogs(Sub() F.BtnDeleteSettings.PerformClick()).ToArray())
        Assert.False(File.Exists(ProfileFile("Alpha")))
        Assert.Equal("Gamma", F.TxtProfileName.Text)
        Assert.Equal(1, DBInspector.Global.Profiles.Count)

        ' A rename whose file can't be written keeps the profile's file.
        F.TxtProfileName.Text = "Gamma/Delta"
        Assert.Equal(New String() {"DBInspector"}, Dialogs(Sub() F.MMSaveProfile.PerformClick()).ToArray())
        Assert.True(File.Exists(ProfileFile("Gamma")))
    End Sub

    <Fact>
    Public Sub SaveRefusesAnEmptyNameACaseTwinAndNoTypeAndNewStopsAtSeven()
        F = StartApp()
        NewMariaDBProfile("Alpha")
        F.BtnNew.PerformClick()
        Assert.Equal(New String() {"Save Profile"}, Dialogs(Sub() F.BtnSaveSettings.PerformClick()).ToArray())
        F.TxtProfileName.Text = "ALPHA"
        F.DrpProfileType.SelectedIndex = 3
        Assert.Equal(New String() {"SydaRa Database Inspector"}, Dialogs(Sub() F.BtnSaveSettings.PerformClick()).ToArray())
        F.TxtProfileName.Text = "Other"
        F.DrpProfileType.SelectedIndex = 0
        Assert.Equal(New String() {"Save Profile"}, Dialogs(Sub() F.BtnSaveSettings.PerformClick()).ToArray())
        Assert.Equal(New String() {"Alpha.bbs"}, Directory.GetFiles(Path.Combine(Home.FullName, "profiles")).Select(Function(P) Path.GetFileName(P)).ToArray())

        While DBInspector.Global.Profiles.Count < 7
            F.BtnNew.PerformClick()
        End While
        Assert.Equal(New String() {"Profile Save"}, Dialogs(Sub() F.BtnNew.PerformClick()).ToArray())
        Assert.Equal(7, DBInspector.Global.Profiles.Count)
    End Sub

    <Fact>
    Public Sub DatabaseTypeShowsTheMatchingPanelsAndBrowseFillsTheBox()
        F = StartApp()
        For Each Index As Integer In New Integer() {1, 2, 3}
            F.DrpProfileType.SelectedIndex = Index
            For Each Side As DBSettings In New DBSettings() {F.Source, F.Destination}
                Assert.True(Side.Visible)
                Assert.Equal(Index = 1, Side.PnlMSAccess.Visible)
                Assert.Equal(Index = 2, Side.PnlSqlServer.Visible)
                Assert.Equal(Index = 3, Side.PnlMySql.Visible)
            Next
        Next
        F.DrpProfileType.SelectedIndex = 0
        Assert.False(F.Source.Visible)

        F.DrpProfileType.SelectedIndex = 1
        Dim Mdb As String = Path.GetTempFileName()
        Dialogs(Sub() F.Source.BtnBrowseFile.PerformClick(), Function(Dlg) ChooseFile(Dlg, Mdb))
        Assert.Equal(Mdb, F.Source.MsAccess_File.Text)
        Dialogs(Sub() F.Destination.BtnBrowseWorkGroup.PerformClick(), Function(Dlg) ChooseFile(Dlg, Mdb))
        Assert.Equal(Mdb, F.Destination.MsAccess_WorkGroup.Text)
        Assert.Equal("", F.Destination.MsAccess_File.Text)
    End Sub

    <Fact>
    Public Sub CompareFillsTheListsAndEscapeStopsARun()
        Compare()
        Assert.Equal(New String() {"Create table invoices"}, Texts(F.LstResults))
        Assert.Equal(New String() {"Create table customers", "Create table invoices"}, Texts(F.LstSource).OrderBy(Function(S) S).ToArray())
        Assert.Equal(New String() {"Create table customers"}, Texts(F.LstDestination))
        Assert.Equal(0, F.TabResults.SelectedIndex)
        Assert.True(F.GBResults.Visible)
        Assert.Contains("Checking views...", F.TxtTrace.Text)

        SetProperty(F, "IsRunning", True)
        ' Start again during a run, answered Cancel, leaves the run going.
        Assert.Equal(New String() {"Stop current activity"}, Dialogs(Sub() F.BtnStart.PerformClick(), Function(Dlg) ClickButton(Dlg, "Cancel")).ToArray)
        Assert.True(DirectCast(GetProperty(F, "IsRunning"), Boolean))
        Invoke(F, "Console_KeyDown", F, New KeyEventArgs(Keys.Escape))
        Assert.False(DirectCast(GetProperty(F, "IsRunning"), Boolean))
        Assert.True(DBInspector.Global.Engine.Inspector1.WasAborted())
    End Sub

    <Fact>
    Public Sub MagnifierListsOneDatabase()
        MariaDB.Reset(SourceDatabase, "create table customers (id int)")
        F = StartApp()
        NewMariaDBProfile("MariaDB")
        Assert.NotNull(F.Source.PBSearch.Image)
        Invoke(F.Source, "PBSearch_Click", F.Source.PBSearch, EventArgs.Empty)
        Assert.Equal(New String() {"Create table customers"}, Texts(F.LstSource))
        Assert.Equal(1, F.TabResults.SelectedIndex)
    End Sub

    <Fact>
    Public Sub FilterShowsOneKindOfItem()
        Compare()
        F.MIShowViews.PerformClick()
        Assert.Empty(Texts(F.LstResults))
        F.MIShowTables.PerformClick()
        Assert.Equal(New String() {"Create table invoices"}, Texts(F.LstResults))
        Assert.True(F.MIShowTables.Checked)
        DirectCast(DBInspector.Global.Engine.Inspector2.PendingSql(0), SqlCommand).Ignore = True
        F.MIShowAll.PerformClick()
        Assert.Empty(Texts(F.LstResults))
        F.MIShowIgnored.PerformClick()
        Assert.Equal(New String() {"Create table invoices"}, Texts(F.LstResults))
        Assert.False(F.MIShowTables.Checked)
    End Sub

    <Fact>
    Public Sub SearchFiltersByRegularExpressionIgnoringCase()
        Compare()
        F.TabResults.SelectedTab = F.TPSource
        F.TxtSearchSource.Text = "INVOICE"
        F.BtnSearchSource.PerformClick()
        Assert.Equal(New String() {"Create table invoices"}, Texts(F.LstSource))
        F.TxtSearchSource.Text = "cust|inv"
        Invoke(F, "TxtSearchSource_KeyUp", F.TxtSearchSource, New KeyEventArgs(Keys.Enter))
        Assert.Equal(2, F.LstSource.Items.Count)
        F.TabResults.SelectedTab = F.TPDestination
        F.TxtSearchDestination.Text = "^create table i"
        F.BtnSearchDestination.PerformClick()
        Assert.Empty(Texts(F.LstDestination))
    End Sub

    <Fact>
    Public Sub PreviewShowsTheSelectedItemOrTheInstructions()
        Compare()
        Item(F.LstResults, "Create table invoices").Selected = True
        Assert.StartsWith("Create table invoices", F.TxtPreview.Text)
        Assert.Contains("The following SQL is recommended for the destination database:" & vbLf & "CREATE TABLE [invoices](", F.TxtPreview.Text.Replace(vbCr, ""))
        Assert.True(F.BtnEditSql2.Enabled)
        F.LstResults.SelectedItems.Clear()
        Assert.StartsWith("Instructions", F.TxtPreview.Text)
        Assert.False(F.BtnRunSql2.Enabled)
    End Sub

    <Fact>
    Public Sub RunAfterTheCountdownColoursTheItemAndEditReplacesTheSql()
        Compare()
        Dim Invoices As ListViewItem = Item(F.LstResults, "Create table invoices")
        Invoices.Selected = True
        Dim Seen As List(Of String) = Dialogs(Sub() F.MIRunSql.PerformClick(), Function(Dlg) ClickButton(Dlg, "Continue"))
        Assert.Equal(New String() {"Very Simple Database Inspector"}, Seen.ToArray)
        Assert.Equal(System.Drawing.Color.Red, Invoices.ForeColor)
        Invoices.Selected = True
        Assert.Contains("This command has already been run and encountered an error: " & vbLf & "Could not query database:", F.TxtPreview.Text.Replace(vbCr, ""))

        Dim Edit As Action = Sub() Invoke(F, "ToolBar1_ButtonClick", F.ToolBar1, New ToolBarButtonClickEventArgs(F.BtnEditSql2))
        Dialogs(Edit, Function(Dlg)
                          DirectCast(Dlg, EditSqlForm).RTBSqlEditor.Text = "drop table customers"
                          Return ClickButton(Dlg, "Cancel")
                      End Function)
        Assert.StartsWith("CREATE TABLE [invoices](", DirectCast(Invoices.Tag, SqlCommand).SQL(0).ToString())
        Dialogs(Edit, Function(Dlg)
                          DirectCast(Dlg, EditSqlForm).RTBSqlEditor.Text = "create table invoices (id int)"
                          Return ClickButton(Dlg, "OK")
                      End Function)
        Assert.Equal(New String() {"create table invoices (id int)"}, DirectCast(Invoices.Tag, SqlCommand).SQL.Cast(Of String).ToArray())
        Invoices.Selected = True
        Assert.Empty(Dialogs(Sub() Invoke(F, "LstResults_DoubleClick", F.LstResults, EventArgs.Empty)))
        Assert.Equal(System.Drawing.Color.Green, Invoices.ForeColor)
        Using DB As MySql = MariaDB.Open(DestinationDatabase)
            Assert.Equal(2, DB.db_GetTables().Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub ScriptIsForRegisteredUsers()
        Compare()
        Item(F.LstResults, "Create table invoices").Selected = True
        Assert.Equal(New String() {"Please Upgrade"}, Dialogs(Sub() F.MIScriptSql.PerformClick()).ToArray())
        Assert.True(F.BtnScriptSql.Enabled)
        Assert.Equal(New String() {"Please Upgrade"}, Dialogs(Sub() Invoke(F, "ToolBar1_ButtonClick", F.ToolBar1, New ToolBarButtonClickEventArgs(F.BtnScriptSql))).ToArray())
    End Sub

    Private Shared Function FillRule(ByVal Dlg As Form, ByVal Name As String, ByVal ObjectType As String, ByVal NameType As String, ByVal ObjectName As String, ByVal RuleType As String) As Boolean
        Dim E As EditRuleForm = DirectCast(Dlg, EditRuleForm)
        E.TxtRuleName.Text = Name
        For Each I As ListViewItem In E.LstObjectType.Items
            I.Selected = (I.Text = ObjectType)
        Next
        E.DrpNameType.SelectedItem = E.DrpNameType.Items.Cast(Of ListViewItem).First(Function(I) I.Text = NameType)
        E.TxtObjectName.Text = ObjectName
        E.DrpRuleType.SelectedItem = E.DrpRuleType.Items.Cast(Of SydaRa.DB.DBInspector.Rules.BaseRule).First(Function(R) R.FriendlyName = RuleType)
        Return ClickButton(Dlg, "OK")
    End Function

    <Fact>
    Public Sub RulesAreMadeEditedAndDeletedAndAppliedAgain()
        Compare()
        F.MIRulesWizard.PerformClick()
        Assert.Same(F.TPRules, F.TabOptions.SelectedTab)
        Dialogs(Sub() F.ViewRulesControl1.BtnNew.PerformClick(), Function(Dlg) FillRule(Dlg, "No invoices", "Create Table", "starts with", "INV", "Ignore"))
        Assert.Contains("<Name>No invoices</Name>", File.ReadAllText(ProfileFile("MariaDB")))
        Assert.Empty(Texts(F.LstResults))

        F.ViewRulesControl1.LstRules.Items(1).Selected = True
        Dim Filled, Refused As Boolean
        Dim Seen As List(Of String) = Dialogs(Sub() F.ViewRulesControl1.BtnEdit.PerformClick(),
                                              Function(Dlg)
                                                  If Not TypeOf Dlg Is EditRuleForm Then
                                                      Refused = True
                                                      Return ClickButton(Dlg, "OK")
                                                  End If
                                                  If Not Filled Then Filled = FillRule(Dlg, "No invoices", "Create Table", "starts with", "INV", "Replace Text")
                                                  Return Refused AndAlso ClickButton(Dlg, "Cancel")
                                              End Function)
        Assert.Equal(New String() {"Rules Wizard", "Rules Wizard"}, Seen.ToArray)
        Assert.IsType(Of SydaRa.DB.DBInspector.Rules.Ignore)(F.ViewRulesControl1.LstRules.Items(1).Tag)
        F.ViewRulesControl1.LstRules.Items(1).Selected = True
        Dialogs(Sub() F.ViewRulesControl1.BtnDelete.PerformClick())
        Assert.Equal(1, F.ViewRulesControl1.LstRules.Items.Count)
        Assert.Equal(New String() {"Create table invoices"}, Texts(F.LstResults))

        Item(F.LstResults, "Create table invoices").Selected = True
        Dialogs(Sub() F.MIApplyRule.MenuItems.Cast(Of MenuItem).First(Function(M) M.Text = "Ignore").PerformClick(), Function(Dlg) ClickButton(Dlg, "OK"))
        Assert.Equal("Ignore - invoices", F.ViewRulesControl1.LstRules.Items(1).Text)
        Assert.Empty(Texts(F.LstResults))

        While F.ViewRulesControl1.LstRules.Items.Count < 5
            F.ViewRulesControl1.LstRules.Items.Add(New ListViewItem("x"))
        End While
        Assert.Equal(New String() {"Rules Wizard"}, Dialogs(Sub() F.ViewRulesControl1.BtnNew.PerformClick()).ToArray())
    End Sub

    <Fact>
    Public Sub MappingTablesListTheSourceAndAreSavedWithTheProfile()
        MariaDB.Reset(SourceDatabase, "create table customers (id int)", "create table invoices (id int)")
        F = StartApp()
        NewMariaDBProfile("MariaDB")
        F.MIMappings.PerformClick()
        Assert.Same(F.TPMappingTables, F.TabOptions.SelectedTab)
        Dim Tables As ListView = F.ViewMappingsControl1.LstTables
        Assert.Equal(New String() {"customers", "invoices"}, Texts(Tables))
        For Each Link As LinkLabel In New LinkLabel() {F.ViewMappingsControl1.BtnReload, F.ViewMappingsControl1.BtnDataTransportAgent}
            Assert.True(Link.Width >= Link.GetPreferredSize(Drawing.Size.Empty).Width, Link.Text & " is cut")
            Assert.True(F.TPMappingTables.ClientRectangle.Contains(F.TPMappingTables.RectangleToClient(Link.RectangleToScreen(Link.ClientRectangle))))
        Next
        Tables.Items(1).Selected = True
        F.BtnSaveSettings.PerformClick()
        Assert.Contains("<Name>invoices</Name>", File.ReadAllText(ProfileFile("MariaDB")))
        MariaDB.Reset(SourceDatabase, "create table invoices (id int)", "create table orders (id int)")
        Invoke(F.BtnLoadMappings, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(F.BtnLoadMappings.Links(0)))
        Assert.Equal(New String() {"invoices", "orders"}, Texts(Tables))
        Assert.True(Tables.Items(0).Selected)
    End Sub

    <Fact>
    Public Sub CommandLineTabShowsTheProfilesCommandLine()
        F = StartApp()
        NewMariaDBProfile("Nightly")
        Invoke(F.BtnCreateCommandLine, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(F.BtnCreateCommandLine.Links(0)))
        Assert.Matches("^"".*DBInspector.Tests.*"" -profile ""Nightly"" -saveto "".*Nightly.sql""$", F.TxtCommandLineInfo.Text)
    End Sub

    <Fact>
    Public Sub ThirdPartyCommandLinesAreEditedSavedAndRunOnTheSelectedItem()
        Compare()
        Dim Copy As String = Path.Combine(Path.GetTempPath(), "dbinspector-copied.sql")
        File.Delete(Copy)
        Dim Asked As Boolean
        Dim Seen As List(Of String) = Dialogs(Sub() F.MIEditCommandLines.PerformClick(),
                                              Function(Dlg)
                                                  Dim Editor As EditCommandLineForm = TryCast(Dlg, EditCommandLineForm)
                                                  If Editor IsNot Nothing Then
                                                      Editor.TxtFriendlyName.Text = "Copy"
                                                      Editor.TxtFilePath.Text = "/bin/cp"
                                                      Editor.TxtArguments.Text = "[dbinspectorsource] " & Copy
                                                      Return ClickButton(Dlg, "OK")
                                                  End If
                                                  If Not Asked Then
                                                      Asked = ClickButton(Dlg, "New")
                                                      Return False
                                                  End If
                                                  Return DirectCast(Dlg, ViewCommandLinesForm).LstCommandLines.Items.Count > 0 AndAlso ClickButton(Dlg, "Close")
                                              End Function)
        Assert.Equal(New String() {"Third Party Integration", "New Command Line"}, Seen.ToArray)
        Assert.Contains("<CommandLineArgs>[dbinspectorsource] ", File.ReadAllText(Path.Combine(Home.FullName, "commands", "Copy.bbs")))

        Dim Invoices As ListViewItem = Item(F.LstResults, "Create table invoices")
        Invoices.Selected = True
        F.BtnCommandLine.DropDownMenu.MenuItems(0).PerformClick()
        Pump(Function() File.Exists(Copy))
        Dim Sql As String = DirectCast(Invoices.Tag, SqlCommand).SQL(0).ToString()
        Assert.Equal(Sql, File.ReadAllText(Path.Combine(Home.FullName, "temp", "source.sql")))
        Assert.Equal("", File.ReadAllText(Path.Combine(Home.FullName, "temp", "destination.sql")))
        Assert.Equal(Sql, File.ReadAllText(Copy))

        File.Delete(Copy)
        Invoke(F, "ToolBar1_ButtonClick", F.ToolBar1, New ToolBarButtonClickEventArgs(F.BtnCommandLine))
        Pump(Function() File.Exists(Copy))
        Assert.True(File.Exists(Copy))

        Dim WinMerge As New CommandLine With {.DefaultCommandLine = True, .FriendlyName = "WinMerge", .FilePath = "/nowhere/WinMergeU.exe", .ApplicationName = "WinMerge"}
        DBInspector.Global.CommandLines.Add(WinMerge)
        Assert.Equal(New String() {"WinMerge"}, Dialogs(Sub() Invoke(F, "RunCommand", WinMerge)).ToArray)
    End Sub

    <Fact>
    Public Sub TheEditorDeletesAndStopsAtFiveCommandLines()
        F = StartApp()
        For I As Integer = 1 To 5
            DBInspector.Global.CommandLines.Add(New CommandLine With {.FriendlyName = "Tool" & I, .FilePath = "/bin/true"})
        Next
        Invoke(F, "SaveCommandLinesToDisk")
        Dim Stage As Integer
        Dim Seen As List(Of String) = Dialogs(Sub() F.MIEditCommandLines.PerformClick(),
                                              Function(Dlg)
                                                  Dim Editor As ViewCommandLinesForm = TryCast(Dlg, ViewCommandLinesForm)
                                                  If Editor Is Nothing Then Return ClickButton(Dlg, "OK") OrElse ClickButton(Dlg, "Yes")
                                                  If Application.OpenForms.Cast(Of Form).Count(Function(O) O.Modal AndAlso O.Visible) > 1 Then Return False
                                                  Stage += 1
                                                  If Stage = 1 Then Return Not ClickButton(Editor, "New")
                                                  If Stage = 2 Then
                                                      Editor.LstCommandLines.Items(0).Selected = True
                                                      Return Not ClickButton(Editor, "Delete")
                                                  End If
                                                  Return ClickButton(Editor, "Close")
                                              End Function)
        Assert.Equal(3, Seen.Count)
        Assert.False(File.Exists(Path.Combine(Home.FullName, "commands", "Tool1.bbs")))
        Assert.Equal(4, F.BtnCommandLine.DropDownMenu.MenuItems.Count)

        ' A name that can't be a file name is reported, not dropped.
        DBInspector.Global.CommandLines.Add(New CommandLine With {.FriendlyName = "Diff/Merge", .FilePath = "/bin/true"})
        Assert.Equal(New String() {"Database Inspector"}, Dialogs(Sub() Invoke(F, "SaveCommandLinesToDisk")).ToArray)
    End Sub

    <Fact>
    Public Sub AboutRegisterUpdatesSearchAndSelectAll()
        Compare()
        Assert.Equal(New String() {"About Very Simple Database Inspector"}, Dialogs(Sub() F.MMAbout.PerformClick()).ToArray)
        Assert.Equal(New String() {"Search"}, Dialogs(Sub() F.MISearchDatabase.PerformClick()).ToArray)

        Dialogs(Sub() F.MMRegister.PerformClick(), Function(Dlg)
                                                        Find(Of TextBox)(Dlg, "TxtKey").Text = "ABCD-1234"
                                                        Return ClickButton(Dlg, "OK")
                                                    End Function)
        Assert.Equal("ABCD-1234", New SydaRa.RegistryEditor("DBInspector").GetKey(DBInspector.Global.License.RegistryKey))
        Assert.False(DBInspector.Global.License.IsValid)
        Assert.Equal("Very Simple Database Inspector (Unregistered)", F.Text)

        Dim Settings As New SydaRa.Forms.Settings
        Settings.SetSetting(DBInspector.Settings.Keys.WhenLastUpdateChecked, "1 Jan 2001")
        Dialogs(Sub() F.BtnCheckForUpdates.PerformClick())
        Assert.Equal(Date.Today, CDate(Settings.GetSetting(DBInspector.Settings.Keys.WhenLastUpdateChecked, "")))

        F.TabResults.SelectedTab = F.TPSource
        GetType(ContextMenu).GetField("src_control", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(F.CMCurrentSQL, F.LstSource)
        F.MISelectAll.PerformClick()
        Assert.Equal(2, F.LstSource.SelectedItems.Count)
    End Sub

    <Fact>
    Public Sub AccessProfileEndsWithTheConnectionMessage()
        Dim Mdb As String = Path.GetTempFileName()
        F = StartApp()
        F.TxtProfileName.Text = "Access"
        F.DrpProfileType.SelectedIndex = 1
        For Each Side As DBSettings In New DBSettings() {F.Source, F.Destination}
            Side.MsAccess_File.Text = Mdb
            Side.MsAccess_WorkGroup.Text = Mdb
        Next
        Dim Seen As List(Of String) = Dialogs(Sub() F.BtnStart.PerformClick())
        Assert.Equal(New String() {"Database Inspector", "DBInspector"}, Seen.ToArray)
        Assert.Contains("Could not connect to database: OleDb is not implemented.", F.TxtTrace.Text)
        Assert.Empty(Texts(F.LstResults))
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

End Class
