Partial Public Class ViewCommandLinesForm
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
    Friend WithEvents BtnEdit As System.Windows.Forms.Button
    Friend WithEvents BtnDelete As System.Windows.Forms.Button
    Friend WithEvents BtnNew As System.Windows.Forms.Button
    Friend WithEvents BtnClose As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LstCommandLines As System.Windows.Forms.ListView
    Friend WithEvents ColCommandLine As System.Windows.Forms.ColumnHeader
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ViewCommandLinesForm))
        Me.Label2 = New System.Windows.Forms.Label
        Me.BtnEdit = New System.Windows.Forms.Button
        Me.BtnDelete = New System.Windows.Forms.Button
        Me.BtnNew = New System.Windows.Forms.Button
        Me.BtnClose = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.LstCommandLines = New System.Windows.Forms.ListView
        Me.ColCommandLine = New System.Windows.Forms.ColumnHeader
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Century Gothic", 13.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.DimGray
        Me.Label2.Location = New System.Drawing.Point(172, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(312, 28)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Third Party Integration"
        '
        'BtnEdit
        '
        Me.BtnEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnEdit.Location = New System.Drawing.Point(488, 112)
        Me.BtnEdit.Name = "BtnEdit"
        Me.BtnEdit.TabIndex = 2
        Me.BtnEdit.Text = "Edit"
        '
        'BtnDelete
        '
        Me.BtnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnDelete.Location = New System.Drawing.Point(488, 140)
        Me.BtnDelete.Name = "BtnDelete"
        Me.BtnDelete.TabIndex = 3
        Me.BtnDelete.Text = "Delete"
        '
        'BtnNew
        '
        Me.BtnNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnNew.Location = New System.Drawing.Point(488, 84)
        Me.BtnNew.Name = "BtnNew"
        Me.BtnNew.TabIndex = 1
        Me.BtnNew.Text = "New"
        '
        'BtnClose
        '
        Me.BtnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnClose.Location = New System.Drawing.Point(488, 188)
        Me.BtnClose.Name = "BtnClose"
        Me.BtnClose.TabIndex = 4
        Me.BtnClose.Text = "Close"
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(172, 36)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(388, 40)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "You may send the data from your synchronizations to any third party software whic" & _
            "h supports command line execution, such as text-comparison tools or text editors"
        '
        'LstCommandLines
        '
        Me.LstCommandLines.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LstCommandLines.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LstCommandLines.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColCommandLine})
        Me.LstCommandLines.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LstCommandLines.Location = New System.Drawing.Point(176, 80)
        Me.LstCommandLines.Name = "LstCommandLines"
        Me.LstCommandLines.Size = New System.Drawing.Size(304, 132)
        Me.LstCommandLines.TabIndex = 0
        Me.LstCommandLines.View = System.Windows.Forms.View.Details
        '
        'ColCommandLine
        '
        Me.ColCommandLine.Text = "Rule"
        Me.ColCommandLine.Width = 285
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(4, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(163, 216)
        Me.PictureBox1.TabIndex = 13
        Me.PictureBox1.TabStop = False
        '
        'ViewCommandLinesForm
        '
        Me.AcceptButton = Me.BtnClose
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.BtnClose
        Me.ClientSize = New System.Drawing.Size(566, 218)
        Me.Controls.Add(Me.BtnNew)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.LstCommandLines)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.BtnClose)
        Me.Controls.Add(Me.BtnDelete)
        Me.Controls.Add(Me.BtnEdit)
        Me.Controls.Add(Me.Label2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximumSize = New System.Drawing.Size(572, 240)
        Me.MinimumSize = New System.Drawing.Size(572, 240)
        Me.Name = "ViewCommandLinesForm"
        Me.Text = "Third Party Integration"
        Me.ResumeLayout(False)

    End Sub

End Class
