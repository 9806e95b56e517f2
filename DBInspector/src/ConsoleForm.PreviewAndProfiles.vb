' Builds the console form's text panels, reacts to selections in the result lists, and loads and
' saves comparison profiles. Each text panel is built by repeated AddComment calls, which append
' styled runs to a RichTextBox. ShowPreview, ShowInstructions and ShowWelcome first clear
' TxtPreview and then rebuild it. Selecting items in any of the three result lists toggles the
' action buttons and either previews the single selected SqlCommand or falls back to the
' instructions. Profiles live in the shared [Global].Profiles list: LoadExistingProfiles sorts it
' and rebuilds the menus, LoadProfile resets the engine and the UI before binding rules and
' mappings, and SaveCurrentProfile validates the form, writes the profile to disk and reloads
' everything after a rename.
Imports SydaRa.IO
Imports SydaRa.IO.Trace
Imports SydaRa.DB.DBInspector
Imports SydaRa.DB.DBInspector.DBEntities
Imports SydaRa.Forms
Imports SydaRa.Forms.Controls
Imports System.ComponentModel
Imports System.IO
Imports Crownwood.Magic.Controls


Partial Public Class ConsoleForm
 Inherits System.Windows.Forms.Form


#Region "Preview panel logic"

  ''' <summary>
  ''' Rebuilds the preview for one command as a series of optional sections, in a fixed order:
  ''' title, user comment, run status, replace-rule message, recommended SQL, then the current
  ''' destination object. A section is skipped when its source text is empty, so a command with no
  ''' SQL and no current-object description shows only its title block.
  ''' </summary>
  Private Sub ShowPreview(ByVal SqlCmd As SqlCommand)
    Me.TxtPreview.Clear()

    ' The description is the heading, drawn at 15 points against 8 points for every other section.
    AddComment(TxtPreview, Color.DimGray, FontStyle.Regular, 15, SqlCmd.Description & ControlChars.CrLf & ControlChars.CrLf)

    If SqlCmd.UserComment.Length > 0 Then
      AddComment(TxtPreview, Color.Red, FontStyle.Regular, 8, SqlCmd.UserComment.ToString & ControlChars.CrLf & ControlChars.CrLf)
    End If

    ' The run status appears only after a run; an empty LastError is read as success, and any
    ' other text is shown beneath the error notice.
    If SqlCmd.HasBeenRun Then
      If SqlCmd.LastError = "" Then
        AddComment(TxtPreview, Color.Green, FontStyle.Bold, 8, "This command has already been run" & ControlChars.CrLf & ControlChars.CrLf)
      Else
        AddComment(TxtPreview, Color.Red, FontStyle.Bold, 8, "This command has already been run and encountered an error: " & ControlChars.CrLf & SqlCmd.LastError & ControlChars.CrLf & ControlChars.CrLf)
      End If
    End If

    If SqlCmd.ReplaceTextRuleMsg.Length > 0 Then
      AddComment(TxtPreview, Color.Red, FontStyle.Regular, 8, SqlCmd.ReplaceTextRuleMsg.ToString & ControlChars.CrLf & ControlChars.CrLf)
    End If

    ' Gathers every statement in SqlCmd.SQL into one block so that it can be shown under a single
    ' heading.
    Dim SB As New SydaRa.Text.StringBuilder(ControlChars.CrLf & ControlChars.CrLf, 100, True)
    Dim SqlString As String
    For Each SqlString In SqlCmd.SQL
      SB.Append(SqlString)
    Next

    ' If SqlCmd.SQL is empty, SB stays empty, and both the heading and the SQL block are left out.
    If SB.Length > 0 Then
      AddComment(TxtPreview, Color.Black, FontStyle.Bold, 8, "The following SQL is recommended for the destination database:" & ControlChars.CrLf)
      AddComment(TxtPreview, Color.Black, FontStyle.Regular, 8, SB.ToString & ControlChars.CrLf & ControlChars.CrLf)
    End If

    If SqlCmd.DescriptionOfCurrentObject.Length > 0 Then
      AddComment(TxtPreview, Color.Black, FontStyle.Bold, 8, "The destination object is currently:" & ControlChars.CrLf)
      AddComment(TxtPreview, Color.Black, FontStyle.Regular, 8, SqlCmd.DescriptionOfCurrentObject.ToString & ControlChars.CrLf & ControlChars.CrLf)
    End If

  End Sub


  ''' <summary>
  ''' Shown when no result item is selected. It replaces whatever preview was in TxtPreview before.
  ''' </summary>
  Private Sub ShowInstructions()
    Me.TxtPreview.Clear()
    AddComment(TxtPreview, Color.DimGray, FontStyle.Regular, 15, "Instructions" & ControlChars.CrLf & ControlChars.CrLf)

    ' The registration paragraph is shown only for the simple edition. Even then it appears only
    ' when the current second of the minute is above 7, so calls made in seconds 0 to 7 leave it
    ' out: 8 of every 60 seconds.
    If [Global].License.Version = DBInspectorLicense.DBInspectorLicenseGenerator.DBInspectorVersion.SimpleEdition Then
      If Date.Now.Second > 7 Then
        AddComment(TxtPreview, Color.DarkBlue, FontStyle.Regular, 8, "Rather than paying hundreds of dollars to synchronize every aspect of your database, the Very Simple Database Inspector has been developed to synchronize only the most common database changes, with a price set to match - it is free. We don't ask for money for the Very Simple Database Inspector, but if you find it useful please consider registration." & ControlChars.CrLf & ControlChars.CrLf)
      End If
    End If

    AddComment(TxtPreview, Color.Black, FontStyle.Bold, 8, "Next Steps" & ControlChars.CrLf)
    AddComment(TxtPreview, Color.Black, FontStyle.Regular, 8, "The list on the left contains all the items which differ between your two databases. Simply select the item you wish to synchronize, then click the 'Execute Sql' button below" & ControlChars.CrLf & ControlChars.CrLf)

    AddComment(TxtPreview, Color.Black, FontStyle.Bold, 8, "Synchronizing Multiple Items" & ControlChars.CrLf)
    AddComment(TxtPreview, Color.Black, FontStyle.Regular, 8, "To synchronize multiple items, simply hold down the control key (Ctl) while you select the items in the result list. Once selected, you may synchronize all of them at once by clicking the 'Execute Sql' button below" & ControlChars.CrLf & ControlChars.CrLf)

    AddComment(TxtPreview, Color.Black, FontStyle.Bold, 8, "Create a SQL Script" & ControlChars.CrLf)
    AddComment(TxtPreview, Color.Black, FontStyle.Regular, 8, "Instead of synchronizing your databases now, you may save the required SQL to a text file, which you may later run against your destination database.  Simply highlight the items you wish to synchronize, then click the 'Script' button below" & ControlChars.CrLf & ControlChars.CrLf)

    AddComment(TxtPreview, Color.Black, FontStyle.Bold, 8, "How EXACTLY are my objects different?" & ControlChars.CrLf)
    AddComment(TxtPreview, Color.Black, FontStyle.Regular, 8, "While the Database Inspector does not have a text-compare facility built in (hence the 'very simple'), it offers this facility by means of the third-party software integration. By using this facility, you are able to find the exact differences in your database structure." & ControlChars.CrLf & _
        ControlChars.CrLf & _
        "We recommend WinMerge to conduct your text-comparisons, which is a free tool available from http://winmerge.sourceforge.net. Once installed, simply use our 'Third Party Integration' option from the main menu to pass the source and destination structures to the WinMerge command-line" & ControlChars.CrLf & ControlChars.CrLf)

    AddComment(TxtPreview, Color.Black, FontStyle.Bold, 8, "Filtering your data" & ControlChars.CrLf)
    AddComment(TxtPreview, Color.Black, FontStyle.Regular, 8, "If there are entities in your database which you do not want transferred, you may create an 'Ignore Rule' via the Rules tab at the top of the screen" & ControlChars.CrLf & ControlChars.CrLf)

    AddComment(TxtPreview, Color.Black, FontStyle.Bold, 8, "Synchronizing the data (not just the structure) in your database" & ControlChars.CrLf)
    AddComment(TxtPreview, Color.Black, FontStyle.Regular, 8, "While the ability to synchronize all data between your databases falls well outside the scope of this software (we are 'very simple' after all), we did include a particularly useful function which most developers will appreciate - the ability to mirror tables." & ControlChars.CrLf & ControlChars.CrLf & _
    "Mapping-table synchronization means that you can specify that the ENTIRE CONTENTS of a table (including primary key information) are mirrored in the destination database. This type of function is intended for database tables which carry 'mapping' or 'lookup' values only, such as a list of zip-codes or salutations (Mr, Mrs, Sir etc)" & ControlChars.CrLf & ControlChars.CrLf)

  End Sub


  ''' <summary>
  ''' Fills TxtCommandLineInfo from CommandLineReadMe.rtf, which is looked for in the parent folder
  ''' of the executable's folder. Any failure along the way, such as the executable's folder having
  ''' no parent, is swallowed, and the fallback text is used instead.
  ''' </summary>
  Private Sub ShowCommandLineInstructions()
    Try
      Dim DirInfo As New DirectoryInfo(Path.GetDirectoryName(Application.ExecutablePath))
      DirInfo = DirInfo.Parent
      Dim FileInfo As New FileInfo(Path.Combine(DirInfo.FullName, "CommandLineReadMe.rtf"))
      If FileInfo.Exists Then TxtCommandLineInfo.LoadFile(FileInfo.FullName)
    Catch ex As Exception
      'That's ok
    End Try

    ' The fallback is written only while the box is still empty, so text loaded from the file, or
    ' already in the box, is kept.
    If TxtCommandLineInfo.Text = "" Then
      AddComment(TxtCommandLineInfo, Color.Black, FontStyle.Regular, 8, "Please run the command line with the -help flag for detailed instructions..." & ControlChars.CrLf & ControlChars.CrLf)
      AddComment(TxtCommandLineInfo, Color.Gray, FontStyle.Regular, 8, Application.ExecutablePath & " -help" & ControlChars.CrLf & ControlChars.CrLf)
    End If
  End Sub


  ''' <summary>
  ''' Welcome text shown when a profile is loaded. At the end, the same content is copied into the
  ''' trace box.
  ''' </summary>
  Private Sub ShowWelcome()

    Me.TxtPreview.Clear()

    AddComment(TxtPreview, Color.DimGray, FontStyle.Regular, 15, "Welcome" & ControlChars.CrLf & ControlChars.CrLf)

    ' Same edition and seconds check as in ShowInstructions.
    If [Global].License.Version = DBInspectorLicense.DBInspectorLicenseGenerator.DBInspectorVersion.SimpleEdition Then
      If Date.Now.Second > 7 Then
        AddComment(TxtPreview, Color.DarkBlue, FontStyle.Regular, 8, "Rather than paying hundreds of dollars to synchronize every aspect of your database, the Very Simple Database Inspector has been developed to synchronize only the most common database changes, with a price set to match - it is free. We don't ask for money for the Very Simple Database Inspector, but if you find it useful please consider registration." & ControlChars.CrLf & ControlChars.CrLf)
      End If
    End If

    AddComment(TxtPreview, Color.Black, FontStyle.Bold, 8, "Getting Started" & ControlChars.CrLf)
    AddComment(TxtPreview, Color.Black, FontStyle.Regular, 8, "The Very Simple Database Inspector is just that - a simple way of comparing and synchronizing database schemas without any unnecessary jargon or complex features. To begin comparing databases, simply enter your connection details into the panel above, then press the green 'Compare' button on the right." & ControlChars.CrLf & ControlChars.CrLf)

    AddComment(TxtPreview, Color.Black, FontStyle.Bold, 8, "Multiple Database Support" & ControlChars.CrLf)
    AddComment(TxtPreview, Color.Black, FontStyle.Regular, 8, "The Very Simple Database Inspector supports both Sql Server and Microsoft Access so you don't have to buy multiple synchronization packages for your differing development architectures." & ControlChars.CrLf & ControlChars.CrLf)


    AddComment(TxtPreview, Color.Black, FontStyle.Bold, 8, "Compare database tables, views, stored procedures, functions, triggers, and indexes" & ControlChars.CrLf)
    AddComment(TxtPreview, Color.Black, FontStyle.Regular, 8, "The Very Simple Database Inspector will detect differences between your databases and provide SQL to allow one-click synchronization between table definitions, column definitions, primary key information, stored procedures, views, functions, triggers, and indexes." & ControlChars.CrLf & _
    ControlChars.CrLf & _
    "All changes are presented in a filterable list allowing you to isolate particular types of changes. Simply click on an item to synchronize the structure between the two databases." & ControlChars.CrLf & ControlChars.CrLf)

    AddComment(TxtPreview, Color.Black, FontStyle.Bold, 8, "Synchronize Mapping Tables" & ControlChars.CrLf)
    AddComment(TxtPreview, Color.Black, FontStyle.Regular, 8, "Chances are your database contains one or more mapping tables - tables which contain hard-coded data which is required to be static across all databases, such as a list of countries. The Very Simple Database Inspector allows you to identify your mapping tables and synchronize their contents between databases - simply click on the 'Mapping Tables' tab beside the 'Connection' tab above." & ControlChars.CrLf & ControlChars.CrLf)


    AddComment(TxtPreview, Color.Black, FontStyle.Bold, 8, "Helpful warnings and pointers" & ControlChars.CrLf)
    AddComment(TxtPreview, Color.Black, FontStyle.Regular, 8, "Where an item is unable to be updated, or the software has detected some type of anomoly, the Very Simple Database Inspector will advise the user in clear easy to read language, and in some cases provide instructions on circumventing or resolving the problem. You may periodically see these messages in red writing on the details panel." & ControlChars.CrLf & ControlChars.CrLf)

    AddComment(TxtPreview, Color.Black, FontStyle.Bold, 8, "Built in SQL Editor" & ControlChars.CrLf)
    AddComment(TxtPreview, Color.Black, FontStyle.Regular, 8, "Use the built in Sql Editor to customize your commands to exactly how you want. Unlike other synchronization software, you do not have to copy/paste your sql to a third party editor. All changes you make are updated back to the synchronization tool and can be applied with a simple mouse click." & ControlChars.CrLf & ControlChars.CrLf)

    AddComment(TxtPreview, Color.Black, FontStyle.Bold, 8, "Search database structures" & ControlChars.CrLf)
    AddComment(TxtPreview, Color.Black, FontStyle.Regular, 8, "The search function allows you to quickly find structures in your database according to a key word or phrase. An excellent use of this is for finding stored procedures or views which refer to a column name. Alternatively, you may want to find indexes which refer to a particular table." & ControlChars.CrLf & _
    ControlChars.CrLf & _
    "To use the search function, click the magnifying glass beside the connection details (above) of the database in question. Alternatively, if you have already compared databases, use the search bar in the 'Source' and 'Destination' tabs." & ControlChars.CrLf & ControlChars.CrLf)


    AddComment(TxtPreview, Color.Black, FontStyle.Bold, 8, "Rules Wizard" & ControlChars.CrLf)
    AddComment(TxtPreview, Color.Black, FontStyle.Regular, 8, "Not all structures should be synchronized, and the Very Simple Database Inspector recognises this. Use the Rules Wizard to recognise certain structures and perform actions on them, such as ignoring any changes on a particular stored procedure." & ControlChars.CrLf & _
    ControlChars.CrLf & _
    "The Rules Wizard turns the Very Simple Database Inspector from a blind comparison tool into an intelligent, adaptive tool which will accomodate a large variety of database structures and personal preferences. To use the Rules Wizard, select the 'Rules' tab above (beside the Connection tab)." & ControlChars.CrLf & ControlChars.CrLf)

    AddComment(TxtPreview, Color.Black, FontStyle.Bold, 8, "Integrate with third party software" & ControlChars.CrLf)
    AddComment(TxtPreview, Color.Black, FontStyle.Regular, 8, "The Very Simple Database Inspector embraces the power of your other software by allowing you to specify command line arguments to run against it. Use key phrases to send either the source or destination sql to any software of your choice (which supports command lines). You may add integration via the Tools menu above." & ControlChars.CrLf & ControlChars.CrLf)

    AddComment(TxtPreview, Color.Black, FontStyle.Bold, 8, "Command Line Support" & ControlChars.CrLf)
    AddComment(TxtPreview, Color.Black, FontStyle.Regular, 8, "Check the 'Command Line' tab at the top of the screen to find out more about controlling the Very Simple Database Inspector via the command line." & ControlChars.CrLf & ControlChars.CrLf)

    AddComment(TxtPreview, Color.DimGray, FontStyle.Bold, 8, "Enjoy!!!" & ControlChars.CrLf & ControlChars.CrLf)

    ' Copies the finished welcome RTF into TxtTrace, replacing whatever that box held.
    Me.TxtTrace.Rtf = TxtPreview.Rtf
  End Sub


  ''' <summary>
  ''' Appends Msg in the given colour, style and point size. It moves the selection to the end of
  ''' the text, sets the selection colour and font there, and then inserts the text, so the
  ''' formatting applies only to the new run. The earlier text keeps its own formatting. A new font
  ''' object is created on every call; the last argument to the Font constructor is the GDI
  ''' character set 0.
  ''' </summary>
  Private Sub AddComment(ByVal Txt As RichTextBox, ByVal C As Color, ByVal FS As FontStyle, ByVal FontSize As Single, ByVal Msg As String)
    Txt.SelectionStart = Txt.TextLength + 1
    Txt.SelectionColor = C
    Txt.SelectionFont = New Font("Century Gothic", FontSize, FS, GraphicsUnit.Point, CType(0, Byte))
    Txt.SelectedText = Msg
  End Sub

#End Region


#Region "Results list helper functions"

  ''' <summary>
  ''' Shared by the three result lists. All four buttons are disabled first, and then re-enabled
  ''' according to the selection. With several items selected, only Run and Script become enabled
  ''' and the preview keeps its previous text. With exactly one item selected, Edit and Command Line
  ''' are enabled too and that item is previewed.
  ''' </summary>
  Private Sub Lst_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles LstResults.SelectedIndexChanged, LstSource.SelectedIndexChanged, LstDestination.SelectedIndexChanged
    Dim List As System.Windows.Forms.ListView = DirectCast(sender, System.Windows.Forms.ListView)
    Me.BtnRunSql2.Enabled = False
    Me.BtnEditSql2.Enabled = False
    Me.BtnScriptSql.Enabled = False
    Me.BtnCommandLine.Enabled = False

    If List Is Nothing OrElse List.SelectedItems.Count = 0 Then
      ShowInstructions()
    Else
      ' Run, Edit and Command Line are visible only for the differences list; the source and
      ' destination lists keep only the Script button.
      If sender Is LstResults Then
        BtnRunSql2.Visible = True
        BtnEditSql2.Visible = True
        BtnCommandLine.Visible = True
      Else
        BtnRunSql2.Visible = False
        BtnEditSql2.Visible = False
        BtnCommandLine.Visible = False
      End If
      Me.BtnRunSql2.Enabled = True
      Me.BtnScriptSql.Enabled = True

      If List.SelectedItems.Count = 1 Then
        ' Each list item's Tag must hold a SqlCommand. Any other type makes DirectCast throw, and
        ' a Tag of Nothing reaches ShowPreview as Nothing.
        Dim SqlCmd As SqlCommand = DirectCast(List.SelectedItems(0).Tag, SqlCommand)
        ShowPreview(SqlCmd)
        Me.BtnCommandLine.Enabled = True
        Me.BtnEditSql2.Enabled = True
      End If

    End If

  End Sub


  ''' <summary>
  ''' Maps the selected results tab to its list. Any other tab gives Nothing, so callers must check
  ''' for it.
  ''' </summary>
  Private Function CurrentResultList() As System.Windows.Forms.ListView
    If TabResults.SelectedTab Is TPDifference Then
      Return LstResults
    ElseIf TabResults.SelectedTab Is TPSource Then
      Return LstSource
    ElseIf TabResults.SelectedTab Is TPDestination Then
      Return LstDestination
    Else
      Return Nothing
    End If
  End Function


  ''' <summary>
  ''' Changes only the differences list to list view; the source and destination lists keep their
  ''' current view.
  ''' </summary>
  Private Sub MIViewList_Click(ByVal sender As Object, ByVal e As EventArgs)
    LstResults.View = System.Windows.Forms.View.List
  End Sub


  Private Sub MIViewIcons_Click(ByVal sender As Object, ByVal e As EventArgs)
    LstResults.View = System.Windows.Forms.View.LargeIcon
  End Sub

#End Region


#Region "Profile helper functions"

  ''' <summary>
  ''' Rebuilds the profile menus from [Global].Profiles. The sort happens in place, so the shared
  ''' list is left in name order afterwards. With LoadMostRecent set, the list is first sorted by
  ''' date and the last item is loaded, before the name sort that orders the menu.
  ''' </summary>
  Private Sub LoadExistingProfiles(ByVal LoadMostRecent As Boolean)
    Try
      Cursor.Current = Cursors.WaitCursor
      Me.CMPreviousSynchs.MenuItems.Clear()

      ' With no profiles, control passes to the New button handler and the menus stay empty.
      If [Global].Profiles.Count = 0 Then
        BtnNew_Click(Nothing, Nothing)
        Exit Sub
      End If

      If LoadMostRecent Then
        [Global].Profiles.Sort(New Profile.ProfileComparer(Profile.ProfileComparer.ProfileComparerTypes.bydate))
        LoadProfile(DirectCast([Global].Profiles.Item([Global].Profiles.Count - 1), Profile))
      End If

      [Global].Profiles.Sort(New Profile.ProfileComparer(Profile.ProfileComparer.ProfileComparerTypes.byname))
      Dim P As Profile
      ' Each menu item carries only the profile name. OnProfileClicked finds the profile again by
      ' matching that text.
      For Each P In [Global].Profiles
        Dim MI As New MenuItem(P.Name)
        AddHandler MI.Click, AddressOf OnProfileClicked
        Me.CMPreviousSynchs.MenuItems.Add(MI)
      Next

      ' The main-menu Open entry is cleared and then merged from the context menu, so both list
      ' the same profiles and their handlers.
      Me.MMOpenProfile.MenuItems.Clear()
      Me.MMOpenProfile.MergeMenu(Me.CMPreviousSynchs)

    Catch ex As Exception
      Cursor.Current = Cursors.Default
      MsgBox("Your previously created profiles could not be loaded: " & ex.Message)
    End Try
  End Sub


  ''' <summary>
  ''' Builds the Command Line button's drop-down from the sorted [Global].CommandLines, capped at
  ''' [Global].MaximumCommandLines entries. The cap is checked after each item is added, so at least
  ''' one item is shown whenever any exist. For example, with a cap of 5 and 8 command lines, the
  ''' first 5 in sorted order are listed.
  ''' </summary>
  Private Sub LoadExistingCommandLines()
    Try
      Dim CmMenus As New ContextMenu
      Cursor.Current = Cursors.WaitCursor

      [Global].CommandLines.Sort(New CommandLine.CommandLineComparer)

      Dim GeneratedCommandLines As Integer = 0

      For Each CmdLine As CommandLine In [Global].CommandLines
        Dim MI As New MenuItem(CmdLine.FriendlyName)
        AddHandler MI.Click, AddressOf OnCommandLineClicked
        CmMenus.MenuItems.Add(MI)
        GeneratedCommandLines += 1
        If GeneratedCommandLines >= [Global].MaximumCommandLines Then Exit For
      Next

      Me.BtnCommandLine.DropDownMenu = CmMenus

      ' The default is the last item in the sorted list even when the cap hides it. In the example
      ' above, that is the 8th item.
      If [Global].CommandLines.Count > 0 Then Me.DefaultCommandLine = DirectCast([Global].CommandLines([Global].CommandLines.Count - 1), CommandLine)

    Catch ex As Exception
      Cursor.Current = Cursors.Default
      MsgBox("Your previously created profiles could not be loaded: " & ex.Message)
    End Try

  End Sub


  ''' <summary>
  ''' Replaces the engine, loads both connection panels and the profile type, and clears all three
  ''' result lists. It then shows the welcome text and hides the result pane. CurrentProfile is set
  ''' before the engine connects and before rules and mappings are bound, because LoadMappings reads
  ''' CurrentProfile.
  ''' </summary>
  Private Sub LoadProfile(ByVal P As Profile)
    [Global].Engine = New Engine
    ' The mapping control stays hidden until LoadMappings binds it again with the new engine's
    ' source connection.
    Me.ViewMappingsControl1.Visible = False

    Me.Source.LoadSettings(P.Source)
    Me.Destination.LoadSettings(P.Destination)
    Me.TxtProfileName.Text = P.Name

    Try
      ' The combo index mapping (0 = none, 1 = Access, 2 = Sql Server, 3 = MySql) must match the
      ' one in SaveCurrentProfile.
      Select Case P.Type
        Case ConnectionSettings.ProfileTypes.SqlServer
          Me.DrpProfileType.SelectedIndex = 2
        Case ConnectionSettings.ProfileTypes.MSAccess
          Me.DrpProfileType.SelectedIndex = 1
        Case ConnectionSettings.ProfileTypes.MySql
          Me.DrpProfileType.SelectedIndex = 3
        Case Else
          Me.DrpProfileType.SelectedIndex = 0
      End Select
    Catch ex As Exception
      ' An unrecognised type is logged and reset to index 0, which SaveCurrentProfile then refuses
      ' as "no database type".
      System.Diagnostics.Trace.WriteLine("An unsupported profile type '" & P.Type & " was called. The profile type has been reset", "error")
      Me.DrpProfileType.SelectedIndex = 0
    End Try

    Me.LstDestination.Items.Clear()
    Me.LstSource.Items.Clear()
    Me.LstResults.Items.Clear()

    ShowWelcome()

    ShowResultPane(False)

    CurrentProfile = P

    [Global].Engine.Connect(True, True)

    Me.ViewRulesControl1.BindData(CurrentProfile)
    LoadMappings()
  End Sub

