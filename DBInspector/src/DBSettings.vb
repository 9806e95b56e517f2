' A user control that edits database connection settings for three profile types and shows only
' the panel for the selected type. LoadSettings copies a ConnectionSettings object into the text
' boxes and then assigns ProfileType, which switches the visible panel. GetSettings does the
' reverse and builds a new ConnectionSettings from whatever the boxes currently hold. Both browse
' buttons share one click handler, which calls BrowseFile; BrowseFile stores the target box in
' CurrentTxt so the dialog's FileOk handler knows where to write the chosen path. Clicking
' PBSearch only raises LoadDatabase.
Partial Public Class DBSettings
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Carries no data, so a handler that needs the entered values has to read them from the
    ''' control, for example through GetSettings.
    ''' </summary>
    Public Event LoadDatabase()

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#End Region

#Region " Members "
    ''' <summary>
    ''' Set by BrowseFile before the dialog opens and read by OnFileSelected, because the FileOk
    ''' event has no other link to the text box being filled.
    ''' </summary>
    Private CurrentTxt As TextBox
#End Region

#Region " Properties "

    Private _ProfileType As SydaRa.DB.DBInspector.ConnectionSettings.ProfileTypes = SydaRa.DB.DBInspector.ConnectionSettings.ProfileTypes.none

    Public Property ProfileType() As SydaRa.DB.DBInspector.ConnectionSettings.ProfileTypes
        Get
            Return _ProfileType
        End Get
        Set(ByVal Value As SydaRa.DB.DBInspector.ConnectionSettings.ProfileTypes)
            _ProfileType = Value
            ' All three panels sit at the same spot, so only the matching panel is shown;
            ' ProfileTypes.none hides them all.
            Me.PnlSqlServer.Visible = (Value = SydaRa.DB.DBInspector.ConnectionSettings.ProfileTypes.SqlServer)
            Me.PnlMSAccess.Visible = (Value = SydaRa.DB.DBInspector.ConnectionSettings.ProfileTypes.MSAccess)
            Me.PnlMySql.Visible = (Value = SydaRa.DB.DBInspector.ConnectionSettings.ProfileTypes.MySql)
        End Set
    End Property

    Public Property Heading() As String
        Get
            Return Me.LblHeading.Text
        End Get
        Set(ByVal Value As String)
            Me.LblHeading.Text = Value
        End Set
    End Property

#End Region

#Region " Methods "

    Private Sub BrowseFile(ByVal Txt As TextBox)
        CurrentTxt = Txt
        Dim DialogueBox As OpenFileDialog
        Try
            DialogueBox = New OpenFileDialog
            ' FileOk fires only when the user confirms a file, so cancelling leaves the text box
            ' unchanged. The handler is removed after ShowDialog returns.
            AddHandler DialogueBox.FileOk, AddressOf OnFileSelected
            DialogueBox.ShowDialog()
            RemoveHandler DialogueBox.FileOk, AddressOf OnFileSelected
        Catch ex As Exception
            MsgBox("Your file could not be loaded: " & ex.Message)
        Finally
            ' DialogueBox stays Nothing if the constructor throws, which is why it is checked
            ' before Dispose.
            If Not DialogueBox Is Nothing Then DialogueBox.Dispose()
        End Try
    End Sub

    Private Sub OnFileSelected(ByVal obj As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        CurrentTxt.Text = CType(obj, OpenFileDialog).FileName
    End Sub

    Private Sub BtnBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnBrowseFile.Click, BtnBrowseWorkGroup.Click
        ' Routing depends on the buttons' Name values, so the two buttons must keep distinct
        ' names.
        Dim currentbtnName As String = CType(sender, Button).Name
        If (currentbtnName = Me.BtnBrowseFile.Name) Then
            BrowseFile(Me.MsAccess_File)
        ElseIf (currentbtnName = Me.BtnBrowseWorkGroup.Name) Then
            BrowseFile(Me.MsAccess_WorkGroup)
        End If
    End Sub

    Public Sub LoadSettings(ByVal Settings As SydaRa.DB.DBInspector.ConnectionSettings)
        Me.MsAccess_File.Text = Settings.MsAccessFile
        Me.MsAccess_WorkGroup.Text = Settings.MsAccessWorkgroup
        Me.MSAccess_Password.Text = Settings.MsAccessPassword
        Me.MSAccess_Username.Text = Settings.MsAccessUsername
        ' Runs only when no workgroup was saved. It looks for System.mdw under Microsoft\Access in
        ' the user's application data folder and fills the box only if that file exists. Any error
        ' is ignored, and the box then stays empty.
        If (Me.MsAccess_WorkGroup.Text = "") Then
            Try
                Dim defaultpath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData)
                defaultpath = System.IO.Path.Combine(defaultpath, "Microsoft\Access\System.mdw")
                If (System.IO.File.Exists(defaultpath)) Then
                    Me.MsAccess_WorkGroup.Text = defaultpath
                End If
            Catch ex As Exception

            End Try
        End If


        Me.MSSql_Database.Text = Settings.MsSqlDatabase
        Me.MSSql_Password.Text = Settings.MsSqlPassword
        Me.MSSql_Server.Text = Settings.MsSqlServer
        Me.MSSql_Username.Text = Settings.MsSqlUsername

        Me.MySql_Database.Text = Settings.MySqlDatabase
        Me.MySql_Password.Text = Settings.MySqlPassword
        Me.MySql_Server.Text = Settings.MySqlServer
        Me.MySql_Username.Text = Settings.MySqlUsername
        Me.MySql_Port.Text = Settings.MySqlPort

        ' Assigned last and through the property, so that panel visibility follows the loaded
        ' type.
        ProfileType = Settings.Type
    End Sub

    ''' <summary>
    ''' Every field is copied, including those on hidden panels, so values for other profile types
    ''' survive a load and save round trip. The port is passed on as raw text.
    ''' </summary>
    Public Function GetSettings() As SydaRa.DB.DBInspector.ConnectionSettings
        Dim s As New SydaRa.DB.DBInspector.ConnectionSettings

        s.MsAccessFile = Me.MsAccess_File.Text
        s.MsAccessWorkgroup = Me.MsAccess_WorkGroup.Text
        s.MsAccessPassword = Me.MSAccess_Password.Text
        s.MsAccessUsername = Me.MSAccess_Username.Text

        s.MsSqlDatabase = Me.MSSql_Database.Text
        s.MsSqlPassword = Me.MSSql_Password.Text
        s.MsSqlServer = Me.MSSql_Server.Text
        s.MsSqlUsername = Me.MSSql_Username.Text

        s.MySqlDatabase = Me.MySql_Database.Text
        s.MySqlPassword = Me.MySql_Password.Text
        s.MySqlServer = Me.MySql_Server.Text
        s.MySqlUsername = Me.MySql_Username.Text
        s.MySqlPort = Me.MySql_Port.Text

        s.Type = ProfileType

        Return s
    End Function

#End Region

    Private Sub PBSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PBSearch.Click
        RaiseEvent LoadDatabase()
    End Sub
End Class
