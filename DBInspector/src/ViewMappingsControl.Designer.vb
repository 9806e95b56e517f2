<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ViewMappingsControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.LstTables = New System.Windows.Forms.ListView
        Me.ColTable = New System.Windows.Forms.ColumnHeader
        Me.BtnDataTransportAgent = New System.Windows.Forms.LinkLabel
        Me.BtnReload = New System.Windows.Forms.LinkLabel
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(764, 36)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "If your database contains mapping tables, the Database Inspector can synchronize t" & _
            "he records across to the new database. Please highlight the tables below whose da" & _
            "ta you wish to have synchronized - hold down the Ctl key to select multiple table" & _
            "s"
        '
        'LstTables
        '
        Me.LstTables.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LstTables.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.LstTables.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColTable})
        Me.LstTables.FullRowSelect = True
        Me.LstTables.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.LstTables.HideSelection = False
        Me.LstTables.Location = New System.Drawing.Point(4, 40)
        Me.LstTables.Name = "LstTables"
        Me.LstTables.Size = New System.Drawing.Size(760, 204)
        Me.LstTables.TabIndex = 13
        Me.LstTables.View = System.Windows.Forms.View.List
        '
        'ColTable
        '
        Me.ColTable.Text = "Table"
        Me.ColTable.Width = 343
        '
        'BtnDataTransportAgent
        '
        Me.BtnDataTransportAgent.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnDataTransportAgent.Location = New System.Drawing.Point(0, 244)
        Me.BtnDataTransportAgent.Name = "BtnDataTransportAgent"
        Me.BtnDataTransportAgent.Size = New System.Drawing.Size(544, 24)
        Me.BtnDataTransportAgent.TabIndex = 14
        Me.BtnDataTransportAgent.TabStop = True
        Me.BtnDataTransportAgent.Text = "Need more control over data synchronization? Ask Contoso about the Data Transpo" & _
            "rt Agent software suite"
        Me.BtnDataTransportAgent.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'BtnReload
        '
        Me.BtnReload.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnReload.Location = New System.Drawing.Point(572, 244)
        Me.BtnReload.Name = "BtnReload"
        Me.BtnReload.Size = New System.Drawing.Size(196, 23)
        Me.BtnReload.TabIndex = 15
        Me.BtnReload.TabStop = True
        Me.BtnReload.Text = "Reload tables from source database"
        Me.BtnReload.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'ViewMappingsControl
        '
        Me.Controls.Add(Me.LstTables)
        Me.Controls.Add(Me.BtnDataTransportAgent)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.BtnReload)
        Me.Name = "ViewMappingsControl"
        Me.Size = New System.Drawing.Size(772, 272)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BtnDataTransportAgent As System.Windows.Forms.LinkLabel
    Friend WithEvents LstTables As System.Windows.Forms.ListView
    Friend WithEvents BtnReload As System.Windows.Forms.LinkLabel
    Friend WithEvents ColTable As System.Windows.Forms.ColumnHeader

End Class
