Imports System.Windows.Forms
Imports DBInspector

''' <summary>The main window's jobs (J1-J16), driven as a user drives them.</summary>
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
    Public Sub J01_StartOpensTheMainWindow()
        Dim Settings As New SydaRa.Forms.Settings
        Settings.SetSetting(DBInspector.Settings.Keys.WhenLastUpdateChecked, Date.Now.AddMonths(-2).ToString("d MMM yyyy"))
        F = StartApp()
        Assert.Equal("Very Simple Database Inspector (Unregistered)", F.Text)
        Assert.StartsWith("Welcome", F.TxtPreview.Text)
        Assert.Contains("-help", F.TxtCommandLineInfo.Text)
        Assert.True(F.ToolBar1.Enabled)
        Assert.StartsWith("You last checked for updates on", Find(Of Label)(F, "Highlight").Text)
    End Sub

    <Fact>
    Public Sub J02_ProfilesAreSavedListedReopenedRenamedAndDeleted()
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
    End Sub

    <Fact>
    Public Sub J02_SaveRefusesAnEmptyNameACaseTwinAndNoTypeAndNewStopsAtSeven()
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
    Public Sub J03_DatabaseTypeShowsTheMatchingPanelsAndBrowseFillsTheBox()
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
    End Sub

    <Fact>
    Public Sub J04_CompareFillsTheListsAndEscapeStopsARun()
        Compare()
        Assert.Equal(New String() {"Create table invoices"}, Texts(F.LstResults))
        Assert.Equal(New String() {"Create table customers", "Create table invoices"}, Texts(F.LstSource).OrderBy(Function(S) S).ToArray())
        Assert.Equal(New String() {"Create table customers"}, Texts(F.LstDestination))
        Assert.Equal(0, F.TabResults.SelectedIndex)
        Assert.True(F.GBResults.Visible)

        SetProperty(F, "IsRunning", True)
        Invoke(F, "Console_KeyDown", F, New KeyEventArgs(Keys.Escape))
        Assert.False(DirectCast(GetProperty(F, "IsRunning"), Boolean))
        Assert.True(DBInspector.Global.Engine.Inspector1.WasAborted())
    End Sub

End Class
