''' <summary>
''' The Help / About box: product name, version and a line on what the program does.
''' </summary>
Public Class AboutForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents LblProduct As System.Windows.Forms.Label
    Friend WithEvents LblVersion As System.Windows.Forms.Label
    Friend WithEvents LblDescription As System.Windows.Forms.Label
    Friend WithEvents BtnOK As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' The version text is read at run time from the assembly that defines this form.
        LblVersion.Text = "Version " & GetType(AboutForm).Assembly.GetName().Version.ToString()
    End Sub

    Private Sub InitializeComponent()
        Me.LblProduct = New System.Windows.Forms.Label
        Me.LblVersion = New System.Windows.Forms.Label
        Me.LblDescription = New System.Windows.Forms.Label
        Me.BtnOK = New System.Windows.Forms.Button
        Me.SuspendLayout()

        Me.LblProduct.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LblProduct.Location = New System.Drawing.Point(12, 12)
        Me.LblProduct.Size = New System.Drawing.Size(376, 24)
        Me.LblProduct.Name = "LblProduct"
        Me.LblProduct.Text = "Very Simple Database Inspector"

        Me.LblVersion.Location = New System.Drawing.Point(12, 40)
        Me.LblVersion.Size = New System.Drawing.Size(376, 18)
        Me.LblVersion.Name = "LblVersion"

        Me.LblDescription.Location = New System.Drawing.Point(12, 64)
        Me.LblDescription.Size = New System.Drawing.Size(376, 48)
        Me.LblDescription.Name = "LblDescription"
        Me.LblDescription.Text = "Compares the schemas of two databases and produces the SQL needed to bring the destination database in line with the source."

        Me.BtnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BtnOK.Location = New System.Drawing.Point(313, 120)
        Me.BtnOK.Size = New System.Drawing.Size(75, 23)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.TabIndex = 0
        Me.BtnOK.Text = "OK"

        Me.AcceptButton = Me.BtnOK
        Me.CancelButton = Me.BtnOK
        Me.ClientSize = New System.Drawing.Size(400, 155)
        Me.Controls.Add(Me.LblProduct)
        Me.Controls.Add(Me.LblVersion)
        Me.Controls.Add(Me.LblDescription)
        Me.Controls.Add(Me.BtnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "AboutForm"
        Me.Text = "About Very Simple Database Inspector"
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' This button is both the accept and the cancel button, so Enter and Escape also close the
    ''' box.
    ''' </summary>
    Private Sub BtnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        Me.Close()
    End Sub

End Class