#End Region


#Region "Mapping events"

  ''' <summary>
  ''' Returns True only when the mapping tables were bound from an opened source connection. It
  ''' returns False when there is no source panel, engine, inspector or connection, and also after
  ''' the error message box, because the Catch path returns the default value False.
  ''' </summary>
  Private Function LoadMappings() As Boolean
    Me.ViewMappingsControl1.Visible = False

    If Me.Source Is Nothing Then
      Return False
    Else
      Dim SourceDatabase As SydaRa.DB.BaseDatabase

      Try
          ' A Return inside the Try still runs the Finally block. SourceDatabase is declared outside
          ' the Try so the Finally can reach it, and it is still Nothing on these early exits.
          If ([Global].Engine Is Nothing) OrElse ([Global].Engine.Inspector1 Is Nothing) Then Return False
          SourceDatabase = [Global].Engine.Inspector1.GetConnection
          If SourceDatabase Is Nothing Then Return False
          SourceDatabase.OpenConnection()

          Me.ViewMappingsControl1.BindTables(SourceDatabase, CurrentProfile)
          Me.ViewMappingsControl1.Visible = True
          Return True

      Catch ex As Exception
          MsgBox("The mapping tables could not be bound: " & ex.Message, MsgBoxStyle.OKOnly, "Database Inspector")
      Finally
          If SourceDatabase IsNot Nothing Then SourceDatabase.CloseConnection()
      End Try
    End If
  End Function


  ''' <summary>
  ''' Any False result shows this prompt. After an exception the user therefore sees the binding
  ''' error first and then this prompt.
  ''' </summary>
  Private Sub OnViewMappings_ReloadTables() Handles ViewMappingsControl1.ReloadTables, BtnLoadMappings.LinkClicked
    If Not LoadMappings() Then
      MsgBox("Please specify a valid source connection first", MsgBoxStyle.OKOnly, "Mappings")
    End If
  End Sub

#End Region


#Region "Profile events"

  ''' <summary>
  ''' Loads the first profile whose name equals the clicked menu text. If none matches, nothing
  ''' happens.
  ''' </summary>
  Private Sub OnProfileClicked(ByVal sender As Object, ByVal e As EventArgs)
    Dim MI As MenuItem = DirectCast(sender, MenuItem)

    Dim Title As String = MI.Text
    Dim P As Profile

    For Each P In [Global].Profiles
      If Title = P.Name Then
        LoadProfile(P)
        Exit For
      End If
    Next
  End Sub


  Private Sub BtnOpenSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOpenSettings.Click
    If [Global].Profiles.Count = 0 Then
      MsgBox("You have no previously saved profiles. Use the New button to create one", MsgBoxStyle.OKOnly, "SydaRa Database Inspector")
    Else
      ' Opens the profile list at the button's right edge, level with its top.
      Me.CMPreviousSynchs.Show(Me.BtnOpenSettings, New Point(Me.BtnOpenSettings.Width, 0))
    End If
  End Sub


  Private Sub BtnSaveSettings_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnSaveSettings.Click, MMSaveProfile.Click
    SaveCurrentProfile()
  End Sub


  ''' <summary>
  ''' Runs only for a current profile that is not yet saved; otherwise it does nothing and returns
  ''' False. Validation problems are collected in SB and reported together, so a missing name and a
  ''' missing type can both appear in one message. Returns True only after a successful write.
  ''' </summary>
  Private Function SaveCurrentProfile() As Boolean
    Dim SB As New SydaRa.Text.StringBuilder(ControlChars.CrLf, 100, True)

    If CurrentProfile IsNot Nothing AndAlso Not CurrentProfile.IsSaved Then

      Try
          Cursor.Current = Cursors.WaitCursor
          Dim PreviousName As String = CurrentProfile.Name

          ' The trimmed name is written back to the text box so that the duplicate check and the
          ' saved name use the same text.
          Me.TxtProfileName.Text = Trim(Me.TxtProfileName.Text)

          If Me.TxtProfileName.Text = "" Then
              SB.Append("Please specify a name for this profile")
              Me.TxtProfileName.Focus()
          Else
              Dim P As Profile
              For Each P In [Global].Profiles
                  ' The duplicate check ignores case and skips the current profile, so re-saving
                  ' under its own name is allowed. Typing " live " when another profile is called
                  ' "Live" trims to "live" and is rejected. Exit Function then returns False, and
                  ' Finally still restores the cursor.
                  If P IsNot CurrentProfile AndAlso P.Name.ToLower = Me.TxtProfileName.Text.ToLower Then
                      MsgBox("There is already a profile called '" & Me.TxtProfileName.Text & "', please choose another", MsgBoxStyle.OKOnly, "SydaRa Database Inspector")
                      Me.TxtProfileName.Focus()
                      Exit Function
                  End If
              Next
          End If

          ' Fields are copied from the form even when validation has failed. Only Name is rolled
          ' back below.
          CurrentProfile.Name = Me.TxtProfileName.Text
          CurrentProfile.WhenLastAccessed = Date.Now
          CurrentProfile.Source = Me.Source.GetSettings
          CurrentProfile.Destination = Me.Destination.GetSettings

          ' Combo index to type, the reverse of the mapping in LoadProfile: 1 = Access, 2 = Sql
          ' Server, 3 = MySql. Index 0, or no selection, is a validation error.
          Select Case Me.DrpProfileType.SelectedIndex
              Case 1 : CurrentProfile.Type = ConnectionSettings.ProfileTypes.MSAccess
              Case 2 : CurrentProfile.Type = ConnectionSettings.ProfileTypes.SqlServer
              Case 3 : CurrentProfile.Type = ConnectionSettings.ProfileTypes.MySql
              Case Else
                  Me.DrpProfileType.Focus()
                  SB.Append("Please specify a database type")
          End Select

          If SB.Length > 0 Then
              ' The profile keeps its old name, so a later rename still finds the old file.
              CurrentProfile.Name = PreviousName
              MsgBox(SB.ToString, MsgBoxStyle.OKOnly, "Save Profile")
          Else
              ' Mapping selections are stored into the profile before it is written to disk.
              Me.ViewMappingsControl1.Save(CurrentProfile)

              If PreviousName <> CurrentProfile.Name Then
                  ' Written before the old file goes, so a failed write leaves the profile on
                  ' disk; written again below, as on a case-insensitive disk a case-only rename
                  ' deletes the same file.
                  SydaRa.Objects.Serialization.SaveObjectToDisk(CurrentProfile, Path.Combine([Global].PathToProfiles.FullName, CurrentProfile.Name & ".bbs"), "data")
                  'Delete the file saved under the previous name
                  Dim FileInfo As New FileInfo(Path.Combine([Global].PathToProfiles.FullName, PreviousName & ".bbs"))
                  If FileInfo.Exists Then FileInfo.Delete()
              End If

              ' Profiles are stored as the profile name plus ".bbs" under [Global].PathToProfiles.
              SydaRa.Objects.Serialization.SaveObjectToDisk(CurrentProfile, Path.Combine([Global].PathToProfiles.FullName, CurrentProfile.Name & ".bbs"), "data")

              ' After a rename, the menus are rebuilt and the profile that sorts last by date is
              ' reloaded; WhenLastAccessed was just set to the current time.
              If PreviousName <> CurrentProfile.Name Then LoadExistingProfiles(True)

              Return True
          End If

      Catch ex As Exception
          MsgBox("Your profile could not be saved: " & ex.Message)
      Finally
          Cursor.Current = Cursors.Default
      End Try
    End If
  End Function

#End Region

End Class
