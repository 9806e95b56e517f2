Imports SydaRa

Partial Public Class ConsoleForm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim TR As System.Windows.Forms.AnchorStyles = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Dim TLR As System.Windows.Forms.AnchorStyles = TR Or System.Windows.Forms.AnchorStyles.Left
        Dim BL As System.Windows.Forms.AnchorStyles = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Dim BLR As System.Windows.Forms.AnchorStyles = BL Or System.Windows.Forms.AnchorStyles.Right
        Dim TBL As System.Windows.Forms.AnchorStyles = BL Or System.Windows.Forms.AnchorStyles.Top
        Dim TBLR As System.Windows.Forms.AnchorStyles = TLR Or System.Windows.Forms.AnchorStyles.Bottom
        Me.components = New System.ComponentModel.Container()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.MMNewProfile = New System.Windows.Forms.MenuItem()
        Me.MMOpenProfile = New System.Windows.Forms.MenuItem()
        Me.MMSaveProfile = New System.Windows.Forms.MenuItem()
        Me.MenuItem4 = New System.Windows.Forms.MenuItem()
        Me.MMDeleteProfile = New System.Windows.Forms.MenuItem()
        Me.MenuItem6 = New System.Windows.Forms.MenuItem()
        Me.MMExit = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.MIRulesWizard = New System.Windows.Forms.MenuItem()
        Me.MIMappings = New System.Windows.Forms.MenuItem()
        Me.MIEditCommandLines = New System.Windows.Forms.MenuItem()
        Me.MenuItem8 = New System.Windows.Forms.MenuItem()
        Me.MISearchDatabase = New System.Windows.Forms.MenuItem()
        Me.MenuItem9 = New System.Windows.Forms.MenuItem()
        Me.MMAbout = New System.Windows.Forms.MenuItem()
        Me.MMRegister = New System.Windows.Forms.MenuItem()
        Me.MenuItem10 = New System.Windows.Forms.MenuItem()
        Me.MMCheckForUpdates = New System.Windows.Forms.MenuItem()
        Me.CMPreviousSynchs = New System.Windows.Forms.ContextMenu()
        Me.CMFilterResults = New System.Windows.Forms.ContextMenu()
        Me.MIShowAll = New System.Windows.Forms.MenuItem()
        Me.MIShowTables = New System.Windows.Forms.MenuItem()
        Me.MIShowViews = New System.Windows.Forms.MenuItem()
        Me.MIShowSps = New System.Windows.Forms.MenuItem()
        Me.MIShowFunctions = New System.Windows.Forms.MenuItem()
        Me.MIShowIndexes = New System.Windows.Forms.MenuItem()
        Me.MIShowPrimaryKeys = New System.Windows.Forms.MenuItem()
        Me.MIShowTriggers = New System.Windows.Forms.MenuItem()
        Me.MIShowMirroredData = New System.Windows.Forms.MenuItem()
        Me.MIBreakIgnored = New System.Windows.Forms.MenuItem()
        Me.MIShowIgnored = New System.Windows.Forms.MenuItem()
        Me.CMCurrentSQL = New System.Windows.Forms.ContextMenu()
        Me.MIRunSql = New System.Windows.Forms.MenuItem()
        Me.MIEditSql = New System.Windows.Forms.MenuItem()
        Me.MIApplyRule = New System.Windows.Forms.MenuItem()
        Me.MenuItem7 = New System.Windows.Forms.MenuItem()
        Me.MIScriptSql = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.MISelectAll = New System.Windows.Forms.MenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ILSqlTypes = New System.Windows.Forms.ImageList(Me.components)
        Me.ILToolbar = New System.Windows.Forms.ImageList(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.LblProfileName = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TxtProfileName = New System.Windows.Forms.TextBox()
        Me.BtnNew = New System.Windows.Forms.Button()
        Me.BtnOpenSettings = New System.Windows.Forms.Button()
        Me.BtnSaveSettings = New System.Windows.Forms.Button()
        Me.BtnDeleteSettings = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.DrpProfileType = New System.Windows.Forms.ComboBox()
        Me.BtnCheckForUpdates = New System.Windows.Forms.Button()
        Me.SystemWorking1 = New SydaRa.Forms.SystemWorking()
        Me.BtnStop = New System.Windows.Forms.Button()
        Me.BtnStart = New System.Windows.Forms.Button()
        Me.TabOptions = New Crownwood.Magic.Controls.TabControl()
        Me.TPConnection = New Crownwood.Magic.Controls.TabPage()
        Me.Source = New DBSettings()
        Me.Destination = New DBSettings()
        Me.TPMappingTables = New Crownwood.Magic.Controls.TabPage()
        Me.ViewMappingsControl1 = New ViewMappingsControl()
        Me.LblMappingsMsg = New System.Windows.Forms.Label()
        Me.BtnLoadMappings = New System.Windows.Forms.LinkLabel()
        Me.TPRules = New Crownwood.Magic.Controls.TabPage()
        Me.ViewRulesControl1 = New ViewRulesControl()
        Me.TPCommandLine = New Crownwood.Magic.Controls.TabPage()
        Me.TxtCommandLineInfo = New System.Windows.Forms.RichTextBox()
        Me.BtnCreateCommandLine = New System.Windows.Forms.LinkLabel()
        Me.GBResults = New System.Windows.Forms.GroupBox()
        Me.TabResults = New Crownwood.Magic.Controls.TabControl()
        Me.TPDifference = New Crownwood.Magic.Controls.TabPage()
        Me.LstResults = New SydaRa.Forms.Controls.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.PBFilterResults = New System.Windows.Forms.PictureBox()
        Me.TPSource = New Crownwood.Magic.Controls.TabPage()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TxtSearchSource = New System.Windows.Forms.TextBox()
        Me.BtnSearchSource = New System.Windows.Forms.Button()
        Me.LstSource = New SydaRa.Forms.Controls.ListView()
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader()
        Me.TPDestination = New Crownwood.Magic.Controls.TabPage()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TxtSearchDestination = New System.Windows.Forms.TextBox()
        Me.BtnSearchDestination = New System.Windows.Forms.Button()
        Me.LstDestination = New SydaRa.Forms.Controls.ListView()
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader()
        Me.ToolBar1 = New System.Windows.Forms.ToolBar()
        Me.BtnRunSql2 = New System.Windows.Forms.ToolBarButton()
        Me.BtnSpacer1 = New System.Windows.Forms.ToolBarButton()
        Me.BtnEditSql2 = New System.Windows.Forms.ToolBarButton()
        Me.BtnSpacer2 = New System.Windows.Forms.ToolBarButton()
        Me.BtnScriptSql = New System.Windows.Forms.ToolBarButton()
        Me.BtnSpacer3 = New System.Windows.Forms.ToolBarButton()
        Me.BtnCommandLine = New System.Windows.Forms.ToolBarButton()
        Me.TxtPreview = New System.Windows.Forms.RichTextBox()
        Me.TxtTrace = New SydaRa.IO.Trace.TraceTextBox()
        Me.Panel1.SuspendLayout()
        Me.TabOptions.SuspendLayout()
        Me.TPConnection.SuspendLayout()
        Me.TPMappingTables.SuspendLayout()
        Me.TPRules.SuspendLayout()
        Me.TPCommandLine.SuspendLayout()
        Me.GBResults.SuspendLayout()
        Me.TabResults.SuspendLayout()
        Me.TPDifference.SuspendLayout()
        Me.TPSource.SuspendLayout()
        Me.TPDestination.SuspendLayout()
        CType(Me.PBFilterResults, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'Main menu
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItem1, Me.MenuItem5, Me.MenuItem9})
        Me.MenuItem1.Text = "&File"
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MMNewProfile, Me.MMOpenProfile, Me.MMSaveProfile, Me.MenuItem4, Me.MMDeleteProfile, Me.MenuItem6, Me.MMExit})
        Me.MMNewProfile.Text = "&New Profile"
        Me.MMOpenProfile.Text = "&Open Profile"
        Me.MMSaveProfile.Text = "&Save Profile"
        Me.MenuItem4.Text = "-"
        Me.MMDeleteProfile.Text = "&Delete Profile"
        Me.MenuItem6.Text = "-"
        Me.MMExit.Text = "E&xit"
        Me.MenuItem5.Text = "&Tools"
        Me.MenuItem5.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MIRulesWizard, Me.MIMappings, Me.MIEditCommandLines, Me.MenuItem8, Me.MISearchDatabase})
        Me.MIRulesWizard.Text = "&Rules Wizard"
        Me.MIMappings.Text = "&Mappings"
        Me.MIEditCommandLines.Text = "&Third Party Command Lines..."
        Me.MenuItem8.Text = "-"
        Me.MISearchDatabase.Text = "&Search Database"
        Me.MenuItem9.Text = "&Help"
        Me.MenuItem9.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MMAbout, Me.MMRegister, Me.MenuItem10, Me.MMCheckForUpdates})
        Me.MMAbout.Text = "&About"
        Me.MMRegister.Text = "&Register..."
        Me.MenuItem10.Text = "-"
        Me.MMCheckForUpdates.Text = "&Check for Updates"
        'CMFilterResults
        Me.CMFilterResults.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MIShowAll, Me.MIShowTables, Me.MIShowViews, Me.MIShowSps, Me.MIShowFunctions, Me.MIShowIndexes, Me.MIShowPrimaryKeys, Me.MIShowTriggers, Me.MIShowMirroredData, Me.MIBreakIgnored, Me.MIShowIgnored})
        Me.MIShowAll.Checked = True
        Me.MIShowAll.Text = "Show all"
        Me.MIShowTables.Text = "Tables"
        Me.MIShowViews.Text = "Views"
        Me.MIShowSps.Text = "Stored procedures"
        Me.MIShowFunctions.Text = "Functions"
        Me.MIShowIndexes.Text = "Indexes"
        Me.MIShowPrimaryKeys.Text = "Primary keys"
        Me.MIShowTriggers.Text = "Triggers"
        Me.MIShowMirroredData.Text = "Mirrored data"
        Me.MIBreakIgnored.Text = "-"
        Me.MIShowIgnored.Text = "Ignored items"
        'CMCurrentSQL
        Me.CMCurrentSQL.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MIRunSql, Me.MIEditSql, Me.MIApplyRule, Me.MenuItem7, Me.MIScriptSql, Me.MenuItem2, Me.MISelectAll})
        Me.MIRunSql.Text = "&Run SQL"
        Me.MIEditSql.Text = "&Edit SQL"
        Me.MIApplyRule.Text = "Apply &Rule"
        Me.MenuItem7.Text = "-"
        Me.MIScriptSql.Text = "&Script to file..."
        Me.MenuItem2.Text = "-"
        Me.MISelectAll.Text = "Select &All"
        'Image lists (blank placeholders, one image per SqlCommandTypes value / toolbar button)
        Me.ILSqlTypes.ImageSize = New Size(16, 16)
        Me.ILSqlTypes.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        For i As Integer = 0 To 16
            Me.ILSqlTypes.Images.Add(New System.Drawing.Bitmap(16, 16))
        Next
        Me.ILToolbar.ImageSize = New Size(16, 16)
        Me.ILToolbar.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        For i As Integer = 0 To 3
            Me.ILToolbar.Images.Add(New System.Drawing.Bitmap(16, 16))
        Next
        'Panel1
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New Size(984, 70)
        Me.Panel1.Controls.Add(Me.LblProfileName)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.TxtProfileName)
        Me.Panel1.Controls.Add(Me.BtnNew)
        Me.Panel1.Controls.Add(Me.BtnOpenSettings)
        Me.Panel1.Controls.Add(Me.BtnSaveSettings)
        Me.Panel1.Controls.Add(Me.BtnDeleteSettings)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.DrpProfileType)
        Me.Panel1.Controls.Add(Me.BtnCheckForUpdates)
        Me.Panel1.Controls.Add(Me.SystemWorking1)
        Me.Panel1.Controls.Add(Me.BtnStop)
        Me.Panel1.Controls.Add(Me.BtnStart)
        Me.LblProfileName.Font = New System.Drawing.Font("Century Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblProfileName.Location = New Point(8, 6)
        Me.LblProfileName.Name = "LblProfileName"
        Me.LblProfileName.Size = New Size(700, 26)
        Me.LblProfileName.Text = "SydaRa Database Inspector"
        Me.Label3.Location = New Point(8, 42)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New Size(74, 18)
        Me.Label3.Text = "Profile name"
        Me.TxtProfileName.Location = New Point(84, 40)
        Me.TxtProfileName.Name = "TxtProfileName"
        Me.TxtProfileName.Size = New Size(180, 20)
        Me.BtnNew.Location = New Point(272, 39)
        Me.BtnNew.Name = "BtnNew"
        Me.BtnNew.Size = New Size(52, 23)
        Me.BtnNew.Text = "New"
        Me.ToolTip1.SetToolTip(Me.BtnNew, "Create a new profile")
        Me.BtnOpenSettings.Location = New Point(328, 39)
        Me.BtnOpenSettings.Name = "BtnOpenSettings"
        Me.BtnOpenSettings.Size = New Size(52, 23)
        Me.BtnOpenSettings.Text = "Open"
        Me.ToolTip1.SetToolTip(Me.BtnOpenSettings, "Open a saved profile")
        Me.BtnSaveSettings.Location = New Point(384, 39)
        Me.BtnSaveSettings.Name = "BtnSaveSettings"
        Me.BtnSaveSettings.Size = New Size(52, 23)
        Me.BtnSaveSettings.Text = "Save"
        Me.ToolTip1.SetToolTip(Me.BtnSaveSettings, "Save this profile (Ctrl+S)")
        Me.BtnDeleteSettings.Location = New Point(440, 39)
        Me.BtnDeleteSettings.Name = "BtnDeleteSettings"
        Me.BtnDeleteSettings.Size = New Size(56, 23)
        Me.BtnDeleteSettings.Text = "Delete"
        Me.ToolTip1.SetToolTip(Me.BtnDeleteSettings, "Delete this profile")
        Me.Label5.Location = New Point(508, 42)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New Size(82, 18)
        Me.Label5.Text = "Database type"
        Me.DrpProfileType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DrpProfileType.Items.AddRange(New Object() {"none", "Microsoft Access", "Microsoft Sql Server", "MySql"})
        Me.DrpProfileType.Location = New Point(592, 40)
        Me.DrpProfileType.Name = "DrpProfileType"
        Me.DrpProfileType.Size = New Size(140, 21)
        Me.BtnCheckForUpdates.Anchor = TR
        Me.BtnCheckForUpdates.Location = New Point(744, 6)
        Me.BtnCheckForUpdates.Name = "BtnCheckForUpdates"
        Me.BtnCheckForUpdates.Size = New Size(128, 23)
        Me.BtnCheckForUpdates.Text = "Check for updates"
        Me.SystemWorking1.Anchor = TR
        Me.SystemWorking1.Location = New Point(740, 37)
        Me.SystemWorking1.Name = "SystemWorking1"
        Me.SystemWorking1.Size = New Size(136, 26)
        Me.BtnStop.Anchor = TR
        Me.BtnStop.Location = New Point(880, 8)
        Me.BtnStop.Name = "BtnStop"
        Me.BtnStop.Size = New Size(96, 54)
        Me.BtnStop.Text = "Stop"
        Me.ToolTip1.SetToolTip(Me.BtnStop, "Stop (Esc)")
        Me.BtnStart.Anchor = TR
        Me.BtnStart.Location = New Point(880, 8)
        Me.BtnStart.Name = "BtnStart"
        Me.BtnStart.Size = New Size(96, 54)
        Me.BtnStart.Text = "Compare"
        Me.ToolTip1.SetToolTip(Me.BtnStart, "Compare the databases (Ctrl+Enter)")
        Me.BtnStart.BringToFront()
        'TabOptions
        Me.TabOptions.Anchor = TLR
        Me.TabOptions.Controls.Add(Me.TPConnection)
        Me.TabOptions.Controls.Add(Me.TPMappingTables)
        Me.TabOptions.Controls.Add(Me.TPRules)
        Me.TabOptions.Controls.Add(Me.TPCommandLine)
        Me.TabOptions.Location = New Point(4, 74)
        Me.TabOptions.Name = "TabOptions"
        Me.TabOptions.Size = New Size(976, 210)
        Me.TPConnection.Controls.Add(Me.Source)
        Me.TPConnection.Controls.Add(Me.Destination)
        Me.TPConnection.Name = "TPConnection"
        Me.TPConnection.Size = New Size(968, 184)
        Me.TPConnection.Text = "Connection"
        Me.Source.Heading = "Source"
        Me.Source.Location = New Point(4, 4)
        Me.Source.Name = "Source"
        Me.Source.Size = New Size(476, 120)
        Me.Destination.Anchor = TLR
        Me.Destination.Heading = "Destination"
        Me.Destination.Location = New Point(488, 4)
        Me.Destination.Name = "Destination"
        Me.Destination.Size = New Size(476, 120)
        Me.TPMappingTables.Controls.Add(Me.ViewMappingsControl1)
        Me.TPMappingTables.Controls.Add(Me.LblMappingsMsg)
        Me.TPMappingTables.Controls.Add(Me.BtnLoadMappings)
        Me.TPMappingTables.Name = "TPMappingTables"
        Me.TPMappingTables.Size = New Size(968, 184)
        Me.TPMappingTables.Text = "Mapping Tables"
        Me.ViewMappingsControl1.Anchor = TBLR
        Me.ViewMappingsControl1.Location = New Point(4, 4)
        Me.ViewMappingsControl1.Name = "ViewMappingsControl1"
        Me.ViewMappingsControl1.Size = New Size(960, 176)
        ' Each link is sized to its whole text, on one line and clickable.
        Me.ViewMappingsControl1.BtnDataTransportAgent.AutoSize = True
        Me.ViewMappingsControl1.BtnReload.AutoSize = True
        Me.LblMappingsMsg.Location = New Point(8, 12)
        Me.LblMappingsMsg.Name = "LblMappingsMsg"
        Me.LblMappingsMsg.Size = New Size(700, 20)
        Me.LblMappingsMsg.Text = "Please select a valid source connection, then click 'Load tables' to choose the mapping tables."
        Me.BtnLoadMappings.Location = New Point(8, 36)
        Me.BtnLoadMappings.Name = "BtnLoadMappings"
        Me.BtnLoadMappings.Size = New Size(120, 20)
        Me.BtnLoadMappings.TabStop = True
        Me.BtnLoadMappings.Text = "Load tables"
        Me.TPRules.Controls.Add(Me.ViewRulesControl1)
        Me.TPRules.Name = "TPRules"
        Me.TPRules.Size = New Size(968, 184)
        Me.TPRules.Text = "Rules"
        Me.ViewRulesControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ViewRulesControl1.Name = "ViewRulesControl1"
        Me.TPCommandLine.Controls.Add(Me.TxtCommandLineInfo)
        Me.TPCommandLine.Controls.Add(Me.BtnCreateCommandLine)
        Me.TPCommandLine.Name = "TPCommandLine"
        Me.TPCommandLine.Size = New Size(968, 184)
        Me.TPCommandLine.Text = "Command Line"
        Me.TxtCommandLineInfo.Anchor = TBLR
        Me.TxtCommandLineInfo.Location = New Point(4, 4)
        Me.TxtCommandLineInfo.Name = "TxtCommandLineInfo"
        Me.TxtCommandLineInfo.ReadOnly = True
        Me.TxtCommandLineInfo.Size = New Size(960, 150)
        Me.BtnCreateCommandLine.Anchor = BL
        Me.BtnCreateCommandLine.Location = New Point(4, 160)
        Me.BtnCreateCommandLine.Name = "BtnCreateCommandLine"
        Me.BtnCreateCommandLine.Size = New Size(400, 20)
        Me.BtnCreateCommandLine.TabStop = True
        Me.BtnCreateCommandLine.Text = "Show the command line for the current profile"
        'GBResults
        Me.GBResults.Anchor = TLR
        Me.GBResults.Controls.Add(Me.TabResults)
        Me.GBResults.Controls.Add(Me.ToolBar1)
        Me.GBResults.Controls.Add(Me.TxtPreview)
        Me.GBResults.Location = New Point(4, 288)
        Me.GBResults.Name = "GBResults"
        Me.GBResults.Size = New Size(976, 330)
        Me.GBResults.TabStop = False
        Me.GBResults.Text = "Results"
        Me.TabResults.Anchor = TBL
        Me.TabResults.Controls.Add(Me.TPDifference)
        Me.TabResults.Controls.Add(Me.TPSource)
        Me.TabResults.Controls.Add(Me.TPDestination)
        Me.TabResults.Location = New Point(8, 18)
        Me.TabResults.Name = "TabResults"
        Me.TabResults.Size = New Size(532, 304)
        Me.TPDifference.Controls.Add(Me.PBFilterResults)
        Me.TPDifference.Controls.Add(Me.LstResults)
        Me.TPDifference.Name = "TPDifference"
        Me.TPDifference.Size = New Size(524, 278)
        Me.TPDifference.Text = "Differences"
        Me.PBFilterResults.Anchor = TR
        Me.PBFilterResults.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PBFilterResults.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PBFilterResults.Image = New System.Drawing.Bitmap(16, 16)
        Me.PBFilterResults.Location = New Point(504, 2)
        Me.PBFilterResults.Name = "PBFilterResults"
        Me.PBFilterResults.Size = New Size(16, 16)
        Me.PBFilterResults.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PBFilterResults, "Filter the results")
        Me.LstResults.Anchor = TBLR
        Me.LstResults.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.LstResults.ContextMenu = Me.CMCurrentSQL
        Me.LstResults.FullRowSelect = True
        Me.LstResults.HideSelection = False
        Me.LstResults.Location = New Point(0, 22)
        Me.LstResults.MultiSelect = True
        Me.LstResults.Name = "LstResults"
        Me.LstResults.Size = New Size(524, 256)
        Me.LstResults.SmallImageList = Me.ILSqlTypes
        Me.LstResults.View = System.Windows.Forms.View.Details
        Me.ColumnHeader1.Text = "Description"
        Me.ColumnHeader1.Width = 420
        Me.ColumnHeader2.Text = "Type"
        Me.ColumnHeader2.Width = 50
        Me.TPSource.Controls.Add(Me.Label1)
        Me.TPSource.Controls.Add(Me.TxtSearchSource)
        Me.TPSource.Controls.Add(Me.BtnSearchSource)
        Me.TPSource.Controls.Add(Me.LstSource)
        Me.TPSource.Name = "TPSource"
        Me.TPSource.Size = New Size(524, 278)
        Me.TPSource.Text = "Source"
        Me.Label1.Location = New Point(4, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New Size(48, 16)
        Me.Label1.Text = "Search:"
        Me.TxtSearchSource.Anchor = TLR
        Me.TxtSearchSource.Location = New Point(54, 2)
        Me.TxtSearchSource.Name = "TxtSearchSource"
        Me.TxtSearchSource.Size = New Size(386, 20)
        Me.BtnSearchSource.Anchor = TR
        Me.BtnSearchSource.Location = New Point(446, 1)
        Me.BtnSearchSource.Name = "BtnSearchSource"
        Me.BtnSearchSource.Size = New Size(74, 22)
        Me.BtnSearchSource.Text = "Search"
        Me.LstSource.Anchor = TBLR
        Me.LstSource.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.ColumnHeader4})
        Me.LstSource.ContextMenu = Me.CMCurrentSQL
        Me.LstSource.FullRowSelect = True
        Me.LstSource.HideSelection = False
        Me.LstSource.Location = New Point(0, 26)
        Me.LstSource.MultiSelect = True
        Me.LstSource.Name = "LstSource"
        Me.LstSource.Size = New Size(524, 252)
        Me.LstSource.SmallImageList = Me.ILSqlTypes
        Me.LstSource.View = System.Windows.Forms.View.Details
        Me.ColumnHeader3.Text = "Description"
        Me.ColumnHeader3.Width = 420
        Me.ColumnHeader4.Text = "Type"
        Me.ColumnHeader4.Width = 50
        Me.TPDestination.Controls.Add(Me.Label2)
        Me.TPDestination.Controls.Add(Me.TxtSearchDestination)
        Me.TPDestination.Controls.Add(Me.BtnSearchDestination)
        Me.TPDestination.Controls.Add(Me.LstDestination)
        Me.TPDestination.Name = "TPDestination"
        Me.TPDestination.Size = New Size(524, 278)
        Me.TPDestination.Text = "Destination"
        Me.Label2.Location = New Point(4, 5)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New Size(48, 16)
        Me.Label2.Text = "Search:"
        Me.TxtSearchDestination.Anchor = TLR
        Me.TxtSearchDestination.Location = New Point(54, 2)
        Me.TxtSearchDestination.Name = "TxtSearchDestination"
        Me.TxtSearchDestination.Size = New Size(386, 20)
        Me.BtnSearchDestination.Anchor = TR
        Me.BtnSearchDestination.Location = New Point(446, 1)
        Me.BtnSearchDestination.Name = "BtnSearchDestination"
        Me.BtnSearchDestination.Size = New Size(74, 22)
        Me.BtnSearchDestination.Text = "Search"
        Me.LstDestination.Anchor = TBLR
        Me.LstDestination.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader5, Me.ColumnHeader6})
        Me.LstDestination.ContextMenu = Me.CMCurrentSQL
        Me.LstDestination.FullRowSelect = True
        Me.LstDestination.HideSelection = False
        Me.LstDestination.Location = New Point(0, 26)
        Me.LstDestination.MultiSelect = True
        Me.LstDestination.Name = "LstDestination"
        Me.LstDestination.Size = New Size(524, 252)
        Me.LstDestination.SmallImageList = Me.ILSqlTypes
        Me.LstDestination.View = System.Windows.Forms.View.Details
        Me.ColumnHeader5.Text = "Description"
        Me.ColumnHeader5.Width = 420
        Me.ColumnHeader6.Text = "Type"
        Me.ColumnHeader6.Width = 50
        'ToolBar1
        Me.ToolBar1.Anchor = TLR
        Me.ToolBar1.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.BtnRunSql2, Me.BtnSpacer1, Me.BtnEditSql2, Me.BtnSpacer2, Me.BtnScriptSql, Me.BtnSpacer3, Me.BtnCommandLine})
        Me.ToolBar1.Divider = False
        Me.ToolBar1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.ILToolbar
        Me.ToolBar1.Location = New Point(546, 18)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New Size(422, 26)
        Me.ToolBar1.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right
        Me.ToolBar1.Wrappable = False
        Me.BtnRunSql2.ImageIndex = 0
        Me.BtnRunSql2.Name = "BtnRunSql2"
        Me.BtnRunSql2.Text = "Run"
        Me.BtnRunSql2.ToolTipText = "Run the selected SQL against the destination"
        Me.BtnSpacer1.Name = "BtnSpacer1"
        Me.BtnSpacer1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.BtnEditSql2.ImageIndex = 1
        Me.BtnEditSql2.Name = "BtnEditSql2"
        Me.BtnEditSql2.Text = "Edit"
        Me.BtnEditSql2.ToolTipText = "Edit the selected SQL"
        Me.BtnSpacer2.Name = "BtnSpacer2"
        Me.BtnSpacer2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.BtnScriptSql.ImageIndex = 2
        Me.BtnScriptSql.Name = "BtnScriptSql"
        Me.BtnScriptSql.Text = "Script"
        Me.BtnScriptSql.ToolTipText = "Script the selected SQL to a file"
        Me.BtnSpacer3.Name = "BtnSpacer3"
        Me.BtnSpacer3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.BtnCommandLine.ImageIndex = 3
        Me.BtnCommandLine.Name = "BtnCommandLine"
        Me.BtnCommandLine.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.BtnCommandLine.Text = "Command line"
        Me.BtnCommandLine.ToolTipText = "Run a third party command line"
        Me.TxtPreview.Anchor = TBLR
        Me.TxtPreview.Location = New Point(546, 48)
        Me.TxtPreview.Name = "TxtPreview"
        Me.TxtPreview.ReadOnly = True
        Me.TxtPreview.Size = New Size(422, 274)
        'TxtTrace
        Me.TxtTrace.Anchor = BLR
        Me.TxtTrace.Location = New Point(4, 628)
        Me.TxtTrace.Name = "TxtTrace"
        Me.TxtTrace.ReadOnly = True
        Me.TxtTrace.Size = New Size(976, 166)
        'ConsoleForm
        Me.ClientSize = New Size(984, 800)
        Me.Controls.Add(Me.TxtTrace)
        Me.Controls.Add(Me.GBResults)
        Me.Controls.Add(Me.TabOptions)
        Me.Controls.Add(Me.Panel1)
        Me.Menu = Me.MainMenu1
        Me.MinimumSize = New Size(800, 800)
        Me.Name = "ConsoleForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Database Inspector"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TabOptions.ResumeLayout(False)
        Me.TPConnection.ResumeLayout(False)
        Me.TPMappingTables.ResumeLayout(False)
        Me.TPRules.ResumeLayout(False)
        Me.TPCommandLine.ResumeLayout(False)
        Me.GBResults.ResumeLayout(False)
        Me.GBResults.PerformLayout()
        Me.TabResults.ResumeLayout(False)
        Me.TPDifference.ResumeLayout(False)
        Me.TPSource.ResumeLayout(False)
        Me.TPSource.PerformLayout()
        Me.TPDestination.ResumeLayout(False)
        Me.TPDestination.PerformLayout()
        CType(Me.PBFilterResults, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

#End Region

End Class
