' Startup and shared state for a database comparison tool. Main validates the licence without
' prompting and loads saved profiles. It then opens the console form, or, when arguments are
' present, runs one unattended scripting job through ProcessCommandLine. The limit properties read
' License on every access, so they follow whatever CheckLicense last assigned. The profile, temp
' and command folders are found relative to the executable's parent folder and created on first
' use.
Imports SydaRa.DB.DBInspector
Imports SydaRa
Imports SydaRa.Forms

Imports System.Reflection
Imports System.IO
Imports System.Xml
Public Module [Global]

    Public Settings As New SydaRa.Forms.Settings

    ''' <summary>
    ''' Replaced by a fresh generator on every CheckLicense call.
    ''' </summary>
    Public License As New DBInspectorLicense.DBInspectorLicenseGenerator

    ''' <summary>
    ''' Untyped list of Profile objects, cleared and refilled by LoadProfilesFromDisk and searched
    ''' by name in ProcessCommandLine.
    ''' </summary>
    Public Profiles As New ArrayList


    ''' <summary>
    ''' Only this field's events reach Engine_DoEvents; the engine that ProcessCommandLine creates
    ''' is a local variable and is not attached to the handler.
    ''' </summary>
    Public WithEvents Engine As SydaRa.DB.DBInspector.Engine

    ''' <summary>
    ''' Nothing means not yet loaded; the CommandLines getter fills it on first access.
    ''' </summary>
    Private _CommandLines As ArrayList = Nothing
    ''' <summary>
    ''' A missing licence or any version other than Professional caps the rule count at 5;
    ''' Professional raises it to 1,000,000. The cap is passed to the ApplyRules calls in
    ''' ProcessCommandLine.
    ''' </summary>
    Public ReadOnly Property MaximumRules() As Integer
        Get
            If License Is Nothing OrElse _
                License.Version <> DBInspectorLicense.DBInspectorLicenseGenerator.DBInspectorVersion.Professional Then
                Return 5
            Else
                Return 1000000
            End If
        End Get
    End Property

    Public ReadOnly Property MaximumCommandLines() As Integer
        Get
            Return MaximumRules
        End Get
    End Property

    ''' <summary>
    ''' LoadProfilesFromDisk stops reading once this many profiles are loaded: 7 unless the licence
    ''' is Professional.
    ''' </summary>
    Public ReadOnly Property MaximumSavedProfiles() As Integer
        Get
            If License Is Nothing OrElse _
                License.Version <> DBInspectorLicense.DBInspectorLicenseGenerator.DBInspectorVersion.Professional Then
                Return 7
            Else
                Return 1000000
            End If
        End Get
    End Property

    ''' <summary>
    ''' Loads lazily: each matching file in the commands folder is parsed as XML and its
    ''' data/CommandLine node is deserialized. An exception from any file propagates to the caller,
    ''' but the list is already assigned, so a later get returns what loaded before the failure and
    ''' does not retry.
    ''' </summary>
    Public Property CommandLines() As ArrayList
        Get
            If _CommandLines Is Nothing Then
                _CommandLines = New ArrayList
                Dim oCmd As CommandLine
                For Each fiCmd As FileInfo In PathToCommandLines.GetFiles("*.bbs")
                    Dim xmlDoc As New XmlDocument
                    xmlDoc.Load(fiCmd.FullName)
                    Dim xmlData As XmlElement = xmlDoc.SelectSingleNode("data/CommandLine")
                    oCmd = SydaRa.Objects.Serialization.Deserialize(xmlData, GetType(CommandLine))
                    _CommandLines.Add(oCmd)
                Next
            End If
            Return _CommandLines
        End Get
        Set(ByVal Value As ArrayList)
            ' Assigning Nothing makes the next get reload from disk.
            _CommandLines = Value
        End Set
    End Property

    ''' <summary>
    ''' For an executable in &lt;root&gt;\bin this yields &lt;root&gt;\profiles, creating it when
    ''' absent. PathToTemp and PathToCommandLines follow the same steps for "temp" and "commands".
    ''' </summary>
    Public ReadOnly Property PathToProfiles() As DirectoryInfo
        Get
            Dim diProfile As New DirectoryInfo(Path.GetDirectoryName(Application.ExecutablePath))
            diProfile = diProfile.Parent
            If diProfile.GetDirectories("profiles").Length = 0 Then
                diProfile.CreateSubdirectory("profiles")
            End If
            ' Queried again so that the same line returns both an existing folder and one created
            ' just above.
            diProfile = diProfile.GetDirectories("profiles")(0)
            Return diProfile
        End Get
    End Property

    Public ReadOnly Property PathToTemp() As DirectoryInfo
        Get
            Dim diTemp As New DirectoryInfo(Path.GetDirectoryName(Application.ExecutablePath))
            diTemp = diTemp.Parent
            If diTemp.GetDirectories("temp").Length = 0 Then
                diTemp.CreateSubdirectory("temp")
            End If
            diTemp = diTemp.GetDirectories("temp")(0)
            Return diTemp
        End Get
    End Property

    Public ReadOnly Property PathToCommandLines() As DirectoryInfo
        Get
            Dim diCommandLines As New DirectoryInfo(Path.GetDirectoryName(Application.ExecutablePath))
            diCommandLines = diCommandLines.Parent
            If diCommandLines.GetDirectories("commands").Length = 0 Then
                diCommandLines.CreateSubdirectory("commands")
            End If
            diCommandLines = diCommandLines.GetDirectories("commands")(0)
            Return diCommandLines
        End Get
    End Property

    ''' <summary>
    ''' Reads the stored key and validates it. If it is invalid, or ForcePrompt is set, the key is
    ''' read and validated again, after showing the entry dialog when AllowPrompt permits.
    ''' Validation exceptions are swallowed, so IsValid alone decides. Main passes (False, False),
    ''' so startup never shows the dialog.
    ''' </summary>
    Public Sub CheckLicense(ByVal ForcePrompt As Boolean, _
                                ByVal AllowPrompt As Boolean)

        License = New DBInspectorLicense.DBInspectorLicenseGenerator
        License.ExpectedLicensedTo = ""
        Dim f As LicenseManager.EnterKeyForm
        Dim strKey As String
        Dim oLM As New SydaRa.RegistryEditor("DBInspector")
        ' Created before the Try so that the Finally block can dispose it even when the dialog is
        ' never shown.
        f = New LicenseManager.EnterKeyForm(oLM, License)

        Try
            Cursor.Current = Cursors.WaitCursor

            strKey = oLM.GetKey(License.RegistryKey)
            Try
                License.Validate(strKey, 0)
            Catch
            End Try

            If Not License.IsValid Or ForcePrompt Then
                If AllowPrompt Then f.ShowDialog()
                ' Read again so that any key stored while the dialog was open is the one
                ' validated.
                strKey = oLM.GetKey(License.RegistryKey)
                Try
                    License.Validate(strKey, 0)
                Catch
                End Try
                ' Also shown when the key was already valid and ForcePrompt only reopened the
                ' dialog.
                If License.IsValid Then
                    MsgBox("Thankyou. Your software has been successfully registered and is ready for use.  Enjoy!", MsgBoxStyle.OkOnly, "License Manager")
                End If
            End If

        Catch ex As Exception
            ' Reached for failures outside Validate, such as reading the registry or showing the
            ' dialog.
            MsgBox("Your license could not be validated. Please contact Fernhill Software", MsgBoxStyle.OkOnly, "License Manager")
        Finally
            If Not f Is Nothing Then f.Dispose()
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the list from scratch. IsCurrent is cleared on each profile, so none is marked
    ''' current afterwards. A file that fails to load is traced and skipped and does not count
    ''' toward the cap.
    ''' </summary>
    Public Sub LoadProfilesFromDisk()

        Profiles.Clear()
        Dim count As Integer = 0

        For Each fiPro As FileInfo In PathToProfiles.GetFiles("*.bbs")
            Try
                Dim oPro As SydaRa.DB.DBInspector.Profile = SydaRa.Objects.Serialization.LoadObjectFromDisk(GetType(SydaRa.DB.DBInspector.Profile), fiPro.FullName, "data")
                oPro.IsCurrent = False
                Profiles.Add(oPro)
                count += 1
                ' With a cap of 7, the eighth matching file is never read. The warning is traced
                ' as soon as the seventh loads, even if it was the last file.
                If count >= MaximumSavedProfiles Then
                    Trace.WriteLine("Please upgrade to the Professional version if you wish to save more than " & MaximumSavedProfiles & " concurrent profiles", "error")
                    Exit For
                End If
            Catch ex As Exception
                Trace.WriteLine("Could not load profile at " & Path.GetFileNameWithoutExtension(fiPro.FullName) & ": " & ex.Message, "error")
            End Try
        Next
    End Sub


    ''' <summary>
    ''' STAThread is needed for the Windows Forms message loop and dialogs used below.
    ''' </summary>
    <STAThread()> _
    Public Sub Main()
        Try
            Trace.WriteLine("Checking licence")
            CheckLicense(False, False)
            LoadProfilesFromDisk()

            ' The first element is the executable path, so any further argument selects unattended
            ' mode.
            If Environment.GetCommandLineArgs.Length > 1 Then
                ProcessCommandLine()
            Else
                Dim ofrm As New ConsoleForm
                Application.Run(ofrm)
            End If
        Catch ex As Exception
            Dim Message As String = "An unhandled exception occurred: " & ex.Message
            Trace.WriteLine(Message, "error")

            ' The message box appears only in interactive mode, so unattended runs never block on
            ' a dialog.
            If Environment.GetCommandLineArgs.Length <= 1 Then
                MsgBox(Message, MsgBoxStyle.OkOnly, "Database Inspector")
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Pumps the message queue while the engine works so the form can keep repainting.
    ''' </summary>
    Private Sub Engine_DoEvents() Handles Engine.DoEvents
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Attaches a log listener, answers help requests, and refuses the Free version. It then picks
    ''' a profile by name or builds one from the arguments. Finally it connects, loads, applies
    ''' rules and writes a script to the -saveto path. Errors after the licence check are traced
    ''' rather than thrown.
    ''' </summary>
    Private Sub ProcessCommandLine()
        Dim Cmd() As String
        Cmd = Environment.GetCommandLineArgs()

        Dim strLogTo As String = GetCommandLineVariable(Cmd, "logto")
        ' Without -logto, the log goes to Log.html beside the executable.
        If strLogTo = "" Then strLogTo = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "Log.html")
        Try
            Dim fiLog As New FileInfo(strLogTo)
            Dim dt As SydaRa.IO.Trace.BaseTraceListener
            ' A name ending in .txt gets a plain text listener; any other extension gets the HTML
            ' listener.
            If fiLog.FullName.ToLower.EndsWith(".txt") Then
                dt = New SydaRa.IO.Trace.FileTraceListener _
                        (strLogTo, _
                        "Database Inspector, " & DateTime.Now.ToString("d MMM yyyy h:mm:ss tt"), _
                        30000)
            Else
                dt = New SydaRa.IO.Trace.HTMLTraceListener _
                        (strLogTo, _
                        100000, _
                        "Database Inspector, " & DateTime.Now.ToString("d MMM yyyy h:mm:ss tt"))
            End If
            ' If creating the listener fails, the exception is swallowed and output goes only to
            ' listeners already registered.
            Trace.Listeners.Add(dt)
        Catch ex As Exception


        End Try


        ' Help is recognised when it is the first argument, so -logto may follow it. It is checked
        ' before the licence, so free users can still see the flags.
        If Cmd.Length >= 2 Then
            Dim strArg As String = Cmd(1).ToLower
            ' Strips one leading dash, so "-help", "help", "-?" and "?" all match.
            If strArg.StartsWith("-") Then strArg = strArg.Substring(1)

            If strArg = "help" Or strArg = "?" Then
                Trace.WriteLine("Database Inspector Flags", "info")
                Trace.WriteLine(SydaRa.DB.DBInspector.Profile.GeneralFlags)
                Trace.WriteLine("Sql Server Flags", "info")
                Trace.WriteLine(SydaRa.DB.DBInspector.Profile.MSSqlServerFlags)
                Trace.WriteLine("MS Access Flags", "info")
                Trace.WriteLine(SydaRa.DB.DBInspector.Profile.MSAccessFlags)
                Return
            End If
        End If
        ' Only the Free version is turned away here; any other version proceeds to scripting.
        If License.Version = DBInspectorLicense.DBInspectorLicenseGenerator.DBInspectorVersion.Free Then
            Trace.WriteLine("The command line utility is only available to registered users. Please visit www.fernhillsoftware.example to enquire about upgrading")
            Return
        Else

            Try
                Dim strSaveTo As String = GetCommandLineVariable(Cmd, "saveto")
                If strSaveTo = "" Then
                    Throw New Exception("No path has been specified to save the Sql Script to. Please include a connection string using the '-saveto' switch")
                End If

                ' "source" scripts only the source schema and "destination" only the destination
                ' schema; an empty value compares the two. The value is not lower-cased, so
                ' "Source" is rejected.
                Dim strWhole As String = GetCommandLineVariable(Cmd, "entiredatabase")
                Dim ScriptEntireSource As Boolean = False
                Dim ScriptEntireDestination As Boolean = False

                If strWhole <> "" Then
                    Select Case strWhole
                        Case "source"
                            ScriptEntireSource = True
                        Case "destination"
                            ScriptEntireDestination = True
                        Case Else
                            Throw New Exception("The -entiredatabase flag must have its value set to either 'source' or 'destination'")
                    End Select
                End If

                Dim oEngine As New SydaRa.DB.DBInspector.Engine
                ' Matched case-insensitively against profile names.
                Dim strProfile As String = GetCommandLineVariable(Cmd, "profile").ToLower
                Dim oPro As SydaRa.DB.DBInspector.Profile = Nothing
                If strProfile <> "" Then
                    ' Collects the names checked, for the error message. That message appears only
                    ' when no name matched, so the list then holds every loaded profile.
                    Dim sbProfiles As New SydaRa.Text.StringBuilder(", ", 100, True)

                    For Each oProfile As SydaRa.DB.DBInspector.Profile In Profiles
                        sbProfiles.Append("""" & oProfile.Name & """")
                        If oProfile.Name.ToLower = strProfile Then
                            oPro = oProfile
                            Exit For
                        End If
                    Next
                    If oPro Is Nothing Then
                        Throw New Exception("An unrecognized profile name (" & strProfile & ") was requested. Please make sure that your licence permits you to load this profile and that it is from your existing profile list (" & sbProfiles.ToString & ")")
                    End If
                Else
                    Try
                        ' Without -profile, the connection details and options come from the raw
                        ' arguments.
                        oPro = SydaRa.DB.DBInspector.Profile.LoadFromCommandLine(Cmd, ScriptEntireSource, ScriptEntireDestination)
                    Catch ex As Exception
                        Trace.WriteLine("Your command line was incorrectly formatted: " & ex.Message, "error")
                        Return
                    End Try

                End If

                oEngine.CurrentProfile = oPro
                ' In entire-database mode only the side being scripted is connected and loaded.
                If Not oEngine.Connect(Not ScriptEntireDestination, Not ScriptEntireSource) Then Return
                If Not ScriptEntireDestination AndAlso Not oEngine.LoadSource() Then Throw New Exception("The source database could not be loaded")
                If Not ScriptEntireSource AndAlso Not oEngine.LoadDestination() Then Throw New Exception("The destination database could not be loaded")


                ' Default mode compares both databases and applies rules to the difference. It
                ' then selects every command not marked Ignore, because ScriptDifference writes
                ' the selected ones.
                If Not ScriptEntireDestination And Not ScriptEntireSource Then
                    oEngine.Compare(True)
                    oEngine.ApplyRulesToDifference(MaximumRules, New Hashtable, 0, 0)

                    For Each sql As SydaRa.DB.DBInspector.DBEntities.SqlCommand In oEngine.Inspector2.PendingSql
                        If Not sql.Ignore Then
                            sql.IsSelected = True

                        End If
                    Next
                    Trace.WriteLine("Scripting database difference", "info")
                    oEngine.ScriptDifference(strSaveTo)

                ElseIf ScriptEntireSource Then
                    ' Same selection step as above, over the source structure's pending commands.
                    oEngine.ApplyRulesToSource(MaximumRules, New Hashtable, 0, 0)

                    For Each sql As SydaRa.DB.DBInspector.DBEntities.SqlCommand In oEngine.Inspector1Structure.PendingSql
                        If Not sql.Ignore Then
                            sql.IsSelected = True

                        End If
                    Next
                    Trace.WriteLine("Scripting schema for source database", "info")
                    oEngine.ScriptSource(strSaveTo)

                ElseIf ScriptEntireDestination Then

                    ' Same selection step as above, over the destination structure's pending
                    ' commands.
                    oEngine.ApplyRulesToDestination(MaximumRules, New Hashtable, 0, 0)

                    For Each sql As SydaRa.DB.DBInspector.DBEntities.SqlCommand In oEngine.Inspector2Structure.PendingSql
                        If Not sql.Ignore Then
                            sql.IsSelected = True

                        End If
                    Next
                    Trace.WriteLine("Scripting schema for destination database", "info")
                    oEngine.ScriptDestination(strSaveTo)

                End If
            Catch ex As Exception
                Trace.WriteLine(ex.Message, "error")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Finds "-key" case-insensitively and returns the argument that follows it, with surrounding
    ''' quotes removed. For arguments {app.exe, -SaveTo, "out.sql"} and key "saveto" the result is
    ''' out.sql. An absent key, or one that is the last argument, returns an empty string.
    ''' </summary>
    Private Function GetCommandLineVariable(ByVal Cmd() As String, _
                                ByVal KeyName As String) As String
        If Not KeyName.StartsWith("-") Then KeyName = "-" & KeyName
        KeyName = KeyName.ToLower

        ' Scanning starts at index 0, so the executable path is compared as well. A following flag
        ' is not treated specially: "-saveto -profile" returns "-profile".
        For i As Integer = 0 To Cmd.Length - 1
            Dim str As String = SydaRa.Conversion.ToText(Cmd(i)).ToLower
            If str = KeyName Then
                If i + 1 < Cmd.Length Then
                    Dim strC As String = Cmd(i + 1)

                    If strC.StartsWith("""") And strC.EndsWith("""") Then
                        ' TrimStart and TrimEnd remove every leading and trailing quote, not just
                        ' one of each.
                        strC = strC.TrimStart(""""c).TrimEnd(""""c)
                    End If
                    Return strC
                End If
            End If
        Next
        Return ""

    End Function

End Module
