Partial Class frm_Settings_LocalDB
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.tc_Settings = New System.Windows.Forms.TabControl()
        Me.tp_ConnectionData = New System.Windows.Forms.TabPage()
        Me.gb_ConnectionData = New System.Windows.Forms.GroupBox()
        Me.tb_Description = New System.Windows.Forms.TextBox()
        Me.lbl_Description = New System.Windows.Forms.Label()
        Me.cb_DatabaseType = New System.Windows.Forms.ComboBox()
        Me.btn_SelectDatabaseFile = New System.Windows.Forms.Button()
        Me.lbl_DatabaseType = New System.Windows.Forms.Label()
        Me.lbl_HostNamePortNumber = New System.Windows.Forms.Label()
        Me.tb_HostName = New System.Windows.Forms.TextBox()
        Me.tb_LoginPassword = New System.Windows.Forms.TextBox()
        Me.lbl_InitialDatabase = New System.Windows.Forms.Label()
        Me.lbl_LoginPassword = New System.Windows.Forms.Label()
        Me.tb_InitialDatabase = New System.Windows.Forms.TextBox()
        Me.tb_Login = New System.Windows.Forms.TextBox()
        Me.tb_PortNumber = New System.Windows.Forms.TextBox()
        Me.lbl_Login = New System.Windows.Forms.Label()
        Me.tp_FileServerConnection = New System.Windows.Forms.TabPage()
        Me.gb_FileServerConnection = New System.Windows.Forms.GroupBox()
        Me.lbl_FileServer_OverwriteMode = New System.Windows.Forms.Label()
        Me.cb_FileServer_OverwriteMode = New System.Windows.Forms.ComboBox()
        Me.lbl_FileServer_FtpMode = New System.Windows.Forms.Label()
        Me.cb_FileServer_FtpMode = New System.Windows.Forms.ComboBox()
        Me.lbl_FileServer_FtpSecure = New System.Windows.Forms.Label()
        Me.cb_FileServer_FtpSecure = New System.Windows.Forms.ComboBox()
        Me.tb_FileServer_RootDirectory = New System.Windows.Forms.TextBox()
        Me.lbl_FileServer_RootDirectory = New System.Windows.Forms.Label()
        Me.lbl_FileServer_Protocol = New System.Windows.Forms.Label()
        Me.tb_FileServer_Password = New System.Windows.Forms.TextBox()
        Me.lbl_FileServer_Password = New System.Windows.Forms.Label()
        Me.tb_FileServer_UserName = New System.Windows.Forms.TextBox()
        Me.lbl_FileServer_UserName = New System.Windows.Forms.Label()
        Me.tb_FileServer_PortNumber = New System.Windows.Forms.TextBox()
        Me.tb_FileServer_HostName = New System.Windows.Forms.TextBox()
        Me.cb_FileServer_Protocol = New System.Windows.Forms.ComboBox()
        Me.lbl_FileServer_HostNamePort = New System.Windows.Forms.Label()
        Me.tp_FileServer_Website = New System.Windows.Forms.TabPage()
        Me.gb_FileServer_Website = New System.Windows.Forms.GroupBox()
        Me.lbl_FileServer_OverwriteMode_Website = New System.Windows.Forms.Label()
        Me.cb_FileServer_OverwriteMode_Website = New System.Windows.Forms.ComboBox()
        Me.lbl_FileServer_FtpMode_Website = New System.Windows.Forms.Label()
        Me.cb_FileServer_FtpMode_Website = New System.Windows.Forms.ComboBox()
        Me.lbl_FileServer_FtpSecure_Website = New System.Windows.Forms.Label()
        Me.cb_FileServer_FtpSecure_Website = New System.Windows.Forms.ComboBox()
        Me.tb_FileServer_RootDirectory_Website = New System.Windows.Forms.TextBox()
        Me.lbl_FileServer_RootDirectory_Website = New System.Windows.Forms.Label()
        Me.lbl_FileServer_Protocol_Website = New System.Windows.Forms.Label()
        Me.tb_FileServer_Password_Website = New System.Windows.Forms.TextBox()
        Me.lbl_FileServer_Password_Website = New System.Windows.Forms.Label()
        Me.tb_FileServer_UserName_Website = New System.Windows.Forms.TextBox()
        Me.lbl_FileServer_UserName_Website = New System.Windows.Forms.Label()
        Me.tb_FileServer_PortNumber_Website = New System.Windows.Forms.TextBox()
        Me.tb_FileServer_HostName_Website = New System.Windows.Forms.TextBox()
        Me.cb_FileServer_Protocol_Website = New System.Windows.Forms.ComboBox()
        Me.lbl_FileServer_HostName_Website = New System.Windows.Forms.Label()
        Me.tp_Programm = New System.Windows.Forms.TabPage()
        Me.gb_Sort = New System.Windows.Forms.GroupBox()
        Me.cb_Sortierung_Mittel = New System.Windows.Forms.ComboBox()
        Me.lbl_Sortierung_Mittel = New System.Windows.Forms.Label()
        Me.cb_Sortierung_Duenger = New System.Windows.Forms.ComboBox()
        Me.lbl_Sortierung_Duenger = New System.Windows.Forms.Label()
        Me.tp_EMail = New System.Windows.Forms.TabPage()
        Me.gb_EMail = New System.Windows.Forms.GroupBox()
        Me.tb_EMailReplyTo = New System.Windows.Forms.TextBox()
        Me.lbl_EMailReplyTo = New System.Windows.Forms.Label()
        Me.tb_EMailAdresse = New System.Windows.Forms.TextBox()
        Me.lbl_EMailAdresse = New System.Windows.Forms.Label()
        Me.tb_EMailSenderName = New System.Windows.Forms.TextBox()
        Me.tb_EMailPassword = New System.Windows.Forms.TextBox()
        Me.lbl_EMailPassword = New System.Windows.Forms.Label()
        Me.lbl_EMailSenderName = New System.Windows.Forms.Label()
        Me.tb_EMailLogin = New System.Windows.Forms.TextBox()
        Me.btn_EMailConnectTest = New System.Windows.Forms.Button()
        Me.tb_EMailSmtpPort = New System.Windows.Forms.TextBox()
        Me.lbl_EMailSmtpServer = New System.Windows.Forms.Label()
        Me.tb_EMailSmtpServer = New System.Windows.Forms.TextBox()
        Me.cbox_EMailSmtpAuth = New System.Windows.Forms.CheckBox()
        Me.lbl_EMailLogin = New System.Windows.Forms.Label()
        Me.gb_SelectConfiguration = New System.Windows.Forms.GroupBox()
        Me.pb_ConnectionStatus = New System.Windows.Forms.PictureBox()
        Me.cb_Settings = New System.Windows.Forms.ComboBox()
        Me.lbl_Settings = New System.Windows.Forms.Label()
        Me.ts_Main = New System.Windows.Forms.ToolStrip()
        Me.tsb_Save = New System.Windows.Forms.ToolStripButton()
        Me.tsb_AddNew = New System.Windows.Forms.ToolStripButton()
        Me.tsb_Copy = New System.Windows.Forms.ToolStripButton()
        Me.tsb_Delete = New System.Windows.Forms.ToolStripButton()
        Me.tss_1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsl_SettingsID = New System.Windows.Forms.ToolStripLabel()
        Me.tc_Settings.SuspendLayout()
        Me.tp_ConnectionData.SuspendLayout()
        Me.gb_ConnectionData.SuspendLayout()
        Me.tp_FileServerConnection.SuspendLayout()
        Me.gb_FileServerConnection.SuspendLayout()
        Me.tp_FileServer_Website.SuspendLayout()
        Me.gb_FileServer_Website.SuspendLayout()
        Me.tp_Programm.SuspendLayout()
        Me.gb_Sort.SuspendLayout()
        Me.tp_EMail.SuspendLayout()
        Me.gb_EMail.SuspendLayout()
        Me.gb_SelectConfiguration.SuspendLayout()
        CType(Me.pb_ConnectionStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ts_Main.SuspendLayout()
        Me.SuspendLayout()
        '
        'tc_Settings
        '
        Me.tc_Settings.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.tc_Settings.Controls.Add(Me.tp_ConnectionData)
        Me.tc_Settings.Controls.Add(Me.tp_FileServerConnection)
        Me.tc_Settings.Controls.Add(Me.tp_FileServer_Website)
        Me.tc_Settings.Controls.Add(Me.tp_Programm)
        Me.tc_Settings.Controls.Add(Me.tp_EMail)
        Me.tc_Settings.Location = New System.Drawing.Point(12, 100)
        Me.tc_Settings.Name = "tc_Settings"
        Me.tc_Settings.SelectedIndex = 0
        Me.tc_Settings.Size = New System.Drawing.Size(480, 355)
        Me.tc_Settings.TabIndex = 23
        Me.tc_Settings.TabStop = False
        '
        'tp_ConnectionData
        '
        Me.tp_ConnectionData.Controls.Add(Me.gb_ConnectionData)
        Me.tp_ConnectionData.Location = New System.Drawing.Point(4, 30)
        Me.tp_ConnectionData.Name = "tp_ConnectionData"
        Me.tp_ConnectionData.Padding = New System.Windows.Forms.Padding(3)
        Me.tp_ConnectionData.Size = New System.Drawing.Size(472, 321)
        Me.tp_ConnectionData.TabIndex = 0
        Me.tp_ConnectionData.Text = "Server"
        Me.tp_ConnectionData.UseVisualStyleBackColor = True
        '
        'gb_ConnectionData
        '
        Me.gb_ConnectionData.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.gb_ConnectionData.Controls.Add(Me.tb_Description)
        Me.gb_ConnectionData.Controls.Add(Me.lbl_Description)
        Me.gb_ConnectionData.Controls.Add(Me.cb_DatabaseType)
        Me.gb_ConnectionData.Controls.Add(Me.btn_SelectDatabaseFile)
        Me.gb_ConnectionData.Controls.Add(Me.lbl_DatabaseType)
        Me.gb_ConnectionData.Controls.Add(Me.lbl_HostNamePortNumber)
        Me.gb_ConnectionData.Controls.Add(Me.tb_HostName)
        Me.gb_ConnectionData.Controls.Add(Me.tb_LoginPassword)
        Me.gb_ConnectionData.Controls.Add(Me.lbl_InitialDatabase)
        Me.gb_ConnectionData.Controls.Add(Me.lbl_LoginPassword)
        Me.gb_ConnectionData.Controls.Add(Me.tb_InitialDatabase)
        Me.gb_ConnectionData.Controls.Add(Me.tb_Login)
        Me.gb_ConnectionData.Controls.Add(Me.tb_PortNumber)
        Me.gb_ConnectionData.Controls.Add(Me.lbl_Login)
        Me.gb_ConnectionData.Location = New System.Drawing.Point(6, 6)
        Me.gb_ConnectionData.Name = "gb_ConnectionData"
        Me.gb_ConnectionData.Size = New System.Drawing.Size(460, 309)
        Me.gb_ConnectionData.TabIndex = 34
        Me.gb_ConnectionData.TabStop = False
        '
        'tb_Description
        '
        Me.tb_Description.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.tb_Description.BackColor = System.Drawing.Color.White
        Me.tb_Description.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_Description.Location = New System.Drawing.Point(125, 28)
        Me.tb_Description.Name = "tb_Description"
        Me.tb_Description.Size = New System.Drawing.Size(329, 29)
        Me.tb_Description.TabIndex = 0
        '
        'lbl_Description
        '
        Me.lbl_Description.AutoSize = True
        Me.lbl_Description.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Description.Location = New System.Drawing.Point(6, 31)
        Me.lbl_Description.Name = "lbl_Description"
        Me.lbl_Description.Size = New System.Drawing.Size(98, 21)
        Me.lbl_Description.TabIndex = 31
        Me.lbl_Description.Text = "Bezeichnung"
        '
        'cb_DatabaseType
        '
        Me.cb_DatabaseType.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.cb_DatabaseType.BackColor = System.Drawing.Color.Coral
        Me.cb_DatabaseType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_DatabaseType.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cb_DatabaseType.FormattingEnabled = True
        Me.cb_DatabaseType.Location = New System.Drawing.Point(125, 63)
        Me.cb_DatabaseType.Name = "cb_DatabaseType"
        Me.cb_DatabaseType.Size = New System.Drawing.Size(329, 29)
        Me.cb_DatabaseType.TabIndex = 1
        '
        'btn_SelectDatabaseFile
        '
        Me.btn_SelectDatabaseFile.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btn_SelectDatabaseFile.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_SelectDatabaseFile.Location = New System.Drawing.Point(404, 98)
        Me.btn_SelectDatabaseFile.Name = "btn_SelectDatabaseFile"
        Me.btn_SelectDatabaseFile.Size = New System.Drawing.Size(50, 29)
        Me.btn_SelectDatabaseFile.TabIndex = 4
        Me.btn_SelectDatabaseFile.TabStop = False
        Me.btn_SelectDatabaseFile.Text = "..."
        Me.btn_SelectDatabaseFile.UseVisualStyleBackColor = True
        '
        'lbl_DatabaseType
        '
        Me.lbl_DatabaseType.AutoSize = True
        Me.lbl_DatabaseType.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_DatabaseType.Location = New System.Drawing.Point(6, 66)
        Me.lbl_DatabaseType.Name = "lbl_DatabaseType"
        Me.lbl_DatabaseType.Size = New System.Drawing.Size(113, 21)
        Me.lbl_DatabaseType.TabIndex = 28
        Me.lbl_DatabaseType.Text = "Datenbank Typ"
        '
        'lbl_HostNamePortNumber
        '
        Me.lbl_HostNamePortNumber.AutoSize = True
        Me.lbl_HostNamePortNumber.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_HostNamePortNumber.Location = New System.Drawing.Point(6, 101)
        Me.lbl_HostNamePortNumber.Name = "lbl_HostNamePortNumber"
        Me.lbl_HostNamePortNumber.Size = New System.Drawing.Size(97, 21)
        Me.lbl_HostNamePortNumber.TabIndex = 13
        Me.lbl_HostNamePortNumber.Text = "Server / Port"
        '
        'tb_HostName
        '
        Me.tb_HostName.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.tb_HostName.BackColor = System.Drawing.Color.White
        Me.tb_HostName.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_HostName.Location = New System.Drawing.Point(125, 98)
        Me.tb_HostName.Name = "tb_HostName"
        Me.tb_HostName.Size = New System.Drawing.Size(273, 29)
        Me.tb_HostName.TabIndex = 2
        '
        'tb_LoginPassword
        '
        Me.tb_LoginPassword.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.tb_LoginPassword.BackColor = System.Drawing.Color.White
        Me.tb_LoginPassword.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_LoginPassword.Location = New System.Drawing.Point(125, 203)
        Me.tb_LoginPassword.Name = "tb_LoginPassword"
        Me.tb_LoginPassword.Size = New System.Drawing.Size(329, 29)
        Me.tb_LoginPassword.TabIndex = 7
        Me.tb_LoginPassword.UseSystemPasswordChar = True
        '
        'lbl_InitialDatabase
        '
        Me.lbl_InitialDatabase.AutoSize = True
        Me.lbl_InitialDatabase.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_InitialDatabase.Location = New System.Drawing.Point(6, 136)
        Me.lbl_InitialDatabase.Name = "lbl_InitialDatabase"
        Me.lbl_InitialDatabase.Size = New System.Drawing.Size(85, 21)
        Me.lbl_InitialDatabase.TabIndex = 15
        Me.lbl_InitialDatabase.Text = "Datenbank"
        '
        'lbl_LoginPassword
        '
        Me.lbl_LoginPassword.AutoSize = True
        Me.lbl_LoginPassword.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_LoginPassword.Location = New System.Drawing.Point(6, 206)
        Me.lbl_LoginPassword.Name = "lbl_LoginPassword"
        Me.lbl_LoginPassword.Size = New System.Drawing.Size(72, 21)
        Me.lbl_LoginPassword.TabIndex = 21
        Me.lbl_LoginPassword.Text = "Passwort"
        '
        'tb_InitialDatabase
        '
        Me.tb_InitialDatabase.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.tb_InitialDatabase.BackColor = System.Drawing.Color.White
        Me.tb_InitialDatabase.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_InitialDatabase.Location = New System.Drawing.Point(125, 133)
        Me.tb_InitialDatabase.Name = "tb_InitialDatabase"
        Me.tb_InitialDatabase.Size = New System.Drawing.Size(329, 29)
        Me.tb_InitialDatabase.TabIndex = 5
        '
        'tb_Login
        '
        Me.tb_Login.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.tb_Login.BackColor = System.Drawing.Color.White
        Me.tb_Login.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_Login.Location = New System.Drawing.Point(125, 168)
        Me.tb_Login.Name = "tb_Login"
        Me.tb_Login.Size = New System.Drawing.Size(329, 29)
        Me.tb_Login.TabIndex = 6
        '
        'tb_PortNumber
        '
        Me.tb_PortNumber.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.tb_PortNumber.BackColor = System.Drawing.Color.White
        Me.tb_PortNumber.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_PortNumber.Location = New System.Drawing.Point(404, 98)
        Me.tb_PortNumber.Name = "tb_PortNumber"
        Me.tb_PortNumber.Size = New System.Drawing.Size(50, 29)
        Me.tb_PortNumber.TabIndex = 3
        Me.tb_PortNumber.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Login
        '
        Me.lbl_Login.AutoSize = True
        Me.lbl_Login.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Login.Location = New System.Drawing.Point(6, 171)
        Me.lbl_Login.Name = "lbl_Login"
        Me.lbl_Login.Size = New System.Drawing.Size(71, 21)
        Me.lbl_Login.TabIndex = 19
        Me.lbl_Login.Text = "Benutzer"
        '
        'tp_FileServerConnection
        '
        Me.tp_FileServerConnection.Controls.Add(Me.gb_FileServerConnection)
        Me.tp_FileServerConnection.Location = New System.Drawing.Point(4, 30)
        Me.tp_FileServerConnection.Name = "tp_FileServerConnection"
        Me.tp_FileServerConnection.Padding = New System.Windows.Forms.Padding(3)
        Me.tp_FileServerConnection.Size = New System.Drawing.Size(472, 321)
        Me.tp_FileServerConnection.TabIndex = 1
        Me.tp_FileServerConnection.Text = "Fileserver"
        Me.tp_FileServerConnection.UseVisualStyleBackColor = True
        '
        'gb_FileServerConnection
        '
        Me.gb_FileServerConnection.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.gb_FileServerConnection.Controls.Add(Me.lbl_FileServer_OverwriteMode)
        Me.gb_FileServerConnection.Controls.Add(Me.cb_FileServer_OverwriteMode)
        Me.gb_FileServerConnection.Controls.Add(Me.lbl_FileServer_FtpMode)
        Me.gb_FileServerConnection.Controls.Add(Me.cb_FileServer_FtpMode)
        Me.gb_FileServerConnection.Controls.Add(Me.lbl_FileServer_FtpSecure)
        Me.gb_FileServerConnection.Controls.Add(Me.cb_FileServer_FtpSecure)
        Me.gb_FileServerConnection.Controls.Add(Me.tb_FileServer_RootDirectory)
        Me.gb_FileServerConnection.Controls.Add(Me.lbl_FileServer_RootDirectory)
        Me.gb_FileServerConnection.Controls.Add(Me.lbl_FileServer_Protocol)
        Me.gb_FileServerConnection.Controls.Add(Me.tb_FileServer_Password)
        Me.gb_FileServerConnection.Controls.Add(Me.lbl_FileServer_Password)
        Me.gb_FileServerConnection.Controls.Add(Me.tb_FileServer_UserName)
        Me.gb_FileServerConnection.Controls.Add(Me.lbl_FileServer_UserName)
        Me.gb_FileServerConnection.Controls.Add(Me.tb_FileServer_PortNumber)
        Me.gb_FileServerConnection.Controls.Add(Me.tb_FileServer_HostName)
        Me.gb_FileServerConnection.Controls.Add(Me.cb_FileServer_Protocol)
        Me.gb_FileServerConnection.Controls.Add(Me.lbl_FileServer_HostNamePort)
        Me.gb_FileServerConnection.Location = New System.Drawing.Point(6, 6)
        Me.gb_FileServerConnection.Name = "gb_FileServerConnection"
        Me.gb_FileServerConnection.Size = New System.Drawing.Size(460, 309)
        Me.gb_FileServerConnection.TabIndex = 45
        Me.gb_FileServerConnection.TabStop = False
        '
        'lbl_FileServer_OverwriteMode
        '
        Me.lbl_FileServer_OverwriteMode.AutoSize = True
        Me.lbl_FileServer_OverwriteMode.Location = New System.Drawing.Point(6, 276)
        Me.lbl_FileServer_OverwriteMode.Name = "lbl_FileServer_OverwriteMode"
        Me.lbl_FileServer_OverwriteMode.Size = New System.Drawing.Size(129, 21)
        Me.lbl_FileServer_OverwriteMode.TabIndex = 1045
        Me.lbl_FileServer_OverwriteMode.Text = "Dateibehandlung"
        '
        'cb_FileServer_OverwriteMode
        '
        Me.cb_FileServer_OverwriteMode.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.cb_FileServer_OverwriteMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_FileServer_OverwriteMode.FormattingEnabled = True
        Me.cb_FileServer_OverwriteMode.Location = New System.Drawing.Point(175, 273)
        Me.cb_FileServer_OverwriteMode.Name = "cb_FileServer_OverwriteMode"
        Me.cb_FileServer_OverwriteMode.Size = New System.Drawing.Size(279, 29)
        Me.cb_FileServer_OverwriteMode.TabIndex = 8
        '
        'lbl_FileServer_FtpMode
        '
        Me.lbl_FileServer_FtpMode.AutoSize = True
        Me.lbl_FileServer_FtpMode.Location = New System.Drawing.Point(6, 241)
        Me.lbl_FileServer_FtpMode.Name = "lbl_FileServer_FtpMode"
        Me.lbl_FileServer_FtpMode.Size = New System.Drawing.Size(154, 21)
        Me.lbl_FileServer_FtpMode.TabIndex = 1044
        Me.lbl_FileServer_FtpMode.Text = "Übertragungsmodus"
        '
        'cb_FileServer_FtpMode
        '
        Me.cb_FileServer_FtpMode.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.cb_FileServer_FtpMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_FileServer_FtpMode.FormattingEnabled = True
        Me.cb_FileServer_FtpMode.Location = New System.Drawing.Point(175, 238)
        Me.cb_FileServer_FtpMode.Name = "cb_FileServer_FtpMode"
        Me.cb_FileServer_FtpMode.Size = New System.Drawing.Size(279, 29)
        Me.cb_FileServer_FtpMode.TabIndex = 7
        '
        'lbl_FileServer_FtpSecure
        '
        Me.lbl_FileServer_FtpSecure.AutoSize = True
        Me.lbl_FileServer_FtpSecure.Location = New System.Drawing.Point(6, 206)
        Me.lbl_FileServer_FtpSecure.Name = "lbl_FileServer_FtpSecure"
        Me.lbl_FileServer_FtpSecure.Size = New System.Drawing.Size(122, 21)
        Me.lbl_FileServer_FtpSecure.TabIndex = 1043
        Me.lbl_FileServer_FtpSecure.Text = "Verschlüsselung"
        '
        'cb_FileServer_FtpSecure
        '
        Me.cb_FileServer_FtpSecure.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.cb_FileServer_FtpSecure.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_FileServer_FtpSecure.FormattingEnabled = True
        Me.cb_FileServer_FtpSecure.Location = New System.Drawing.Point(175, 203)
        Me.cb_FileServer_FtpSecure.Name = "cb_FileServer_FtpSecure"
        Me.cb_FileServer_FtpSecure.Size = New System.Drawing.Size(279, 29)
        Me.cb_FileServer_FtpSecure.TabIndex = 6
        '
        'tb_FileServer_RootDirectory
        '
        Me.tb_FileServer_RootDirectory.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.tb_FileServer_RootDirectory.Location = New System.Drawing.Point(175, 168)
        Me.tb_FileServer_RootDirectory.Name = "tb_FileServer_RootDirectory"
        Me.tb_FileServer_RootDirectory.Size = New System.Drawing.Size(279, 29)
        Me.tb_FileServer_RootDirectory.TabIndex = 5
        '
        'lbl_FileServer_RootDirectory
        '
        Me.lbl_FileServer_RootDirectory.AutoSize = True
        Me.lbl_FileServer_RootDirectory.Location = New System.Drawing.Point(6, 171)
        Me.lbl_FileServer_RootDirectory.Name = "lbl_FileServer_RootDirectory"
        Me.lbl_FileServer_RootDirectory.Size = New System.Drawing.Size(99, 21)
        Me.lbl_FileServer_RootDirectory.TabIndex = 1041
        Me.lbl_FileServer_RootDirectory.Text = "Remote Pfad"
        '
        'lbl_FileServer_Protocol
        '
        Me.lbl_FileServer_Protocol.AutoSize = True
        Me.lbl_FileServer_Protocol.Location = New System.Drawing.Point(6, 66)
        Me.lbl_FileServer_Protocol.Name = "lbl_FileServer_Protocol"
        Me.lbl_FileServer_Protocol.Size = New System.Drawing.Size(73, 21)
        Me.lbl_FileServer_Protocol.TabIndex = 1040
        Me.lbl_FileServer_Protocol.Text = "Protokoll"
        '
        'tb_FileServer_Password
        '
        Me.tb_FileServer_Password.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.tb_FileServer_Password.Location = New System.Drawing.Point(175, 133)
        Me.tb_FileServer_Password.Name = "tb_FileServer_Password"
        Me.tb_FileServer_Password.PasswordChar = "*"c
        Me.tb_FileServer_Password.Size = New System.Drawing.Size(279, 29)
        Me.tb_FileServer_Password.TabIndex = 4
        '
        'lbl_FileServer_Password
        '
        Me.lbl_FileServer_Password.AutoSize = True
        Me.lbl_FileServer_Password.Location = New System.Drawing.Point(6, 136)
        Me.lbl_FileServer_Password.Name = "lbl_FileServer_Password"
        Me.lbl_FileServer_Password.Size = New System.Drawing.Size(72, 21)
        Me.lbl_FileServer_Password.TabIndex = 1039
        Me.lbl_FileServer_Password.Text = "Passwort"
        '
        'tb_FileServer_UserName
        '
        Me.tb_FileServer_UserName.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.tb_FileServer_UserName.Location = New System.Drawing.Point(175, 98)
        Me.tb_FileServer_UserName.Name = "tb_FileServer_UserName"
        Me.tb_FileServer_UserName.Size = New System.Drawing.Size(279, 29)
        Me.tb_FileServer_UserName.TabIndex = 3
        '
        'lbl_FileServer_UserName
        '
        Me.lbl_FileServer_UserName.AutoSize = True
        Me.lbl_FileServer_UserName.Location = New System.Drawing.Point(6, 101)
        Me.lbl_FileServer_UserName.Name = "lbl_FileServer_UserName"
        Me.lbl_FileServer_UserName.Size = New System.Drawing.Size(49, 21)
        Me.lbl_FileServer_UserName.TabIndex = 1038
        Me.lbl_FileServer_UserName.Text = "Login"
        '
        'tb_FileServer_PortNumber
        '
        Me.tb_FileServer_PortNumber.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.tb_FileServer_PortNumber.Location = New System.Drawing.Point(404, 28)
        Me.tb_FileServer_PortNumber.Name = "tb_FileServer_PortNumber"
        Me.tb_FileServer_PortNumber.Size = New System.Drawing.Size(50, 29)
        Me.tb_FileServer_PortNumber.TabIndex = 1
        Me.tb_FileServer_PortNumber.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tb_FileServer_HostName
        '
        Me.tb_FileServer_HostName.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.tb_FileServer_HostName.Location = New System.Drawing.Point(175, 28)
        Me.tb_FileServer_HostName.Name = "tb_FileServer_HostName"
        Me.tb_FileServer_HostName.Size = New System.Drawing.Size(223, 29)
        Me.tb_FileServer_HostName.TabIndex = 0
        '
        'cb_FileServer_Protocol
        '
        Me.cb_FileServer_Protocol.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.cb_FileServer_Protocol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_FileServer_Protocol.FormattingEnabled = True
        Me.cb_FileServer_Protocol.Location = New System.Drawing.Point(175, 63)
        Me.cb_FileServer_Protocol.Name = "cb_FileServer_Protocol"
        Me.cb_FileServer_Protocol.Size = New System.Drawing.Size(279, 29)
        Me.cb_FileServer_Protocol.TabIndex = 2
        '
        'lbl_FileServer_HostNamePort
        '
        Me.lbl_FileServer_HostNamePort.AutoSize = True
        Me.lbl_FileServer_HostNamePort.Location = New System.Drawing.Point(6, 31)
        Me.lbl_FileServer_HostNamePort.Name = "lbl_FileServer_HostNamePort"
        Me.lbl_FileServer_HostNamePort.Size = New System.Drawing.Size(156, 21)
        Me.lbl_FileServer_HostNamePort.TabIndex = 1037
        Me.lbl_FileServer_HostNamePort.Text = "Server Adresse / Port"
        '
        'tp_FileServer_Website
        '
        Me.tp_FileServer_Website.Controls.Add(Me.gb_FileServer_Website)
        Me.tp_FileServer_Website.Location = New System.Drawing.Point(4, 30)
        Me.tp_FileServer_Website.Name = "tp_FileServer_Website"
        Me.tp_FileServer_Website.Size = New System.Drawing.Size(472, 321)
        Me.tp_FileServer_Website.TabIndex = 2
        Me.tp_FileServer_Website.Text = "Fileserver Webseite"
        Me.tp_FileServer_Website.UseVisualStyleBackColor = True
        '
        'gb_FileServer_Website
        '
        Me.gb_FileServer_Website.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.gb_FileServer_Website.Controls.Add(Me.lbl_FileServer_OverwriteMode_Website)
        Me.gb_FileServer_Website.Controls.Add(Me.cb_FileServer_OverwriteMode_Website)
        Me.gb_FileServer_Website.Controls.Add(Me.lbl_FileServer_FtpMode_Website)
        Me.gb_FileServer_Website.Controls.Add(Me.cb_FileServer_FtpMode_Website)
        Me.gb_FileServer_Website.Controls.Add(Me.lbl_FileServer_FtpSecure_Website)
        Me.gb_FileServer_Website.Controls.Add(Me.cb_FileServer_FtpSecure_Website)
        Me.gb_FileServer_Website.Controls.Add(Me.tb_FileServer_RootDirectory_Website)
        Me.gb_FileServer_Website.Controls.Add(Me.lbl_FileServer_RootDirectory_Website)
        Me.gb_FileServer_Website.Controls.Add(Me.lbl_FileServer_Protocol_Website)
        Me.gb_FileServer_Website.Controls.Add(Me.tb_FileServer_Password_Website)
        Me.gb_FileServer_Website.Controls.Add(Me.lbl_FileServer_Password_Website)
        Me.gb_FileServer_Website.Controls.Add(Me.tb_FileServer_UserName_Website)
        Me.gb_FileServer_Website.Controls.Add(Me.lbl_FileServer_UserName_Website)
        Me.gb_FileServer_Website.Controls.Add(Me.tb_FileServer_PortNumber_Website)
        Me.gb_FileServer_Website.Controls.Add(Me.tb_FileServer_HostName_Website)
        Me.gb_FileServer_Website.Controls.Add(Me.cb_FileServer_Protocol_Website)
        Me.gb_FileServer_Website.Controls.Add(Me.lbl_FileServer_HostName_Website)
        Me.gb_FileServer_Website.Location = New System.Drawing.Point(6, 6)
        Me.gb_FileServer_Website.Name = "gb_FileServer_Website"
        Me.gb_FileServer_Website.Size = New System.Drawing.Size(460, 309)
        Me.gb_FileServer_Website.TabIndex = 47
        Me.gb_FileServer_Website.TabStop = False
        '
        'lbl_FileServer_OverwriteMode_Website
        '
        Me.lbl_FileServer_OverwriteMode_Website.AutoSize = True
        Me.lbl_FileServer_OverwriteMode_Website.Location = New System.Drawing.Point(6, 276)
        Me.lbl_FileServer_OverwriteMode_Website.Name = "lbl_FileServer_OverwriteMode_Website"
        Me.lbl_FileServer_OverwriteMode_Website.Size = New System.Drawing.Size(129, 21)
        Me.lbl_FileServer_OverwriteMode_Website.TabIndex = 1045
        Me.lbl_FileServer_OverwriteMode_Website.Text = "Dateibehandlung"
        '
        'cb_FileServer_OverwriteMode_Website
        '
        Me.cb_FileServer_OverwriteMode_Website.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.cb_FileServer_OverwriteMode_Website.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_FileServer_OverwriteMode_Website.FormattingEnabled = True
        Me.cb_FileServer_OverwriteMode_Website.Location = New System.Drawing.Point(175, 273)
        Me.cb_FileServer_OverwriteMode_Website.Name = "cb_FileServer_OverwriteMode_Website"
        Me.cb_FileServer_OverwriteMode_Website.Size = New System.Drawing.Size(279, 29)
        Me.cb_FileServer_OverwriteMode_Website.TabIndex = 1036
        '
        'lbl_FileServer_FtpMode_Website
        '
        Me.lbl_FileServer_FtpMode_Website.AutoSize = True
        Me.lbl_FileServer_FtpMode_Website.Location = New System.Drawing.Point(6, 241)
        Me.lbl_FileServer_FtpMode_Website.Name = "lbl_FileServer_FtpMode_Website"
        Me.lbl_FileServer_FtpMode_Website.Size = New System.Drawing.Size(154, 21)
        Me.lbl_FileServer_FtpMode_Website.TabIndex = 1044
        Me.lbl_FileServer_FtpMode_Website.Text = "Übertragungsmodus"
        '
        'cb_FileServer_FtpMode_Website
        '
        Me.cb_FileServer_FtpMode_Website.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.cb_FileServer_FtpMode_Website.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_FileServer_FtpMode_Website.FormattingEnabled = True
        Me.cb_FileServer_FtpMode_Website.Location = New System.Drawing.Point(175, 238)
        Me.cb_FileServer_FtpMode_Website.Name = "cb_FileServer_FtpMode_Website"
        Me.cb_FileServer_FtpMode_Website.Size = New System.Drawing.Size(279, 29)
        Me.cb_FileServer_FtpMode_Website.TabIndex = 1035
        '
        'lbl_FileServer_FtpSecure_Website
        '
        Me.lbl_FileServer_FtpSecure_Website.AutoSize = True
        Me.lbl_FileServer_FtpSecure_Website.Location = New System.Drawing.Point(6, 206)
        Me.lbl_FileServer_FtpSecure_Website.Name = "lbl_FileServer_FtpSecure_Website"
        Me.lbl_FileServer_FtpSecure_Website.Size = New System.Drawing.Size(122, 21)
        Me.lbl_FileServer_FtpSecure_Website.TabIndex = 1043
        Me.lbl_FileServer_FtpSecure_Website.Text = "Verschlüsselung"
        '
        'cb_FileServer_FtpSecure_Website
        '
        Me.cb_FileServer_FtpSecure_Website.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.cb_FileServer_FtpSecure_Website.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_FileServer_FtpSecure_Website.FormattingEnabled = True
        Me.cb_FileServer_FtpSecure_Website.Location = New System.Drawing.Point(175, 203)
        Me.cb_FileServer_FtpSecure_Website.Name = "cb_FileServer_FtpSecure_Website"
        Me.cb_FileServer_FtpSecure_Website.Size = New System.Drawing.Size(279, 29)
        Me.cb_FileServer_FtpSecure_Website.TabIndex = 1034
        '
        'tb_FileServer_RootDirectory_Website
        '
        Me.tb_FileServer_RootDirectory_Website.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.tb_FileServer_RootDirectory_Website.Location = New System.Drawing.Point(175, 168)
        Me.tb_FileServer_RootDirectory_Website.Name = "tb_FileServer_RootDirectory_Website"
        Me.tb_FileServer_RootDirectory_Website.Size = New System.Drawing.Size(279, 29)
        Me.tb_FileServer_RootDirectory_Website.TabIndex = 1032
        '
        'lbl_FileServer_RootDirectory_Website
        '
        Me.lbl_FileServer_RootDirectory_Website.AutoSize = True
        Me.lbl_FileServer_RootDirectory_Website.Location = New System.Drawing.Point(6, 171)
        Me.lbl_FileServer_RootDirectory_Website.Name = "lbl_FileServer_RootDirectory_Website"
        Me.lbl_FileServer_RootDirectory_Website.Size = New System.Drawing.Size(99, 21)
        Me.lbl_FileServer_RootDirectory_Website.TabIndex = 1041
        Me.lbl_FileServer_RootDirectory_Website.Text = "Remote Pfad"
        '
        'lbl_FileServer_Protocol_Website
        '
        Me.lbl_FileServer_Protocol_Website.AutoSize = True
        Me.lbl_FileServer_Protocol_Website.Location = New System.Drawing.Point(6, 66)
        Me.lbl_FileServer_Protocol_Website.Name = "lbl_FileServer_Protocol_Website"
        Me.lbl_FileServer_Protocol_Website.Size = New System.Drawing.Size(73, 21)
        Me.lbl_FileServer_Protocol_Website.TabIndex = 1040
        Me.lbl_FileServer_Protocol_Website.Text = "Protokoll"
        '
        'tb_FileServer_Password_Website
        '
        Me.tb_FileServer_Password_Website.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.tb_FileServer_Password_Website.Location = New System.Drawing.Point(175, 133)
        Me.tb_FileServer_Password_Website.Name = "tb_FileServer_Password_Website"
        Me.tb_FileServer_Password_Website.PasswordChar = "*"c
        Me.tb_FileServer_Password_Website.Size = New System.Drawing.Size(279, 29)
        Me.tb_FileServer_Password_Website.TabIndex = 1031
        '
        'lbl_FileServer_Password_Website
        '
        Me.lbl_FileServer_Password_Website.AutoSize = True
        Me.lbl_FileServer_Password_Website.Location = New System.Drawing.Point(6, 136)
        Me.lbl_FileServer_Password_Website.Name = "lbl_FileServer_Password_Website"
        Me.lbl_FileServer_Password_Website.Size = New System.Drawing.Size(72, 21)
        Me.lbl_FileServer_Password_Website.TabIndex = 1039
        Me.lbl_FileServer_Password_Website.Text = "Passwort"
        '
        'tb_FileServer_UserName_Website
        '
        Me.tb_FileServer_UserName_Website.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.tb_FileServer_UserName_Website.Location = New System.Drawing.Point(175, 98)
        Me.tb_FileServer_UserName_Website.Name = "tb_FileServer_UserName_Website"
        Me.tb_FileServer_UserName_Website.Size = New System.Drawing.Size(279, 29)
        Me.tb_FileServer_UserName_Website.TabIndex = 1030
        '
        'lbl_FileServer_UserName_Website
        '
        Me.lbl_FileServer_UserName_Website.AutoSize = True
        Me.lbl_FileServer_UserName_Website.Location = New System.Drawing.Point(6, 101)
        Me.lbl_FileServer_UserName_Website.Name = "lbl_FileServer_UserName_Website"
        Me.lbl_FileServer_UserName_Website.Size = New System.Drawing.Size(49, 21)
        Me.lbl_FileServer_UserName_Website.TabIndex = 1038
        Me.lbl_FileServer_UserName_Website.Text = "Login"
        '
        'tb_FileServer_PortNumber_Website
        '
        Me.tb_FileServer_PortNumber_Website.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.tb_FileServer_PortNumber_Website.Location = New System.Drawing.Point(404, 28)
        Me.tb_FileServer_PortNumber_Website.Name = "tb_FileServer_PortNumber_Website"
        Me.tb_FileServer_PortNumber_Website.Size = New System.Drawing.Size(50, 29)
        Me.tb_FileServer_PortNumber_Website.TabIndex = 1028
        Me.tb_FileServer_PortNumber_Website.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tb_FileServer_HostName_Website
        '
        Me.tb_FileServer_HostName_Website.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.tb_FileServer_HostName_Website.Location = New System.Drawing.Point(175, 28)
        Me.tb_FileServer_HostName_Website.Name = "tb_FileServer_HostName_Website"
        Me.tb_FileServer_HostName_Website.Size = New System.Drawing.Size(223, 29)
        Me.tb_FileServer_HostName_Website.TabIndex = 1027
        '
        'cb_FileServer_Protocol_Website
        '
        Me.cb_FileServer_Protocol_Website.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.cb_FileServer_Protocol_Website.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_FileServer_Protocol_Website.FormattingEnabled = True
        Me.cb_FileServer_Protocol_Website.Location = New System.Drawing.Point(175, 63)
        Me.cb_FileServer_Protocol_Website.Name = "cb_FileServer_Protocol_Website"
        Me.cb_FileServer_Protocol_Website.Size = New System.Drawing.Size(279, 29)
        Me.cb_FileServer_Protocol_Website.TabIndex = 1029
        '
        'lbl_FileServer_HostName_Website
        '
        Me.lbl_FileServer_HostName_Website.AutoSize = True
        Me.lbl_FileServer_HostName_Website.Location = New System.Drawing.Point(6, 31)
        Me.lbl_FileServer_HostName_Website.Name = "lbl_FileServer_HostName_Website"
        Me.lbl_FileServer_HostName_Website.Size = New System.Drawing.Size(156, 21)
        Me.lbl_FileServer_HostName_Website.TabIndex = 1037
        Me.lbl_FileServer_HostName_Website.Text = "Server Adresse / Port"
        '
        'tp_Programm
        '
        Me.tp_Programm.Controls.Add(Me.gb_Sort)
        Me.tp_Programm.Location = New System.Drawing.Point(4, 30)
        Me.tp_Programm.Name = "tp_Programm"
        Me.tp_Programm.Size = New System.Drawing.Size(472, 321)
        Me.tp_Programm.TabIndex = 3
        Me.tp_Programm.Text = "Programm"
        Me.tp_Programm.UseVisualStyleBackColor = True
        '
        'gb_Sort
        '
        Me.gb_Sort.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.gb_Sort.Controls.Add(Me.cb_Sortierung_Mittel)
        Me.gb_Sort.Controls.Add(Me.lbl_Sortierung_Mittel)
        Me.gb_Sort.Controls.Add(Me.cb_Sortierung_Duenger)
        Me.gb_Sort.Controls.Add(Me.lbl_Sortierung_Duenger)
        Me.gb_Sort.Location = New System.Drawing.Point(6, 6)
        Me.gb_Sort.Name = "gb_Sort"
        Me.gb_Sort.Size = New System.Drawing.Size(463, 309)
        Me.gb_Sort.TabIndex = 0
        Me.gb_Sort.TabStop = False
        Me.gb_Sort.Text = "Sortierung"
        '
        'cb_Sortierung_Mittel
        '
        Me.cb_Sortierung_Mittel.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.cb_Sortierung_Mittel.BackColor = System.Drawing.Color.Coral
        Me.cb_Sortierung_Mittel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Sortierung_Mittel.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cb_Sortierung_Mittel.FormattingEnabled = True
        Me.cb_Sortierung_Mittel.Location = New System.Drawing.Point(175, 63)
        Me.cb_Sortierung_Mittel.Name = "cb_Sortierung_Mittel"
        Me.cb_Sortierung_Mittel.Size = New System.Drawing.Size(282, 29)
        Me.cb_Sortierung_Mittel.TabIndex = 1
        Me.cb_Sortierung_Mittel.TabStop = False
        '
        'lbl_Sortierung_Mittel
        '
        Me.lbl_Sortierung_Mittel.AutoSize = True
        Me.lbl_Sortierung_Mittel.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Sortierung_Mittel.Location = New System.Drawing.Point(6, 66)
        Me.lbl_Sortierung_Mittel.Name = "lbl_Sortierung_Mittel"
        Me.lbl_Sortierung_Mittel.Size = New System.Drawing.Size(50, 21)
        Me.lbl_Sortierung_Mittel.TabIndex = 49
        Me.lbl_Sortierung_Mittel.Text = "Mittel"
        '
        'cb_Sortierung_Duenger
        '
        Me.cb_Sortierung_Duenger.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.cb_Sortierung_Duenger.BackColor = System.Drawing.Color.Coral
        Me.cb_Sortierung_Duenger.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Sortierung_Duenger.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cb_Sortierung_Duenger.FormattingEnabled = True
        Me.cb_Sortierung_Duenger.Location = New System.Drawing.Point(175, 28)
        Me.cb_Sortierung_Duenger.Name = "cb_Sortierung_Duenger"
        Me.cb_Sortierung_Duenger.Size = New System.Drawing.Size(282, 29)
        Me.cb_Sortierung_Duenger.TabIndex = 0
        Me.cb_Sortierung_Duenger.TabStop = False
        '
        'lbl_Sortierung_Duenger
        '
        Me.lbl_Sortierung_Duenger.AutoSize = True
        Me.lbl_Sortierung_Duenger.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Sortierung_Duenger.Location = New System.Drawing.Point(6, 31)
        Me.lbl_Sortierung_Duenger.Name = "lbl_Sortierung_Duenger"
        Me.lbl_Sortierung_Duenger.Size = New System.Drawing.Size(62, 21)
        Me.lbl_Sortierung_Duenger.TabIndex = 46
        Me.lbl_Sortierung_Duenger.Text = "Dünger"
        '
        'tp_EMail
        '
        Me.tp_EMail.Controls.Add(Me.gb_EMail)
        Me.tp_EMail.Location = New System.Drawing.Point(4, 30)
        Me.tp_EMail.Name = "tp_EMail"
        Me.tp_EMail.Size = New System.Drawing.Size(472, 321)
        Me.tp_EMail.TabIndex = 4
        Me.tp_EMail.Text = "E-Mail"
        Me.tp_EMail.UseVisualStyleBackColor = True
        '
        'gb_EMail
        '
        Me.gb_EMail.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.gb_EMail.Controls.Add(Me.tb_EMailReplyTo)
        Me.gb_EMail.Controls.Add(Me.lbl_EMailReplyTo)
        Me.gb_EMail.Controls.Add(Me.tb_EMailAdresse)
        Me.gb_EMail.Controls.Add(Me.lbl_EMailAdresse)
        Me.gb_EMail.Controls.Add(Me.tb_EMailSenderName)
        Me.gb_EMail.Controls.Add(Me.tb_EMailPassword)
        Me.gb_EMail.Controls.Add(Me.lbl_EMailPassword)
        Me.gb_EMail.Controls.Add(Me.lbl_EMailSenderName)
        Me.gb_EMail.Controls.Add(Me.tb_EMailLogin)
        Me.gb_EMail.Controls.Add(Me.btn_EMailConnectTest)
        Me.gb_EMail.Controls.Add(Me.tb_EMailSmtpPort)
        Me.gb_EMail.Controls.Add(Me.lbl_EMailSmtpServer)
        Me.gb_EMail.Controls.Add(Me.tb_EMailSmtpServer)
        Me.gb_EMail.Controls.Add(Me.cbox_EMailSmtpAuth)
        Me.gb_EMail.Controls.Add(Me.lbl_EMailLogin)
        Me.gb_EMail.Location = New System.Drawing.Point(6, 6)
        Me.gb_EMail.Name = "gb_EMail"
        Me.gb_EMail.Size = New System.Drawing.Size(463, 309)
        Me.gb_EMail.TabIndex = 0
        Me.gb_EMail.TabStop = False
        '
        'tb_EMailReplyTo
        '
        Me.tb_EMailReplyTo.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.tb_EMailReplyTo.BackColor = System.Drawing.Color.White
        Me.tb_EMailReplyTo.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_EMailReplyTo.Location = New System.Drawing.Point(175, 98)
        Me.tb_EMailReplyTo.Name = "tb_EMailReplyTo"
        Me.tb_EMailReplyTo.Size = New System.Drawing.Size(282, 29)
        Me.tb_EMailReplyTo.TabIndex = 2
        '
        'lbl_EMailReplyTo
        '
        Me.lbl_EMailReplyTo.AutoSize = True
        Me.lbl_EMailReplyTo.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_EMailReplyTo.Location = New System.Drawing.Point(6, 101)
        Me.lbl_EMailReplyTo.Name = "lbl_EMailReplyTo"
        Me.lbl_EMailReplyTo.Size = New System.Drawing.Size(125, 21)
        Me.lbl_EMailReplyTo.TabIndex = 207
        Me.lbl_EMailReplyTo.Text = "Antwort Adresse"
        '
        'tb_EMailAdresse
        '
        Me.tb_EMailAdresse.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.tb_EMailAdresse.BackColor = System.Drawing.Color.White
        Me.tb_EMailAdresse.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_EMailAdresse.Location = New System.Drawing.Point(175, 63)
        Me.tb_EMailAdresse.Name = "tb_EMailAdresse"
        Me.tb_EMailAdresse.Size = New System.Drawing.Size(282, 29)
        Me.tb_EMailAdresse.TabIndex = 1
        '
        'lbl_EMailAdresse
        '
        Me.lbl_EMailAdresse.AutoSize = True
        Me.lbl_EMailAdresse.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_EMailAdresse.Location = New System.Drawing.Point(6, 66)
        Me.lbl_EMailAdresse.Name = "lbl_EMailAdresse"
        Me.lbl_EMailAdresse.Size = New System.Drawing.Size(113, 21)
        Me.lbl_EMailAdresse.TabIndex = 205
        Me.lbl_EMailAdresse.Text = "E-Mail Adresse"
        '
        'tb_EMailSenderName
        '
        Me.tb_EMailSenderName.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.tb_EMailSenderName.BackColor = System.Drawing.Color.White
        Me.tb_EMailSenderName.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_EMailSenderName.Location = New System.Drawing.Point(175, 28)
        Me.tb_EMailSenderName.Name = "tb_EMailSenderName"
        Me.tb_EMailSenderName.Size = New System.Drawing.Size(282, 29)
        Me.tb_EMailSenderName.TabIndex = 0
        '
        'tb_EMailPassword
        '
        Me.tb_EMailPassword.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.tb_EMailPassword.BackColor = System.Drawing.Color.White
        Me.tb_EMailPassword.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_EMailPassword.Location = New System.Drawing.Point(175, 168)
        Me.tb_EMailPassword.Name = "tb_EMailPassword"
        Me.tb_EMailPassword.PasswordChar = "*"c
        Me.tb_EMailPassword.Size = New System.Drawing.Size(282, 29)
        Me.tb_EMailPassword.TabIndex = 4
        '
        'lbl_EMailPassword
        '
        Me.lbl_EMailPassword.AutoSize = True
        Me.lbl_EMailPassword.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_EMailPassword.Location = New System.Drawing.Point(6, 171)
        Me.lbl_EMailPassword.Name = "lbl_EMailPassword"
        Me.lbl_EMailPassword.Size = New System.Drawing.Size(72, 21)
        Me.lbl_EMailPassword.TabIndex = 68
        Me.lbl_EMailPassword.Text = "Passwort"
        '
        'lbl_EMailSenderName
        '
        Me.lbl_EMailSenderName.AutoSize = True
        Me.lbl_EMailSenderName.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_EMailSenderName.Location = New System.Drawing.Point(6, 31)
        Me.lbl_EMailSenderName.Name = "lbl_EMailSenderName"
        Me.lbl_EMailSenderName.Size = New System.Drawing.Size(122, 21)
        Me.lbl_EMailSenderName.TabIndex = 203
        Me.lbl_EMailSenderName.Text = "Absender Name"
        '
        'tb_EMailLogin
        '
        Me.tb_EMailLogin.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.tb_EMailLogin.BackColor = System.Drawing.Color.White
        Me.tb_EMailLogin.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_EMailLogin.Location = New System.Drawing.Point(175, 133)
        Me.tb_EMailLogin.Name = "tb_EMailLogin"
        Me.tb_EMailLogin.Size = New System.Drawing.Size(282, 29)
        Me.tb_EMailLogin.TabIndex = 3
        '
        'btn_EMailConnectTest
        '
        Me.btn_EMailConnectTest.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.btn_EMailConnectTest.BackColor = System.Drawing.SystemColors.Control
        Me.btn_EMailConnectTest.FlatAppearance.BorderColor = System.Drawing.Color.LightGray
        Me.btn_EMailConnectTest.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_EMailConnectTest.Location = New System.Drawing.Point(282, 273)
        Me.btn_EMailConnectTest.Name = "btn_EMailConnectTest"
        Me.btn_EMailConnectTest.Size = New System.Drawing.Size(175, 30)
        Me.btn_EMailConnectTest.TabIndex = 10
        Me.btn_EMailConnectTest.Text = "Kontoeinstellungen testen"
        Me.btn_EMailConnectTest.UseVisualStyleBackColor = True
        '
        'tb_EMailSmtpPort
        '
        Me.tb_EMailSmtpPort.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.tb_EMailSmtpPort.BackColor = System.Drawing.Color.White
        Me.tb_EMailSmtpPort.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_EMailSmtpPort.Location = New System.Drawing.Point(407, 203)
        Me.tb_EMailSmtpPort.Name = "tb_EMailSmtpPort"
        Me.tb_EMailSmtpPort.Size = New System.Drawing.Size(50, 29)
        Me.tb_EMailSmtpPort.TabIndex = 6
        Me.tb_EMailSmtpPort.Text = "587"
        Me.tb_EMailSmtpPort.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_EMailSmtpServer
        '
        Me.lbl_EMailSmtpServer.AutoSize = True
        Me.lbl_EMailSmtpServer.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_EMailSmtpServer.Location = New System.Drawing.Point(6, 206)
        Me.lbl_EMailSmtpServer.Name = "lbl_EMailSmtpServer"
        Me.lbl_EMailSmtpServer.Size = New System.Drawing.Size(141, 21)
        Me.lbl_EMailSmtpServer.TabIndex = 65
        Me.lbl_EMailSmtpServer.Text = "SMTP Server / Port"
        '
        'tb_EMailSmtpServer
        '
        Me.tb_EMailSmtpServer.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.tb_EMailSmtpServer.BackColor = System.Drawing.Color.White
        Me.tb_EMailSmtpServer.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_EMailSmtpServer.Location = New System.Drawing.Point(175, 203)
        Me.tb_EMailSmtpServer.Name = "tb_EMailSmtpServer"
        Me.tb_EMailSmtpServer.Size = New System.Drawing.Size(226, 29)
        Me.tb_EMailSmtpServer.TabIndex = 5
        '
        'cbox_EMailSmtpAuth
        '
        Me.cbox_EMailSmtpAuth.AutoSize = True
        Me.cbox_EMailSmtpAuth.Checked = True
        Me.cbox_EMailSmtpAuth.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbox_EMailSmtpAuth.Enabled = False
        Me.cbox_EMailSmtpAuth.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbox_EMailSmtpAuth.Location = New System.Drawing.Point(6, 240)
        Me.cbox_EMailSmtpAuth.Margin = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.cbox_EMailSmtpAuth.Name = "cbox_EMailSmtpAuth"
        Me.cbox_EMailSmtpAuth.Size = New System.Drawing.Size(193, 25)
        Me.cbox_EMailSmtpAuth.TabIndex = 7
        Me.cbox_EMailSmtpAuth.Text = "SMTP Authentifizierung"
        Me.cbox_EMailSmtpAuth.UseVisualStyleBackColor = True
        '
        'lbl_EMailLogin
        '
        Me.lbl_EMailLogin.AutoSize = True
        Me.lbl_EMailLogin.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_EMailLogin.Location = New System.Drawing.Point(6, 136)
        Me.lbl_EMailLogin.Name = "lbl_EMailLogin"
        Me.lbl_EMailLogin.Size = New System.Drawing.Size(110, 21)
        Me.lbl_EMailLogin.TabIndex = 66
        Me.lbl_EMailLogin.Text = "Benutzername"
        '
        'gb_SelectConfiguration
        '
        Me.gb_SelectConfiguration.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.gb_SelectConfiguration.Controls.Add(Me.pb_ConnectionStatus)
        Me.gb_SelectConfiguration.Controls.Add(Me.cb_Settings)
        Me.gb_SelectConfiguration.Controls.Add(Me.lbl_Settings)
        Me.gb_SelectConfiguration.Location = New System.Drawing.Point(12, 31)
        Me.gb_SelectConfiguration.Name = "gb_SelectConfiguration"
        Me.gb_SelectConfiguration.Size = New System.Drawing.Size(480, 63)
        Me.gb_SelectConfiguration.TabIndex = 50
        Me.gb_SelectConfiguration.TabStop = False
        '
        'pb_ConnectionStatus
        '
        Me.pb_ConnectionStatus.BackColor = System.Drawing.Color.Transparent
        Me.pb_ConnectionStatus.Location = New System.Drawing.Point(104, 28)
        Me.pb_ConnectionStatus.Name = "pb_ConnectionStatus"
        Me.pb_ConnectionStatus.Size = New System.Drawing.Size(29, 29)
        Me.pb_ConnectionStatus.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pb_ConnectionStatus.TabIndex = 45
        Me.pb_ConnectionStatus.TabStop = False
        '
        'cb_Settings
        '
        Me.cb_Settings.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.cb_Settings.BackColor = System.Drawing.Color.Coral
        Me.cb_Settings.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_Settings.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cb_Settings.FormattingEnabled = True
        Me.cb_Settings.Location = New System.Drawing.Point(139, 28)
        Me.cb_Settings.Name = "cb_Settings"
        Me.cb_Settings.Size = New System.Drawing.Size(335, 29)
        Me.cb_Settings.TabIndex = 43
        '
        'lbl_Settings
        '
        Me.lbl_Settings.AutoSize = True
        Me.lbl_Settings.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_Settings.Location = New System.Drawing.Point(6, 31)
        Me.lbl_Settings.Name = "lbl_Settings"
        Me.lbl_Settings.Size = New System.Drawing.Size(91, 21)
        Me.lbl_Settings.TabIndex = 44
        Me.lbl_Settings.Text = "Verbindung"
        '
        'ts_Main
        '
        Me.ts_Main.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ts_Main.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsb_Save, Me.tsb_AddNew, Me.tsb_Copy, Me.tsb_Delete, Me.tss_1, Me.tsl_SettingsID})
        Me.ts_Main.Location = New System.Drawing.Point(0, 0)
        Me.ts_Main.Name = "ts_Main"
        Me.ts_Main.Size = New System.Drawing.Size(504, 28)
        Me.ts_Main.TabIndex = 51
        '
        'tsb_Save
        '
        Me.tsb_Save.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsb_Save.Name = "tsb_Save"
        Me.tsb_Save.Size = New System.Drawing.Size(83, 25)
        Me.tsb_Save.Text = "Speichern"
        '
        'tsb_AddNew
        '
        Me.tsb_AddNew.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsb_AddNew.Name = "tsb_AddNew"
        Me.tsb_AddNew.Size = New System.Drawing.Size(43, 25)
        Me.tsb_AddNew.Text = "Neu"
        '
        'tsb_Copy
        '
        Me.tsb_Copy.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsb_Copy.Name = "tsb_Copy"
        Me.tsb_Copy.Size = New System.Drawing.Size(76, 25)
        Me.tsb_Copy.Text = "Kopieren"
        '
        'tsb_Delete
        '
        Me.tsb_Delete.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsb_Delete.Name = "tsb_Delete"
        Me.tsb_Delete.Size = New System.Drawing.Size(71, 25)
        Me.tsb_Delete.Text = "Löschen"
        '
        'tss_1
        '
        Me.tss_1.Name = "tss_1"
        Me.tss_1.Size = New System.Drawing.Size(6, 28)
        '
        'tsl_SettingsID
        '
        Me.tsl_SettingsID.Name = "tsl_SettingsID"
        Me.tsl_SettingsID.Size = New System.Drawing.Size(32, 25)
        Me.tsl_SettingsID.Tag = "ID: "
        Me.tsl_SettingsID.Text = "ID: "
        '
        'frm_Settings_LocalDB
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(504, 467)
        Me.Controls.Add(Me.ts_Main)
        Me.Controls.Add(Me.gb_SelectConfiguration)
        Me.Controls.Add(Me.tc_Settings)
        Me.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(466, 506)
        Me.Name = "frm_Settings_LocalDB"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Einstellungen"
        Me.tc_Settings.ResumeLayout(False)
        Me.tp_ConnectionData.ResumeLayout(False)
        Me.gb_ConnectionData.ResumeLayout(False)
        Me.gb_ConnectionData.PerformLayout()
        Me.tp_FileServerConnection.ResumeLayout(False)
        Me.gb_FileServerConnection.ResumeLayout(False)
        Me.gb_FileServerConnection.PerformLayout()
        Me.tp_FileServer_Website.ResumeLayout(False)
        Me.gb_FileServer_Website.ResumeLayout(False)
        Me.gb_FileServer_Website.PerformLayout()
        Me.tp_Programm.ResumeLayout(False)
        Me.gb_Sort.ResumeLayout(False)
        Me.gb_Sort.PerformLayout()
        Me.tp_EMail.ResumeLayout(False)
        Me.gb_EMail.ResumeLayout(False)
        Me.gb_EMail.PerformLayout()
        Me.gb_SelectConfiguration.ResumeLayout(False)
        Me.gb_SelectConfiguration.PerformLayout()
        CType(Me.pb_ConnectionStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ts_Main.ResumeLayout(False)
        Me.ts_Main.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
