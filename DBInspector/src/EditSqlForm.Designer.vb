Partial Public Class EditSqlForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents RTBSqlEditor As System.Windows.Forms.RichTextBox
    Friend WithEvents BtnOkay As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(EditSqlForm))
        Me.RTBSqlEditor = New System.Windows.Forms.RichTextBox
        Me.BtnOkay = New System.Windows.Forms.Button
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'RTBSqlEditor
        '
        Me.RTBSqlEditor.AcceptsTab = True
        Me.RTBSqlEditor.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RTBSqlEditor.AutoWordSelection = True
        Me.RTBSqlEditor.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RTBSqlEditor.DetectUrls = False
        Me.RTBSqlEditor.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RTBSqlEditor.Location = New System.Drawing.Point(8, 8)
        Me.RTBSqlEditor.Name = "RTBSqlEditor"
        Me.RTBSqlEditor.Size = New System.Drawing.Size(628, 428)
        Me.RTBSqlEditor.TabIndex = 0
        Me.RTBSqlEditor.Text = ""
        Me.RTBSqlEditor.WordWrap = False
        '
        'BtnOkay
        '
        Me.BtnOkay.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnOkay.Location = New System.Drawing.Point(480, 448)
        Me.BtnOkay.Name = "BtnOkay"
        Me.BtnOkay.TabIndex = 1
        Me.BtnOkay.Text = "OK"
        '
        'BtnCancel
        '
        Me.BtnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Location = New System.Drawing.Point(560, 448)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.TabIndex = 2
        Me.BtnCancel.Text = "Cancel"
        '
        'EditSqlForm
        '
        Me.AcceptButton = Me.BtnOkay
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(640, 473)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnOkay)
        Me.Controls.Add(Me.RTBSqlEditor)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "EditSqlForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Sql Editor"
        Me.ResumeLayout(False)

    End Sub

End Class
