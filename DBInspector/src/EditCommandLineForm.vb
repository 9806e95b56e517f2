''' <summary>
''' Dialog that creates or edits one third-party command line. CommandAdded is True only after OK
''' passed validation; CommandToEdit then holds the edited command line (the object passed in,
''' or a new one).
''' </summary>
Public Class EditCommandLineForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stays False after Cancel or closing the window, and becomes True only at the end of a
    ''' successful SaveCommand, after both required boxes were non-empty.
    ''' </summary>
    Public CommandAdded As Boolean = False
    ''' <summary>
    ''' CommandLine is a reference type (the constructor tests it with Is Nothing), so when an
    ''' existing object is passed in, SaveCommand writes straight into the caller's object.
    ''' </summary>
    Public CommandToEdit As CommandLine

    Friend WithEvents LblFriendlyName As System.Windows.Forms.Label
    Friend WithEvents TxtFriendlyName As System.Windows.Forms.TextBox
    Friend WithEvents LblFilePath As System.Windows.Forms.Label
    Friend WithEvents TxtFilePath As System.Windows.Forms.TextBox
    Friend WithEvents BtnBrowse As System.Windows.Forms.Button
    Friend WithEvents LblArguments As System.Windows.Forms.Label
    Friend WithEvents TxtArguments As System.Windows.Forms.TextBox
    Friend WithEvents LblPlaceholders As System.Windows.Forms.Label
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button

    ''' <summary>
    ''' Passing Nothing starts a new command line, so CommandToEdit is never Nothing once the
    ''' constructor returns.
    ''' </summary>
    Public Sub New(ByVal Cmd As CommandLine)
        MyBase.New()
        InitializeComponent()
        If Cmd Is Nothing Then
            CommandToEdit = New CommandLine
            Me.Text = "New Command Line"
        Else
            CommandToEdit = Cmd
            Me.Text = "Edit Command Line"
        End If
        ' The boxes are filled only after InitializeComponent, because the text boxes do not exist
        ' before it runs.
        TxtFriendlyName.Text = CommandToEdit.FriendlyName
        TxtFilePath.Text = CommandToEdit.FilePath
        TxtArguments.Text = CommandToEdit.CommandLineArgs
    End Sub

    Private Sub InitializeComponent()
        Dim TopLeftRight As System.Windows.Forms.AnchorStyles = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Dim TopRight As System.Windows.Forms.AnchorStyles = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Dim BottomRight As System.Windows.Forms.AnchorStyles = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right

        Me.LblFriendlyName = New System.Windows.Forms.Label
        Me.TxtFriendlyName = New System.Windows.Forms.TextBox
        Me.LblFilePath = New System.Windows.Forms.Label
        Me.TxtFilePath = New System.Windows.Forms.TextBox
        Me.BtnBrowse = New System.Windows.Forms.Button
        Me.LblArguments = New System.Windows.Forms.Label
        Me.TxtArguments = New System.Windows.Forms.TextBox
        Me.LblPlaceholders = New System.Windows.Forms.Label
        Me.BtnOK = New System.Windows.Forms.Button
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()

        Me.LblFriendlyName.Location = New System.Drawing.Point(12, 15)
        Me.LblFriendlyName.Size = New System.Drawing.Size(80, 20)
        Me.LblFriendlyName.Name = "LblFriendlyName"
        Me.LblFriendlyName.Text = "Name"

        Me.TxtFriendlyName.Anchor = TopLeftRight
        Me.TxtFriendlyName.Location = New System.Drawing.Point(96, 12)
        Me.TxtFriendlyName.Size = New System.Drawing.Size(392, 20)
        Me.TxtFriendlyName.Name = "TxtFriendlyName"
        Me.TxtFriendlyName.TabIndex = 0

        Me.LblFilePath.Location = New System.Drawing.Point(12, 43)
        Me.LblFilePath.Size = New System.Drawing.Size(80, 20)
        Me.LblFilePath.Name = "LblFilePath"
        Me.LblFilePath.Text = "Program"

        Me.TxtFilePath.Anchor = TopLeftRight
        Me.TxtFilePath.Location = New System.Drawing.Point(96, 40)
        Me.TxtFilePath.Size = New System.Drawing.Size(311, 20)
        Me.TxtFilePath.Name = "TxtFilePath"
        Me.TxtFilePath.TabIndex = 1

        Me.BtnBrowse.Anchor = TopRight
        Me.BtnBrowse.Location = New System.Drawing.Point(413, 38)
        Me.BtnBrowse.Size = New System.Drawing.Size(75, 23)
        Me.BtnBrowse.Name = "BtnBrowse"
        Me.BtnBrowse.TabIndex = 2
        Me.BtnBrowse.Text = "Browse..."

        Me.LblArguments.Location = New System.Drawing.Point(12, 71)
        Me.LblArguments.Size = New System.Drawing.Size(80, 20)
        Me.LblArguments.Name = "LblArguments"
        Me.LblArguments.Text = "Arguments"

        Me.TxtArguments.Anchor = TopLeftRight
        Me.TxtArguments.Location = New System.Drawing.Point(96, 68)
        Me.TxtArguments.Size = New System.Drawing.Size(392, 20)
        Me.TxtArguments.Name = "TxtArguments"
        Me.TxtArguments.TabIndex = 3

        Me.LblPlaceholders.Anchor = TopLeftRight
        Me.LblPlaceholders.Location = New System.Drawing.Point(96, 94)
        Me.LblPlaceholders.Size = New System.Drawing.Size(392, 56)
        Me.LblPlaceholders.Name = "LblPlaceholders"
        Me.LblPlaceholders.Text = "In the arguments, [dbinspectorsource] is replaced by the path of a file holding the selected item's SQL, " & _
            "and [dbinspectordestination] by the path of a file holding the current definition of the object in the destination database."

        Me.BtnOK.Anchor = BottomRight
        Me.BtnOK.Location = New System.Drawing.Point(332, 160)
        Me.BtnOK.Size = New System.Drawing.Size(75, 23)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.TabIndex = 4
        Me.BtnOK.Text = "OK"

        Me.BtnCancel.Anchor = BottomRight
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Location = New System.Drawing.Point(413, 160)
        Me.BtnCancel.Size = New System.Drawing.Size(75, 23)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.TabIndex = 5
        Me.BtnCancel.Text = "Cancel"

        Me.AcceptButton = Me.BtnOK
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(500, 195)
        Me.Controls.Add(Me.LblFriendlyName)
        Me.Controls.Add(Me.TxtFriendlyName)
        Me.Controls.Add(Me.LblFilePath)
        Me.Controls.Add(Me.TxtFilePath)
        Me.Controls.Add(Me.BtnBrowse)
        Me.Controls.Add(Me.LblArguments)
        Me.Controls.Add(Me.TxtArguments)
        Me.Controls.Add(Me.LblPlaceholders)
        Me.Controls.Add(Me.BtnOK)
        Me.Controls.Add(Me.BtnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "EditCommandLineForm"
        Me.ResumeLayout(False)
    End Sub

    Private Sub BtnBrowse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnBrowse.Click
        Using Dlg As New System.Windows.Forms.OpenFileDialog
            ' Only an OK choice in the file dialog replaces the path; cancelling leaves whatever
            ' was typed.
            If Dlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then TxtFilePath.Text = Dlg.FileName
        End Using
    End Sub

    ''' <summary>
    ''' BtnOK has no DialogResult of its own, so the form stays open with the user's input whenever
    ''' validation fails.
    ''' </summary>
    Private Sub BtnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        SaveCommand()
    End Sub

    Private Sub BtnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnCancel.Click
        ' BtnCancel already carries DialogResult.Cancel, so ShowDialog returns Cancel and the flag
        ' stays False.
        CommandAdded = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Validates the boxes; on success copies them into CommandToEdit, sets CommandAdded and
    ''' closes. On failure lists the problems and leaves the form open.
    ''' </summary>
    Friend Function SaveCommand() As Boolean
        Dim ErrMsg As String = ""
        Dim Name As String = TxtFriendlyName.Text.Trim
        Dim FilePath As String = TxtFilePath.Text.Trim

        If Name = "" Then
            ErrMsg &= "Please enter a name for this command line" & vbCrLf
        End If
        If FilePath = "" Then
            ErrMsg &= "Please enter the path of the program to run" & vbCrLf
        End If

        ' All problems are gathered into one box; with both fields blank it shows two lines, and
        ' TrimEnd drops the final line break.
        If ErrMsg <> "" Then
            MsgBox(ErrMsg.TrimEnd, MsgBoxStyle.OkOnly, "Third Party Integration")
            Return False
        End If

        ' Nothing is written until validation passes, so a rejected OK leaves CommandToEdit as it
        ' was.
        CommandToEdit.FriendlyName = Name
        CommandToEdit.FilePath = FilePath
        CommandToEdit.CommandLineArgs = TxtArguments.Text
        CommandAdded = True
        ' DialogResult is set before Close so that ShowDialog reports OK to the caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
        Return True
    End Function

End Class
