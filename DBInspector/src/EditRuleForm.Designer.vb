Partial Class EditRuleForm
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
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TxtRuleName As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents BtnSave As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents DrpNameType As System.Windows.Forms.ComboBox
    Friend WithEvents TxtObjectName As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents DrpRuleType As System.Windows.Forms.ComboBox
    Friend WithEvents LstObjectType As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents PnlRuleSettings As System.Windows.Forms.Panel
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(EditRuleForm))
        Me.Label2 = New System.Windows.Forms.Label
        Me.TxtRuleName = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.BtnCancel = New System.Windows.Forms.Button
        Me.BtnSave = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.DrpNameType = New System.Windows.Forms.ComboBox
        Me.TxtObjectName = New System.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.LstObjectType = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.DrpRuleType = New System.Windows.Forms.ComboBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.PnlRuleSettings = New System.Windows.Forms.Panel
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Century Gothic", 13.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.DimGray
        Me.Label2.Location = New System.Drawing.Point(56, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(206, 28)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Edit Rule"
        '
        'TxtRuleName
        '
        Me.TxtRuleName.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
        Me.TxtRuleName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtRuleName.Location = New System.Drawing.Point(92, 88)
        Me.TxtRuleName.Name = "TxtRuleName"
        Me.TxtRuleName.Size = New System.Drawing.Size(300, 20)
        Me.TxtRuleName.TabIndex = 0
        Me.TxtRuleName.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 88)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(84, 23)
        Me.Label3.TabIndex = 24
        Me.Label3.Text = "Rule Name"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 296)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(380, 23)
        Me.Label5.TabIndex = 33
        Me.Label5.Text = "If the above activation matches, then do the following..."
        '
        'BtnCancel
        '
        Me.BtnCancel.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.BtnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnCancel.Location = New System.Drawing.Point(324, 420)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(76, 23)
        Me.BtnCancel.TabIndex = 3
        Me.BtnCancel.Text = "Cancel"
        '
        'BtnSave
        '
        Me.BtnSave.Anchor = (System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right)
        Me.BtnSave.Location = New System.Drawing.Point(240, 420)
        Me.BtnSave.Name = "BtnSave"
        Me.BtnSave.Size = New System.Drawing.Size(76, 23)
        Me.BtnSave.TabIndex = 2
        Me.BtnSave.Text = "OK"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 23)
        Me.Label1.TabIndex = 32
        Me.Label1.Text = "If the object is"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 144)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(84, 23)
        Me.Label4.TabIndex = 34
        Me.Label4.Text = "and its name"
        '
        'DrpNameType
        '
        Me.DrpNameType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DrpNameType.Location = New System.Drawing.Point(88, 144)
        Me.DrpNameType.Name = "DrpNameType"
        Me.DrpNameType.Size = New System.Drawing.Size(120, 21)
        Me.DrpNameType.TabIndex = 1
        '
        'TxtObjectName
        '
        Me.TxtObjectName.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
        Me.TxtObjectName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtObjectName.Location = New System.Drawing.Point(212, 144)
        Me.TxtObjectName.Name = "TxtObjectName"
        Me.TxtObjectName.Size = New System.Drawing.Size(176, 20)
        Me.TxtObjectName.TabIndex = 2
        Me.TxtObjectName.Text = ""
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.LstObjectType)
        Me.GroupBox1.Controls.Add(Me.DrpNameType)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.TxtObjectName)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 116)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(396, 172)
        Me.GroupBox1.TabIndex = 37
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Rule Activation"
        '
        'LstObjectType
        '
        Me.LstObjectType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LstObjectType.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.LstObjectType.FullRowSelect = True
        Me.LstObjectType.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LstObjectType.HideSelection = False
        Me.LstObjectType.Location = New System.Drawing.Point(88, 20)
        Me.LstObjectType.Name = "LstObjectType"
        Me.LstObjectType.Size = New System.Drawing.Size(300, 120)
        Me.LstObjectType.TabIndex = 0
        Me.LstObjectType.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Command type"
        Me.ColumnHeader1.Width = 283
        '
        'DrpRuleType
        '
        Me.DrpRuleType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DrpRuleType.Location = New System.Drawing.Point(8, 324)
        Me.DrpRuleType.Name = "DrpRuleType"
        Me.DrpRuleType.Size = New System.Drawing.Size(392, 21)
        Me.DrpRuleType.TabIndex = 1
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(4, 4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(48, 60)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 38
        Me.PictureBox1.TabStop = False
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(56, 36)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(336, 40)
        Me.Label6.TabIndex = 39
        Me.Label6.Text = "Please specify the details of your rule below then press the OK button"
        '
        'PnlRuleSettings
        '
        Me.PnlRuleSettings.Anchor = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)
        Me.PnlRuleSettings.Location = New System.Drawing.Point(8, 352)
        Me.PnlRuleSettings.Name = "PnlRuleSettings"
        Me.PnlRuleSettings.Size = New System.Drawing.Size(388, 52)
        Me.PnlRuleSettings.TabIndex = 40
        '
        'EditRuleForm
        '
        Me.AcceptButton = Me.BtnSave
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.BtnCancel
        Me.ClientSize = New System.Drawing.Size(408, 446)
        Me.Controls.Add(Me.PnlRuleSettings)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.DrpRuleType)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.BtnSave)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.TxtRuleName)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label5)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(414, 468)
        Me.MinimumSize = New System.Drawing.Size(414, 468)
        Me.Name = "EditRuleForm"
        Me.Text = "Rules Wizard"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
