Partial Class Console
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

    Friend WithEvents TxtFile1 As System.Windows.Forms.TextBox
    Friend WithEvents BtnLoad As System.Windows.Forms.Button
    Friend WithEvents TxtTrace As SydaRa.IO.Trace.TraceTextBox
    Friend WithEvents TxtWorkGroup1 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TxtFile2 As System.Windows.Forms.TextBox
    Friend WithEvents TxtWorkgroup2 As System.Windows.Forms.TextBox
    Friend WithEvents LblSourceDesc As System.Windows.Forms.Label
    Friend WithEvents LblDestDesc As System.Windows.Forms.Label
    Friend WithEvents RadSourceMSSql As System.Windows.Forms.RadioButton
    Friend WithEvents RadSourceMSAccess As System.Windows.Forms.RadioButton
    Friend WithEvents RadDestMSAccess As System.Windows.Forms.RadioButton
    Friend WithEvents RadDestMSSql As System.Windows.Forms.RadioButton
    Friend WithEvents LblWorkgroup1 As System.Windows.Forms.Label
    Friend WithEvents LblWorkgroup2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents TxtPreview As System.Windows.Forms.RichTextBox
    Friend WithEvents LstResults As System.Windows.Forms.ListView
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Console))
        Me.TxtFile1 = New System.Windows.Forms.TextBox()
        Me.BtnLoad = New System.Windows.Forms.Button()
        Me.TxtTrace = New SydaRa.IO.Trace.TraceTextBox()
        Me.TxtWorkGroup1 = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RadSourceMSAccess = New System.Windows.Forms.RadioButton()
        Me.RadSourceMSSql = New System.Windows.Forms.RadioButton()
        Me.LblWorkgroup1 = New System.Windows.Forms.Label()
        Me.LblSourceDesc = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.RadDestMSAccess = New System.Windows.Forms.RadioButton()
        Me.RadDestMSSql = New System.Windows.Forms.RadioButton()
        Me.LblWorkgroup2 = New System.Windows.Forms.Label()
        Me.LblDestDesc = New System.Windows.Forms.Label()
        Me.TxtFile2 = New System.Windows.Forms.TextBox()
        Me.TxtWorkgroup2 = New System.Windows.Forms.TextBox()
        Me.LstResults = New System.Windows.Forms.ListView()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.TxtPreview = New System.Windows.Forms.RichTextBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TxtFile1
        '
        Me.TxtFile1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtFile1.Location = New System.Drawing.Point(144, 48)
        Me.TxtFile1.Name = "TxtFile1"
        Me.TxtFile1.Size = New System.Drawing.Size(244, 21)
        Me.TxtFile1.TabIndex = 0
        Me.TxtFile1.Text = "x:\projects\trustmanager2003\trustmanager\data\trustmanager.mdb"
        '
        'BtnLoad
        '
        Me.BtnLoad.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnLoad.BackColor = System.Drawing.Color.Honeydew
        Me.BtnLoad.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnLoad.ForeColor = System.Drawing.Color.DarkGreen
        Me.BtnLoad.Image = CType(resources.GetObject("BtnLoad.Image"), System.Drawing.Image)
        Me.BtnLoad.Location = New System.Drawing.Point(404, 16)
        Me.BtnLoad.Name = "BtnLoad"
        Me.BtnLoad.Size = New System.Drawing.Size(88, 228)
        Me.BtnLoad.TabIndex = 2
        '
        'TxtTrace
        '
        Me.TxtTrace.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtTrace.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtTrace.Location = New System.Drawing.Point(500, 16)
        Me.TxtTrace.Name = "TxtTrace"
        Me.TxtTrace.Size = New System.Drawing.Size(348, 230)
        Me.TxtTrace.TabIndex = 3
        Me.TxtTrace.Text = ""
        '
        'TxtWorkGroup1
        '
        Me.TxtWorkGroup1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtWorkGroup1.Location = New System.Drawing.Point(144, 84)
        Me.TxtWorkGroup1.Name = "TxtWorkGroup1"
        Me.TxtWorkGroup1.Size = New System.Drawing.Size(244, 21)
        Me.TxtWorkGroup1.TabIndex = 4
        Me.TxtWorkGroup1.Text = "x:\projects\trustmanager2003\trustmanager\data\trustmanager.mdw"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.RadSourceMSAccess)
        Me.GroupBox1.Controls.Add(Me.RadSourceMSSql)
        Me.GroupBox1.Controls.Add(Me.LblWorkgroup1)
        Me.GroupBox1.Controls.Add(Me.LblSourceDesc)
        Me.GroupBox1.Controls.Add(Me.TxtFile1)
        Me.GroupBox1.Controls.Add(Me.TxtWorkGroup1)
        Me.GroupBox1.Location = New System.Drawing.Point(0, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(396, 112)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Source Database"
        '
        'RadSourceMSAccess
        '
        Me.RadSourceMSAccess.Checked = True
        Me.RadSourceMSAccess.Location = New System.Drawing.Point(8, 16)
        Me.RadSourceMSAccess.Name = "RadSourceMSAccess"
        Me.RadSourceMSAccess.TabIndex = 8
        Me.RadSourceMSAccess.TabStop = True
        Me.RadSourceMSAccess.Text = "MS Access"
        '
        'RadSourceMSSql
        '
        Me.RadSourceMSSql.Location = New System.Drawing.Point(116, 16)
        Me.RadSourceMSSql.Name = "RadSourceMSSql"
        Me.RadSourceMSSql.TabIndex = 7
        Me.RadSourceMSSql.Text = "Sql Server"
        '
        'LblWorkgroup1
        '
        Me.LblWorkgroup1.Location = New System.Drawing.Point(8, 76)
        Me.LblWorkgroup1.Name = "LblWorkgroup1"
        Me.LblWorkgroup1.Size = New System.Drawing.Size(132, 23)
        Me.LblWorkgroup1.TabIndex = 6
        Me.LblWorkgroup1.Text = "Workgroup"
        '
        'LblSourceDesc
        '
        Me.LblSourceDesc.Location = New System.Drawing.Point(8, 48)
        Me.LblSourceDesc.Name = "LblSourceDesc"
        Me.LblSourceDesc.Size = New System.Drawing.Size(132, 23)
        Me.LblSourceDesc.TabIndex = 5
        Me.LblSourceDesc.Text = "File"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.RadDestMSAccess)
        Me.GroupBox2.Controls.Add(Me.RadDestMSSql)
        Me.GroupBox2.Controls.Add(Me.LblWorkgroup2)
        Me.GroupBox2.Controls.Add(Me.LblDestDesc)
        Me.GroupBox2.Controls.Add(Me.TxtFile2)
        Me.GroupBox2.Controls.Add(Me.TxtWorkgroup2)
        Me.GroupBox2.Location = New System.Drawing.Point(0, 128)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(396, 116)
        Me.GroupBox2.TabIndex = 7
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Destination Database"
        '
        'RadDestMSAccess
        '
        Me.RadDestMSAccess.Checked = True
        Me.RadDestMSAccess.Location = New System.Drawing.Point(8, 20)
        Me.RadDestMSAccess.Name = "RadDestMSAccess"
        Me.RadDestMSAccess.TabIndex = 10
        Me.RadDestMSAccess.TabStop = True
        Me.RadDestMSAccess.Text = "MS Access"
        '
        'RadDestMSSql
        '
        Me.RadDestMSSql.Location = New System.Drawing.Point(116, 20)
        Me.RadDestMSSql.Name = "RadDestMSSql"
        Me.RadDestMSSql.TabIndex = 9
        Me.RadDestMSSql.Text = "Sql Server"
        '
        'LblWorkgroup2
        '
        Me.LblWorkgroup2.Location = New System.Drawing.Point(8, 80)
        Me.LblWorkgroup2.Name = "LblWorkgroup2"
        Me.LblWorkgroup2.Size = New System.Drawing.Size(132, 23)
        Me.LblWorkgroup2.TabIndex = 6
        Me.LblWorkgroup2.Text = "Workgroup"
        '
        'LblDestDesc
        '
        Me.LblDestDesc.Location = New System.Drawing.Point(8, 52)
        Me.LblDestDesc.Name = "LblDestDesc"
        Me.LblDestDesc.Size = New System.Drawing.Size(132, 23)
        Me.LblDestDesc.TabIndex = 5
        Me.LblDestDesc.Text = "File"
        '
        'TxtFile2
        '
        Me.TxtFile2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtFile2.Location = New System.Drawing.Point(144, 52)
        Me.TxtFile2.Name = "TxtFile2"
        Me.TxtFile2.Size = New System.Drawing.Size(244, 21)
        Me.TxtFile2.TabIndex = 0
        Me.TxtFile2.Text = "C:\Documents and Settings\Sample User\Desktop\DBInspectorTemp.mdb"
        '
        'TxtWorkgroup2
        '
        Me.TxtWorkgroup2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtWorkgroup2.Location = New System.Drawing.Point(144, 88)
        Me.TxtWorkgroup2.Name = "TxtWorkgroup2"
        Me.TxtWorkgroup2.Size = New System.Drawing.Size(244, 21)
        Me.TxtWorkgroup2.TabIndex = 4
        Me.TxtWorkgroup2.Text = ""
        '
        'LstResults
        '
        Me.LstResults.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LstResults.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LstResults.Location = New System.Drawing.Point(8, 26)
        Me.LstResults.Name = "LstResults"
        Me.LstResults.Size = New System.Drawing.Size(392, 200)
        Me.LstResults.TabIndex = 8
        Me.LstResults.View = System.Windows.Forms.View.List
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.TxtPreview)
        Me.GroupBox3.Controls.Add(Me.LstResults)
        Me.GroupBox3.Location = New System.Drawing.Point(0, 252)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(848, 234)
        Me.GroupBox3.TabIndex = 9
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Results"
        '
        'TxtPreview
        '
        Me.TxtPreview.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TxtPreview.Location = New System.Drawing.Point(404, 26)
        Me.TxtPreview.Name = "TxtPreview"
        Me.TxtPreview.Size = New System.Drawing.Size(436, 200)
        Me.TxtPreview.TabIndex = 9
        Me.TxtPreview.Text = ""
        '
        'Console
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 14)
        Me.ClientSize = New System.Drawing.Size(852, 486)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TxtTrace)
        Me.Controls.Add(Me.BtnLoad)
        Me.Controls.Add(Me.GroupBox2)
        Me.Font = New System.Drawing.Font("Century Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Console"
        Me.Text = "SydaRa Database Inspector"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
