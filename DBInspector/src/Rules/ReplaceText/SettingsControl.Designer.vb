Namespace Rules.ReplaceText
Partial Class SettingsControl
    Inherits SettingsControlBase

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
    Friend WithEvents TxtFromText As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TxtToText As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TxtFromText = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TxtToText = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'TxtFromText
        '
        Me.TxtFromText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtFromText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtFromText.Location = New System.Drawing.Point(64, 4)
        Me.TxtFromText.Name = "TxtFromText"
        Me.TxtFromText.Size = New System.Drawing.Size(256, 20)
        Me.TxtFromText.TabIndex = 0
        Me.TxtFromText.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(4, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 23)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Replace"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(4, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 23)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "With"
        '
        'TxtToText
        '
        Me.TxtToText.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtToText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtToText.Location = New System.Drawing.Point(64, 24)
        Me.TxtToText.Name = "TxtToText"
        Me.TxtToText.Size = New System.Drawing.Size(256, 20)
        Me.TxtToText.TabIndex = 2
        Me.TxtToText.Text = ""
        '
        'SettingsControl
        '
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TxtToText)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TxtFromText)
        Me.Name = "SettingsControl"
        Me.Size = New System.Drawing.Size(324, 48)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
