<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DBSettings
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not components Is Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents MSSql_Username As System.Windows.Forms.TextBox
    Friend WithEvents MSSql_Password As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents MSSql_Server As System.Windows.Forms.TextBox
    Friend WithEvents MSSql_Database As System.Windows.Forms.TextBox
    Friend WithEvents BtnBrowseWorkGroup As System.Windows.Forms.Button
    Friend WithEvents BtnBrowseFile As System.Windows.Forms.Button
    Friend WithEvents LblWorkgroup2 As System.Windows.Forms.Label
    Friend WithEvents LblDestDesc As System.Windows.Forms.Label
    Friend WithEvents MsAccess_File As System.Windows.Forms.TextBox
    Friend WithEvents MsAccess_WorkGroup As System.Windows.Forms.TextBox
    Friend WithEvents PnlSqlServer As System.Windows.Forms.Panel
    Friend WithEvents PnlMSAccess As System.Windows.Forms.Panel
    Friend WithEvents LblHeading As System.Windows.Forms.Label
    Friend WithEvents PnlMySql As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents MySql_Username As System.Windows.Forms.TextBox
    Friend WithEvents MySql_Password As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents MySql_Database As System.Windows.Forms.TextBox
    Friend WithEvents MySql_Server As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents MySql_Port As System.Windows.Forms.TextBox
    Friend WithEvents PBSearch As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents MSAccess_Password As System.Windows.Forms.TextBox
    Friend WithEvents MSAccess_Username As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(DBSettings))
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.MSSql_Username = New System.Windows.Forms.TextBox()
        Me.MSSql_Password = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.MSSql_Server = New System.Windows.Forms.TextBox()
        Me.MSSql_Database = New System.Windows.Forms.TextBox()
        Me.BtnBrowseWorkGroup = New System.Windows.Forms.Button()
        Me.BtnBrowseFile = New System.Windows.Forms.Button()
        Me.LblWorkgroup2 = New System.Windows.Forms.Label()
        Me.LblDestDesc = New System.Windows.Forms.Label()
        Me.MsAccess_File = New System.Windows.Forms.TextBox()
        Me.MsAccess_WorkGroup = New System.Windows.Forms.TextBox()
        Me.PnlSqlServer = New System.Windows.Forms.Panel()
        Me.PnlMSAccess = New System.Windows.Forms.Panel()
        Me.MSAccess_Username = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.MSAccess_Password = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.LblHeading = New System.Windows.Forms.Label()
        Me.PnlMySql = New System.Windows.Forms.Panel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.MySql_Port = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MySql_Username = New System.Windows.Forms.TextBox()
        Me.MySql_Password = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.MySql_Database = New System.Windows.Forms.TextBox()
        Me.MySql_Server = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.PBSearch = New System.Windows.Forms.PictureBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PnlSqlServer.SuspendLayout()
        Me.PnlMSAccess.SuspendLayout()
        Me.PnlMySql.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(192, 32)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(70, 23)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "Password"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(192, 4)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(70, 23)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Username"
        '
        'MSSql_Username
        '
        Me.MSSql_Username.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MSSql_Username.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MSSql_Username.Location = New System.Drawing.Point(268, 4)
        Me.MSSql_Username.Name = "MSSql_Username"
        Me.MSSql_Username.Size = New System.Drawing.Size(98, 20)
        Me.MSSql_Username.TabIndex = 11
        Me.MSSql_Username.Text = ""
        '
        'MSSql_Password
        '
        Me.MSSql_Password.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MSSql_Password.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MSSql_Password.Location = New System.Drawing.Point(268, 32)
        Me.MSSql_Password.Name = "MSSql_Password"
        Me.MSSql_Password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.MSSql_Password.Size = New System.Drawing.Size(98, 20)
        Me.MSSql_Password.TabIndex = 12
        Me.MSSql_Password.Text = ""
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(4, 32)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(70, 23)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Database"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(4, 4)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(70, 23)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Server"
        '
        'MSSql_Server
        '
        Me.MSSql_Server.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MSSql_Server.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MSSql_Server.Location = New System.Drawing.Point(80, 4)
        Me.MSSql_Server.Name = "MSSql_Server"
        Me.MSSql_Server.Size = New System.Drawing.Size(98, 20)
        Me.MSSql_Server.TabIndex = 7
        Me.MSSql_Server.Text = ""
        '
        'MSSql_Database
        '
        Me.MSSql_Database.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MSSql_Database.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MSSql_Database.Location = New System.Drawing.Point(80, 32)
        Me.MSSql_Database.Name = "MSSql_Database"
        Me.MSSql_Database.Size = New System.Drawing.Size(98, 20)
        Me.MSSql_Database.TabIndex = 8
        Me.MSSql_Database.Text = ""
        '
        'BtnBrowseWorkGroup
        '
        Me.BtnBrowseWorkGroup.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnBrowseWorkGroup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnBrowseWorkGroup.Location = New System.Drawing.Point(344, 28)
        Me.BtnBrowseWorkGroup.Name = "BtnBrowseWorkGroup"
        Me.BtnBrowseWorkGroup.Size = New System.Drawing.Size(24, 23)
        Me.BtnBrowseWorkGroup.TabIndex = 7
        Me.BtnBrowseWorkGroup.Text = "..."
        '
        'BtnBrowseFile
        '
        Me.BtnBrowseFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnBrowseFile.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnBrowseFile.Location = New System.Drawing.Point(344, 4)
        Me.BtnBrowseFile.Name = "BtnBrowseFile"
        Me.BtnBrowseFile.Size = New System.Drawing.Size(24, 23)
        Me.BtnBrowseFile.TabIndex = 5
        Me.BtnBrowseFile.Text = "..."
        '
        'LblWorkgroup2
        '
        Me.LblWorkgroup2.Location = New System.Drawing.Point(4, 28)
        Me.LblWorkgroup2.Name = "LblWorkgroup2"
        Me.LblWorkgroup2.Size = New System.Drawing.Size(72, 23)
        Me.LblWorkgroup2.TabIndex = 6
        Me.LblWorkgroup2.Text = "Workgroup"
        '
        'LblDestDesc
        '
        Me.LblDestDesc.Location = New System.Drawing.Point(4, 4)
        Me.LblDestDesc.Name = "LblDestDesc"
        Me.LblDestDesc.Size = New System.Drawing.Size(64, 23)
        Me.LblDestDesc.TabIndex = 5
        Me.LblDestDesc.Text = "File"
        '
        'MsAccess_File
        '
        Me.MsAccess_File.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MsAccess_File.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MsAccess_File.Location = New System.Drawing.Point(80, 4)
        Me.MsAccess_File.Name = "MsAccess_File"
        Me.MsAccess_File.Size = New System.Drawing.Size(260, 20)
        Me.MsAccess_File.TabIndex = 4
        Me.MsAccess_File.Text = ""
        '
        'MsAccess_WorkGroup
        '
        Me.MsAccess_WorkGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MsAccess_WorkGroup.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MsAccess_WorkGroup.Location = New System.Drawing.Point(80, 28)
        Me.MsAccess_WorkGroup.Name = "MsAccess_WorkGroup"
        Me.MsAccess_WorkGroup.Size = New System.Drawing.Size(260, 20)
        Me.MsAccess_WorkGroup.TabIndex = 6
        Me.MsAccess_WorkGroup.Text = ""
        '
        'PnlSqlServer
        '
        Me.PnlSqlServer.Controls.Add(Me.Label4)
        Me.PnlSqlServer.Controls.Add(Me.MSSql_Username)
        Me.PnlSqlServer.Controls.Add(Me.MSSql_Password)
        Me.PnlSqlServer.Controls.Add(Me.Label3)
        Me.PnlSqlServer.Controls.Add(Me.MSSql_Database)
        Me.PnlSqlServer.Controls.Add(Me.MSSql_Server)
        Me.PnlSqlServer.Controls.Add(Me.Label5)
        Me.PnlSqlServer.Controls.Add(Me.Label6)
        Me.PnlSqlServer.Location = New System.Drawing.Point(4, 32)
        Me.PnlSqlServer.Name = "PnlSqlServer"
        Me.PnlSqlServer.Size = New System.Drawing.Size(376, 60)
        Me.PnlSqlServer.TabIndex = 19
        '
        'PnlMSAccess
        '
        Me.PnlMSAccess.Controls.Add(Me.MSAccess_Username)
        Me.PnlMSAccess.Controls.Add(Me.Label11)
        Me.PnlMSAccess.Controls.Add(Me.MSAccess_Password)
        Me.PnlMSAccess.Controls.Add(Me.Label10)
        Me.PnlMSAccess.Controls.Add(Me.MsAccess_File)
        Me.PnlMSAccess.Controls.Add(Me.MsAccess_WorkGroup)
        Me.PnlMSAccess.Controls.Add(Me.LblDestDesc)
        Me.PnlMSAccess.Controls.Add(Me.BtnBrowseWorkGroup)
        Me.PnlMSAccess.Controls.Add(Me.BtnBrowseFile)
        Me.PnlMSAccess.Controls.Add(Me.LblWorkgroup2)
        Me.PnlMSAccess.Location = New System.Drawing.Point(4, 32)
        Me.PnlMSAccess.Name = "PnlMSAccess"
        Me.PnlMSAccess.Size = New System.Drawing.Size(376, 80)
        Me.PnlMSAccess.TabIndex = 20
        '
        'MSAccess_Username
        '
        Me.MSAccess_Username.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MSAccess_Username.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MSAccess_Username.Location = New System.Drawing.Point(80, 52)
        Me.MSAccess_Username.Name = "MSAccess_Username"
        Me.MSAccess_Username.Size = New System.Drawing.Size(96, 20)
        Me.MSAccess_Username.TabIndex = 8
        Me.MSAccess_Username.Text = ""
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(4, 52)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(70, 28)
        Me.Label11.TabIndex = 20
        Me.Label11.Text = "User ID (optional)"
        '
        'MSAccess_Password
        '
        Me.MSAccess_Password.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MSAccess_Password.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MSAccess_Password.Location = New System.Drawing.Point(244, 52)
        Me.MSAccess_Password.Name = "MSAccess_Password"
        Me.MSAccess_Password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.MSAccess_Password.Size = New System.Drawing.Size(96, 20)
        Me.MSAccess_Password.TabIndex = 9
        Me.MSAccess_Password.Text = ""
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(180, 52)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(70, 28)
        Me.Label10.TabIndex = 18
        Me.Label10.Text = "Password (optional)"
        '
        'LblHeading
        '
        Me.LblHeading.Font = New System.Drawing.Font("Century Gothic", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblHeading.Location = New System.Drawing.Point(4, 4)
        Me.LblHeading.Name = "LblHeading"
        Me.LblHeading.Size = New System.Drawing.Size(280, 20)
        Me.LblHeading.TabIndex = 21
        Me.LblHeading.Text = "Source Database"
        '
        'PnlMySql
        '
        Me.PnlMySql.Controls.Add(Me.Label9)
        Me.PnlMySql.Controls.Add(Me.MySql_Port)
        Me.PnlMySql.Controls.Add(Me.Label1)
        Me.PnlMySql.Controls.Add(Me.MySql_Username)
        Me.PnlMySql.Controls.Add(Me.MySql_Password)
        Me.PnlMySql.Controls.Add(Me.Label2)
        Me.PnlMySql.Controls.Add(Me.MySql_Database)
        Me.PnlMySql.Controls.Add(Me.MySql_Server)
        Me.PnlMySql.Controls.Add(Me.Label7)
        Me.PnlMySql.Controls.Add(Me.Label8)
        Me.PnlMySql.Location = New System.Drawing.Point(4, 32)
        Me.PnlMySql.Name = "PnlMySql"
        Me.PnlMySql.Size = New System.Drawing.Size(376, 80)
        Me.PnlMySql.TabIndex = 20
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(4, 60)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(70, 23)
        Me.Label9.TabIndex = 16
        Me.Label9.Text = "Port"
        '
        'MySql_Port
        '
        Me.MySql_Port.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MySql_Port.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MySql_Port.Location = New System.Drawing.Point(80, 60)
        Me.MySql_Port.Name = "MySql_Port"
        Me.MySql_Port.Size = New System.Drawing.Size(98, 20)
        Me.MySql_Port.TabIndex = 2
        Me.MySql_Port.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(4, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 23)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Server"
        '
        'MySql_Username
        '
        Me.MySql_Username.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MySql_Username.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MySql_Username.Location = New System.Drawing.Point(268, 4)
        Me.MySql_Username.Name = "MySql_Username"
        Me.MySql_Username.Size = New System.Drawing.Size(98, 20)
        Me.MySql_Username.TabIndex = 3
        Me.MySql_Username.Text = ""
        '
        'MySql_Password
        '
        Me.MySql_Password.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MySql_Password.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MySql_Password.Location = New System.Drawing.Point(268, 32)
        Me.MySql_Password.Name = "MySql_Password"
        Me.MySql_Password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.MySql_Password.Size = New System.Drawing.Size(98, 20)
        Me.MySql_Password.TabIndex = 4
        Me.MySql_Password.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(4, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(70, 23)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Database"
        '
        'MySql_Database
        '
        Me.MySql_Database.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MySql_Database.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MySql_Database.Location = New System.Drawing.Point(80, 32)
        Me.MySql_Database.Name = "MySql_Database"
        Me.MySql_Database.Size = New System.Drawing.Size(98, 20)
        Me.MySql_Database.TabIndex = 1
        Me.MySql_Database.Text = ""
        '
        'MySql_Server
        '
        Me.MySql_Server.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MySql_Server.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.MySql_Server.Location = New System.Drawing.Point(80, 4)
        Me.MySql_Server.Name = "MySql_Server"
        Me.MySql_Server.Size = New System.Drawing.Size(98, 20)
        Me.MySql_Server.TabIndex = 0
        Me.MySql_Server.Text = ""
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(192, 32)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(70, 23)
        Me.Label7.TabIndex = 14
        Me.Label7.Text = "Password"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(192, 4)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(70, 23)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "Username"
        '
        'PBSearch
        '
        Me.PBSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PBSearch.BackColor = System.Drawing.Color.Transparent
        Me.PBSearch.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PBSearch.Image = CType(resources.GetObject("PBSearch.Image"), System.Drawing.Image)
        Me.PBSearch.Location = New System.Drawing.Point(360, 4)
        Me.PBSearch.Name = "PBSearch"
        Me.PBSearch.Size = New System.Drawing.Size(20, 20)
        Me.PBSearch.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PBSearch.TabIndex = 22
        Me.PBSearch.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PBSearch, "Load this database structure")
        '
        'DBSettings
        '
        Me.Controls.Add(Me.PBSearch)
        Me.Controls.Add(Me.LblHeading)
        Me.Controls.Add(Me.PnlSqlServer)
        Me.Controls.Add(Me.PnlMSAccess)
        Me.Controls.Add(Me.PnlMySql)
        Me.Name = "DBSettings"
        Me.Size = New System.Drawing.Size(384, 116)
        Me.PnlSqlServer.ResumeLayout(False)
        Me.PnlMSAccess.ResumeLayout(False)
        Me.PnlMySql.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
