<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ViewRulesControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents BtnEdit As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BtnEdit = New System.Windows.Forms.Button
        Me.BtnDelete = New System.Windows.Forms.Button
        Me.BtnNew = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.LstRules = New System.Windows.Forms.ListView
        Me.ColRule = New System.Windows.Forms.ColumnHeader
        Me.SuspendLayout()
        '
        'BtnEdit
        '
        Me.BtnEdit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnEdit.Location = New System.Drawing.Point(682, 56)
        Me.BtnEdit.Name = "BtnEdit"
        Me.BtnEdit.TabIndex = 2
        Me.BtnEdit.Text = "Edit"
        '
        'BtnDelete
        '
        Me.BtnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnDelete.Location = New System.Drawing.Point(682, 84)
        Me.BtnDelete.Name = "BtnDelete"
        Me.BtnDelete.TabIndex = 3
        Me.BtnDelete.Text = "Delete"
        '
        'BtnNew
        '
        Me.BtnNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnNew.Location = New System.Drawing.Point(682, 28)
        Me.BtnNew.Name = "BtnNew"
        Me.BtnNew.TabIndex = 1
        Me.BtnNew.Text = "New"
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(758, 24)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Rules allow the Database Inspector to automatically handle common tasks for you. " & _
            "Highlight a rule below to edit, or click the New button"
        '
        'LstRules
        '
        Me.LstRules.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LstRules.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LstRules.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColRule})
        Me.LstRules.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LstRules.Location = New System.Drawing.Point(0, 24)
        Me.LstRules.Name = "LstRules"
        Me.LstRules.Size = New System.Drawing.Size(674, 140)
        Me.LstRules.TabIndex = 0
        Me.LstRules.View = System.Windows.Forms.View.List
        '
        'ColRule
        '
        Me.ColRule.Text = "Rule"
        Me.ColRule.Width = 285
        '
        'ViewRulesControl
        '
        Me.Controls.Add(Me.BtnNew)
        Me.Controls.Add(Me.LstRules)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.BtnDelete)
        Me.Controls.Add(Me.BtnEdit)
        Me.Name = "ViewRulesControl"
        Me.Size = New System.Drawing.Size(760, 168)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtnDelete As System.Windows.Forms.Button
    Friend WithEvents BtnNew As System.Windows.Forms.Button
    Friend WithEvents ColRule As System.Windows.Forms.ColumnHeader
    Friend WithEvents LstRules As System.Windows.Forms.ListView

End Class
