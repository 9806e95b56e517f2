''' <summary>
''' Shown instead of running a default third-party command line whose program is not installed:
''' names the program and shows its description.
''' </summary>
Public Class AboutCommandLinesForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents LblMessage As System.Windows.Forms.Label
    Friend WithEvents TxtDescription As System.Windows.Forms.TextBox
    Friend WithEvents BtnOK As System.Windows.Forms.Button

    Public Sub New(ByVal ApplicationName As String, ByVal Description As String)
        MyBase.New()
        InitializeComponent()
        ' The label names the program as not installed, and the title bar shows the name alone.
        LblMessage.Text = ApplicationName & " is not installed on this computer."
        TxtDescription.Text = Description
        Me.Text = ApplicationName
    End Sub

    Private Sub InitializeComponent()
        Me.LblMessage = New System.Windows.Forms.Label
        Me.TxtDescription = New System.Windows.Forms.TextBox
        Me.BtnOK = New System.Windows.Forms.Button
        Me.SuspendLayout()

        Me.LblMessage.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblMessage.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.LblMessage.Location = New System.Drawing.Point(12, 12)
        Me.LblMessage.Size = New System.Drawing.Size(416, 32)
        Me.LblMessage.Name = "LblMessage"

        Me.TxtDescription.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtDescription.Location = New System.Drawing.Point(12, 48)
        Me.TxtDescription.Size = New System.Drawing.Size(416, 140)
        Me.TxtDescription.Multiline = True
        Me.TxtDescription.ReadOnly = True
        Me.TxtDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TxtDescription.Name = "TxtDescription"
        Me.TxtDescription.TabIndex = 1

        Me.BtnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnOK.Location = New System.Drawing.Point(353, 198)
        Me.BtnOK.Size = New System.Drawing.Size(75, 23)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.TabIndex = 0
        Me.BtnOK.Text = "OK"

        Me.AcceptButton = Me.BtnOK
        Me.CancelButton = Me.BtnOK
        Me.ClientSize = New System.Drawing.Size(440, 232)
        Me.Controls.Add(Me.LblMessage)
        Me.Controls.Add(Me.TxtDescription)
        Me.Controls.Add(Me.BtnOK)
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "AboutCommandLinesForm"
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' This button is both the accept and the cancel button, so Enter and Escape also run this
    ''' handler.
    ''' </summary>
    Private Sub BtnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        Me.Close()
    End Sub

End Class
