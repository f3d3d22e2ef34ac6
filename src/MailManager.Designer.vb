Partial Class MailManager
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim AuthRequiredLabel As System.Windows.Forms.Label
        Dim BlacklistLabel2 As System.Windows.Forms.Label
        Dim BlacklistLabel3 As System.Windows.Forms.Label
        Dim BlacklistLabel4 As System.Windows.Forms.Label
        Dim BlacklistLabel5 As System.Windows.Forms.Label
        Dim NameHeader As System.Windows.Forms.ColumnHeader
        Dim DomainHeader As System.Windows.Forms.ColumnHeader
        Dim Label6 As System.Windows.Forms.Label
        Dim LogAutoRefreshLabel As System.Windows.Forms.Label
        Dim LoggingLabel As System.Windows.Forms.Label
        Dim QuarantineAutoRefreshLabel As System.Windows.Forms.Label
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MailManager))
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenLogFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SMTPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.POP3ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearMailboxesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ServiceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ManualToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MainTab = New System.Windows.Forms.TabControl()
        Me.MailBoxesTab = New System.Windows.Forms.TabPage()
        Me.UsersSplitContainer = New System.Windows.Forms.SplitContainer()
        Me.BrowseUsers = New System.Windows.Forms.GroupBox()
        Me.Domain_Delete = New System.Windows.Forms.Button()
        Me.Domain_Add = New System.Windows.Forms.Button()
        Me.DomainList = New System.Windows.Forms.ListView()
        Me.EditDomainTxt = New System.Windows.Forms.TextBox()
        Me.User_Delete = New System.Windows.Forms.Button()
        Me.User_Add = New System.Windows.Forms.Button()
        Me.UserList = New System.Windows.Forms.ListView()
        Me.EditMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditUserTxt = New System.Windows.Forms.TextBox()
        Me.UserDetails = New System.Windows.Forms.GroupBox()
        Me.MailboxGrid = New System.Windows.Forms.PropertyGrid()
        Me.SettingsTab = New System.Windows.Forms.TabPage()
        Me.SettingsSubTab = New System.Windows.Forms.TabControl()
        Me.ServiceParameters = New System.Windows.Forms.TabPage()
        Me.ServiceParametersGroup = New System.Windows.Forms.GroupBox()
        Me.DiscoveryEndsEntry = New System.Windows.Forms.DateTimePicker()
        Me.TLSEnabledCheck = New System.Windows.Forms.CheckBox()
        Me.DiscoveryEnabled = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TLSEnabledLabel = New System.Windows.Forms.Label()
        Me.DiscoveryEnabledLabel = New System.Windows.Forms.Label()
        Me.ServerCertLabel = New System.Windows.Forms.Label()
        Me.ServerCert = New System.Windows.Forms.ComboBox()
        Me.StartupModeLabel = New System.Windows.Forms.Label()
        Me.LoggingLevel = New System.Windows.Forms.ComboBox()
        Me.StartupMode = New System.Windows.Forms.ComboBox()
        Me.ProtocolsTab = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.SMTPProxyEntry = New System.Windows.Forms.TextBox()
        Me.Proxy = New System.Windows.Forms.RadioButton()
        Me.DNSLookup = New System.Windows.Forms.RadioButton()
        Me.POP3Group = New System.Windows.Forms.GroupBox()
        Me.POP3PortEntry = New System.Windows.Forms.TextBox()
        Me.POP3PortLabel = New System.Windows.Forms.Label()
        Me.AuthGroup = New System.Windows.Forms.GroupBox()
        Me.FailureCountEntry = New System.Windows.Forms.NumericUpDown()
        Me.QuarantinePeriodEntry = New System.Windows.Forms.TextBox()
        Me.FailurePeriodEntry = New System.Windows.Forms.TextBox()
        Me.BlacklistEPCheck = New System.Windows.Forms.CheckBox()
        Me.BlacklistLabel1 = New System.Windows.Forms.Label()
        Me.SMTPListenPortRemove = New System.Windows.Forms.Button()
        Me.SMTPListenPortAdd = New System.Windows.Forms.Button()
        Me.SMTPListenPortsList = New System.Windows.Forms.ListBox()
        Me.SMTPDomainEntry = New System.Windows.Forms.ComboBox()
        Me.SMTPPortEntry = New System.Windows.Forms.TextBox()
        Me.SMTPDomainLabel = New System.Windows.Forms.Label()
        Me.AuthRequiredCheck = New System.Windows.Forms.CheckBox()
        Me.AntiSPAMTab = New System.Windows.Forms.TabPage()
        Me.SPFCheckList = New System.Windows.Forms.ComboBox()
        Me.RetentionDurationEntry = New System.Windows.Forms.NumericUpDown()
        Me.ProperHELOCheckCheck = New System.Windows.Forms.CheckBox()
        Me.DNSBLGroup = New System.Windows.Forms.GroupBox()
        Me.BLDirect = New System.Windows.Forms.ComboBox()
        Me.BLSuffix = New System.Windows.Forms.TextBox()
        Me.BLName = New System.Windows.Forms.TextBox()
        Me.DeleteBL = New System.Windows.Forms.Button()
        Me.AddBL = New System.Windows.Forms.Button()
        Me.DNSBLList = New System.Windows.Forms.ListView()
        Me.DNSBLSuffix = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.DNSBLDirect = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.RetentionDurationLabel2 = New System.Windows.Forms.Label()
        Me.ProperHELOCheckLabel = New System.Windows.Forms.Label()
        Me.RetentionDurationLabel1 = New System.Windows.Forms.Label()
        Me.EnableSPFCheckLabel = New System.Windows.Forms.Label()
        Me.CountersSubTab = New System.Windows.Forms.TabPage()
        Me.ResetCountersButton = New System.Windows.Forms.Button()
        Me.StartupDate = New System.Windows.Forms.Label()
        Me.StartupDateLabel = New System.Windows.Forms.Label()
        Me.CopyButton = New System.Windows.Forms.Button()
        Me.RefreshCounters = New System.Windows.Forms.Button()
        Me.CounterList = New System.Windows.Forms.ListView()
        Me.CounterName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.CounterValue = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.SaveSettings = New System.Windows.Forms.Button()
        Me.RevertSettings = New System.Windows.Forms.Button()
        Me.ApplyButton = New System.Windows.Forms.Button()
        Me.AboutButton = New System.Windows.Forms.Button()
        Me.ThreadControl = New System.Windows.Forms.Button()
        Me.ApplicationLog = New System.Windows.Forms.TabPage()
        Me.LogAutoRefresh = New System.Windows.Forms.CheckBox()
        Me.LogRefresh_Button = New System.Windows.Forms.Button()
        Me.ClearLog = New System.Windows.Forms.Button()
        Me.Logs = New System.Windows.Forms.ListView()
        Me.EventIndex = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.EventDate = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.EventTime = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.EventType = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.EventMessage = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.QuarantineTab = New System.Windows.Forms.TabPage()
        Me.QuarantineAutoRefresh = New System.Windows.Forms.CheckBox()
        Me.RefreshQuarantineList = New System.Windows.Forms.Button()
        Me.QuarantineList = New System.Windows.Forms.ListView()
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader8 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader9 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader10 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusImage = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Timer = New System.Windows.Forms.Timer(Me.components)
        Me.ServiceController = New System.ServiceProcess.ServiceController()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        LogAutoRefreshLabel = New System.Windows.Forms.Label()
        LoggingLabel = New System.Windows.Forms.Label()
        AuthRequiredLabel = New System.Windows.Forms.Label()
        Dim SMTPListenPortsLabel As System.Windows.Forms.Label
        Dim UsernameHeader As System.Windows.Forms.ColumnHeader
        SMTPListenPortsLabel = New System.Windows.Forms.Label()
        UsernameHeader = New System.Windows.Forms.ColumnHeader()
        DomainHeader = New System.Windows.Forms.ColumnHeader()
        NameHeader = New System.Windows.Forms.ColumnHeader()
        Label6 = New System.Windows.Forms.Label()
        QuarantineAutoRefreshLabel = New System.Windows.Forms.Label()
        BlacklistLabel2 = New System.Windows.Forms.Label()
        BlacklistLabel3 = New System.Windows.Forms.Label()
        BlacklistLabel5 = New System.Windows.Forms.Label()
        BlacklistLabel4 = New System.Windows.Forms.Label()
        Me.MenuStrip.SuspendLayout()
        Me.MainTab.SuspendLayout()
        Me.MailBoxesTab.SuspendLayout()
        CType(Me.UsersSplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UsersSplitContainer.Panel1.SuspendLayout()
        Me.UsersSplitContainer.Panel2.SuspendLayout()
        Me.UsersSplitContainer.SuspendLayout()
        Me.BrowseUsers.SuspendLayout()
        Me.EditMenuStrip.SuspendLayout()
        Me.UserDetails.SuspendLayout()
        Me.SettingsTab.SuspendLayout()
        Me.SettingsSubTab.SuspendLayout()
        Me.ServiceParameters.SuspendLayout()
        Me.ServiceParametersGroup.SuspendLayout()
        Me.ProtocolsTab.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.POP3Group.SuspendLayout()
        Me.AuthGroup.SuspendLayout()
        CType(Me.FailureCountEntry, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.AntiSPAMTab.SuspendLayout()
        CType(Me.RetentionDurationEntry, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DNSBLGroup.SuspendLayout()
        Me.CountersSubTab.SuspendLayout()
        Me.ApplicationLog.SuspendLayout()
        Me.QuarantineTab.SuspendLayout()
        Me.StatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'LogAutoRefreshLabel
        '
        LogAutoRefreshLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        LogAutoRefreshLabel.AutoSize = True
        LogAutoRefreshLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        LogAutoRefreshLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        LogAutoRefreshLabel.Location = New System.Drawing.Point(8, 350)
        LogAutoRefreshLabel.Name = "LogAutoRefreshLabel"
        LogAutoRefreshLabel.Size = New System.Drawing.Size(111, 13)
        LogAutoRefreshLabel.TabIndex = 1
        LogAutoRefreshLabel.Text = "Enable Auto Refresh :"
        '
        'LoggingLabel
        '
        LoggingLabel.AutoSize = True
        LoggingLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        LoggingLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        LoggingLabel.Location = New System.Drawing.Point(120, 26)
        LoggingLabel.Name = "LoggingLabel"
        LoggingLabel.Size = New System.Drawing.Size(60, 13)
        LoggingLabel.TabIndex = 0
        LoggingLabel.Text = "Logging :"
        '
        'AuthRequiredLabel
        '
        AuthRequiredLabel.AutoSize = True
        AuthRequiredLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        AuthRequiredLabel.ForeColor = System.Drawing.Color.Black
        AuthRequiredLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        AuthRequiredLabel.Location = New System.Drawing.Point(18, 122)
        AuthRequiredLabel.Name = "AuthRequiredLabel"
        AuthRequiredLabel.Size = New System.Drawing.Size(147, 13)
        AuthRequiredLabel.TabIndex = 7
        AuthRequiredLabel.Text = "Authentication Enabled :"
        '
        'UsernameHeader
        '
        UsernameHeader.Text = "Username"
        UsernameHeader.Width = 206
        '
        'SMTPListenPortsLabel
        '
        SMTPListenPortsLabel.AutoSize = True
        SMTPListenPortsLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        SMTPListenPortsLabel.ForeColor = System.Drawing.Color.Black
        SMTPListenPortsLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        SMTPListenPortsLabel.Location = New System.Drawing.Point(45, 52)
        SMTPListenPortsLabel.Name = "SMTPListenPortsLabel"
        SMTPListenPortsLabel.Size = New System.Drawing.Size(120, 13)
        SMTPListenPortsLabel.TabIndex = 2
        SMTPListenPortsLabel.Text = "SMTP Listen Ports :"
        '
        'DomainHeader
        '
        DomainHeader.Text = "Domain Name"
        DomainHeader.Width = 206
        '
        'NameHeader
        '
        NameHeader.Text = "Name"
        NameHeader.Width = 207
        '
        'Label6
        '
        Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Label6.AutoSize = True
        Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Label6.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Label6.Location = New System.Drawing.Point(8, 350)
        Label6.Name = "Label6"
        Label6.Size = New System.Drawing.Size(111, 13)
        Label6.TabIndex = 1
        Label6.Text = "Enable Auto Refresh :"
        '
        'QuarantineAutoRefreshLabel
        '
        QuarantineAutoRefreshLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        QuarantineAutoRefreshLabel.AutoSize = True
        QuarantineAutoRefreshLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        QuarantineAutoRefreshLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        QuarantineAutoRefreshLabel.Location = New System.Drawing.Point(8, 350)
        QuarantineAutoRefreshLabel.Name = "QuarantineAutoRefreshLabel"
        QuarantineAutoRefreshLabel.Size = New System.Drawing.Size(111, 13)
        QuarantineAutoRefreshLabel.TabIndex = 6
        QuarantineAutoRefreshLabel.Text = "Enable Auto Refresh :"
        '
        'BlacklistLabel2
        '
        BlacklistLabel2.AutoSize = True
        BlacklistLabel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        BlacklistLabel2.ForeColor = System.Drawing.Color.Black
        BlacklistLabel2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        BlacklistLabel2.Location = New System.Drawing.Point(189, 146)
        BlacklistLabel2.Name = "BlacklistLabel2"
        BlacklistLabel2.Size = New System.Drawing.Size(19, 13)
        BlacklistLabel2.TabIndex = 11
        BlacklistLabel2.Text = "for"
        '
        'BlacklistLabel3
        '
        BlacklistLabel3.AutoSize = True
        BlacklistLabel3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        BlacklistLabel3.ForeColor = System.Drawing.Color.Black
        BlacklistLabel3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        BlacklistLabel3.Location = New System.Drawing.Point(253, 144)
        BlacklistLabel3.Name = "BlacklistLabel3"
        BlacklistLabel3.Size = New System.Drawing.Size(74, 13)
        BlacklistLabel3.TabIndex = 13
        BlacklistLabel3.Text = "seconds, after"
        '
        'BlacklistLabel5
        '
        BlacklistLabel5.AutoSize = True
        BlacklistLabel5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        BlacklistLabel5.ForeColor = System.Drawing.Color.Black
        BlacklistLabel5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        BlacklistLabel5.Location = New System.Drawing.Point(457, 146)
        BlacklistLabel5.Name = "BlacklistLabel5"
        BlacklistLabel5.Size = New System.Drawing.Size(47, 13)
        BlacklistLabel5.TabIndex = 17
        BlacklistLabel5.Text = "seconds"
        '
        'BlacklistLabel4
        '
        BlacklistLabel4.AutoSize = True
        BlacklistLabel4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        BlacklistLabel4.ForeColor = System.Drawing.Color.Black
        BlacklistLabel4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        BlacklistLabel4.Location = New System.Drawing.Point(370, 145)
        BlacklistLabel4.Name = "BlacklistLabel4"
        BlacklistLabel4.Size = New System.Drawing.Size(46, 13)
        BlacklistLabel4.TabIndex = 15
        BlacklistLabel4.Text = "failure in"
        '
        'MenuStrip
        '
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.HelpToolStripMenuItem, Me.HelpToolStripMenuItem1})
        Me.MenuStrip.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Padding = New System.Windows.Forms.Padding(1, 1, 0, 1)
        Me.MenuStrip.Size = New System.Drawing.Size(584, 21)
        Me.MenuStrip.TabIndex = 0
        Me.MenuStrip.Text = "MenuStrip"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenLogFileToolStripMenuItem, Me.ClearMailboxesToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 19)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'OpenLogFileToolStripMenuItem
        '
        Me.OpenLogFileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SMTPToolStripMenuItem, Me.POP3ToolStripMenuItem})
        Me.OpenLogFileToolStripMenuItem.Name = "OpenLogFileToolStripMenuItem"
        Me.OpenLogFileToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.OpenLogFileToolStripMenuItem.Text = "&Open Log File"
        '
        'SMTPToolStripMenuItem
        '
        Me.SMTPToolStripMenuItem.Name = "SMTPToolStripMenuItem"
        Me.SMTPToolStripMenuItem.Size = New System.Drawing.Size(105, 22)
        Me.SMTPToolStripMenuItem.Text = "SMTP"
        '
        'POP3ToolStripMenuItem
        '
        Me.POP3ToolStripMenuItem.Name = "POP3ToolStripMenuItem"
        Me.POP3ToolStripMenuItem.Size = New System.Drawing.Size(105, 22)
        Me.POP3ToolStripMenuItem.Text = "POP3"
        '
        'ClearMailboxesToolStripMenuItem
        '
        Me.ClearMailboxesToolStripMenuItem.Name = "ClearMailboxesToolStripMenuItem"
        Me.ClearMailboxesToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.ClearMailboxesToolStripMenuItem.Text = "&Clear Mailboxes"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Image = CType(resources.GetObject("ExitToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.ExitToolStripMenuItem.Text = "E&xit"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ServiceToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(56, 19)
        Me.HelpToolStripMenuItem.Text = "&Service"
        '
        'ServiceToolStripMenuItem
        '
        Me.ServiceToolStripMenuItem.Image = CType(resources.GetObject("ServiceToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ServiceToolStripMenuItem.Name = "ServiceToolStripMenuItem"
        Me.ServiceToolStripMenuItem.Size = New System.Drawing.Size(138, 22)
        Me.ServiceToolStripMenuItem.Text = "S&tart Service"
        '
        'HelpToolStripMenuItem1
        '
        Me.HelpToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem, Me.ManualToolStripMenuItem})
        Me.HelpToolStripMenuItem1.Name = "HelpToolStripMenuItem1"
        Me.HelpToolStripMenuItem1.Size = New System.Drawing.Size(44, 19)
        Me.HelpToolStripMenuItem1.Text = "&Help"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Image = CType(resources.GetObject("AboutToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(120, 22)
        Me.AboutToolStripMenuItem.Text = "&About"
        '
        'ManualToolStripMenuItem
        '
        Me.ManualToolStripMenuItem.Name = "ManualToolStripMenuItem"
        Me.ManualToolStripMenuItem.Size = New System.Drawing.Size(120, 22)
        Me.ManualToolStripMenuItem.Text = "&Help   F1"
        '
        'MainTab
        '
        Me.MainTab.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MainTab.Controls.Add(Me.MailBoxesTab)
        Me.MainTab.Controls.Add(Me.SettingsTab)
        Me.MainTab.Controls.Add(Me.ApplicationLog)
        Me.MainTab.Controls.Add(Me.QuarantineTab)
        Me.MainTab.Location = New System.Drawing.Point(4, 23)
        Me.MainTab.Name = "MainTab"
        Me.MainTab.SelectedIndex = 0
        Me.MainTab.Size = New System.Drawing.Size(577, 400)
        Me.MainTab.TabIndex = 1
        '
        'MailBoxesTab
        '
        Me.MailBoxesTab.BackColor = System.Drawing.SystemColors.Control
        Me.MailBoxesTab.Controls.Add(Me.UsersSplitContainer)
        Me.MailBoxesTab.Location = New System.Drawing.Point(4, 22)
        Me.MailBoxesTab.Name = "MailBoxesTab"
        Me.MailBoxesTab.Padding = New System.Windows.Forms.Padding(3)
        Me.MailBoxesTab.Size = New System.Drawing.Size(569, 374)
        Me.MailBoxesTab.TabIndex = 1
        Me.MailBoxesTab.Text = "Mailboxes"
        '
        'UsersSplitContainer
        '
        Me.UsersSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UsersSplitContainer.Location = New System.Drawing.Point(3, 3)
        Me.UsersSplitContainer.Name = "UsersSplitContainer"
        '
        'UsersSplitContainer.Panel1
        '
        Me.UsersSplitContainer.Panel1.Controls.Add(Me.BrowseUsers)
        Me.UsersSplitContainer.Panel1MinSize = 0
        '
        'UsersSplitContainer.Panel2
        '
        Me.UsersSplitContainer.Panel2.Controls.Add(Me.UserDetails)
        Me.UsersSplitContainer.Panel2MinSize = 0
        Me.UsersSplitContainer.Size = New System.Drawing.Size(563, 368)
        Me.UsersSplitContainer.SplitterDistance = 245
        Me.UsersSplitContainer.TabIndex = 3
        '
        'BrowseUsers
        '
        Me.BrowseUsers.BackColor = System.Drawing.SystemColors.Control
        Me.BrowseUsers.Controls.Add(Me.Domain_Delete)
        Me.BrowseUsers.Controls.Add(Me.Domain_Add)
        Me.BrowseUsers.Controls.Add(Me.DomainList)
        Me.BrowseUsers.Controls.Add(Me.EditDomainTxt)
        Me.BrowseUsers.Controls.Add(Me.User_Delete)
        Me.BrowseUsers.Controls.Add(Me.User_Add)
        Me.BrowseUsers.Controls.Add(Me.UserList)
        Me.BrowseUsers.Controls.Add(Me.EditUserTxt)
        Me.BrowseUsers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BrowseUsers.Location = New System.Drawing.Point(0, 0)
        Me.BrowseUsers.Name = "BrowseUsers"
        Me.BrowseUsers.Size = New System.Drawing.Size(245, 368)
        Me.BrowseUsers.TabIndex = 0
        Me.BrowseUsers.TabStop = False
        Me.BrowseUsers.Text = "Browse Mailboxes"
        '
        'Domain_Delete
        '
        Me.Domain_Delete.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Domain_Delete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Domain_Delete.ForeColor = System.Drawing.SystemColors.ButtonFace
        Me.Domain_Delete.Image = My.Resources.Resources.DeleteHS_Red
        Me.Domain_Delete.Location = New System.Drawing.Point(218, 150)
        Me.Domain_Delete.Name = "Domain_Delete"
        Me.Domain_Delete.Size = New System.Drawing.Size(21, 21)
        Me.Domain_Delete.TabIndex = 3
        Me.Domain_Delete.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip.SetToolTip(Me.Domain_Delete, "Remove domain")
        Me.Domain_Delete.UseVisualStyleBackColor = True
        '
        'Domain_Add
        '
        Me.Domain_Add.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Domain_Add.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Domain_Add.ForeColor = System.Drawing.SystemColors.ButtonFace
        Me.Domain_Add.Image = My.Resources.Resources.AddTableHS
        Me.Domain_Add.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Domain_Add.Location = New System.Drawing.Point(191, 150)
        Me.Domain_Add.Name = "Domain_Add"
        Me.Domain_Add.Size = New System.Drawing.Size(21, 21)
        Me.Domain_Add.TabIndex = 2
        Me.ToolTip.SetToolTip(Me.Domain_Add, "Add domain")
        Me.Domain_Add.UseVisualStyleBackColor = True
        '
        'DomainList
        '
        Me.DomainList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DomainList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {DomainHeader})
        Me.DomainList.FullRowSelect = True
        Me.DomainList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.DomainList.HideSelection = False
        Me.DomainList.Location = New System.Drawing.Point(7, 16)
        Me.DomainList.Name = "DomainList"
        Me.DomainList.Size = New System.Drawing.Size(232, 128)
        Me.DomainList.TabIndex = 0
        Me.DomainList.UseCompatibleStateImageBehavior = False
        Me.DomainList.View = System.Windows.Forms.View.Details
        '
        'EditDomainTxt
        '
        Me.EditDomainTxt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EditDomainTxt.ForeColor = System.Drawing.Color.Silver
        Me.EditDomainTxt.Location = New System.Drawing.Point(7, 150)
        Me.EditDomainTxt.Name = "EditDomainTxt"
        Me.EditDomainTxt.Size = New System.Drawing.Size(182, 20)
        Me.EditDomainTxt.TabIndex = 1
        Me.EditDomainTxt.Text = "Enter domain name"
        '
        'User_Delete
        '
        Me.User_Delete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.User_Delete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.User_Delete.ForeColor = System.Drawing.SystemColors.ButtonFace
        Me.User_Delete.Image = My.Resources.Resources.DeleteHS
        Me.User_Delete.Location = New System.Drawing.Point(218, 342)
        Me.User_Delete.Name = "User_Delete"
        Me.User_Delete.Size = New System.Drawing.Size(21, 21)
        Me.User_Delete.TabIndex = 7
        Me.User_Delete.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip.SetToolTip(Me.User_Delete, "Remove mailbox")
        Me.User_Delete.UseVisualStyleBackColor = True
        '
        'User_Add
        '
        Me.User_Add.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.User_Add.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.User_Add.ForeColor = System.Drawing.SystemColors.ButtonFace
        Me.User_Add.Image = My.Resources.Resources.AddTableHS
        Me.User_Add.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.User_Add.Location = New System.Drawing.Point(191, 342)
        Me.User_Add.Name = "User_Add"
        Me.User_Add.Size = New System.Drawing.Size(21, 21)
        Me.User_Add.TabIndex = 6
        Me.User_Add.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip.SetToolTip(Me.User_Add, "Add mailbox")
        Me.User_Add.UseVisualStyleBackColor = True
        '
        'UserList
        '
        Me.UserList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UserList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {UsernameHeader})
        Me.UserList.ContextMenuStrip = Me.EditMenuStrip
        Me.UserList.FullRowSelect = True
        Me.UserList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.UserList.HideSelection = False
        Me.UserList.Location = New System.Drawing.Point(7, 176)
        Me.UserList.Name = "UserList"
        Me.UserList.Size = New System.Drawing.Size(232, 160)
        Me.UserList.TabIndex = 4
        Me.UserList.UseCompatibleStateImageBehavior = False
        Me.UserList.View = System.Windows.Forms.View.Details
        '
        'EditMenuStrip
        '
        Me.EditMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyToolStripMenuItem, Me.PasteToolStripMenuItem, Me.DeleteToolStripMenuItem})
        Me.EditMenuStrip.Name = "EditMenuStrip"
        Me.EditMenuStrip.Size = New System.Drawing.Size(108, 70)
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Image = CType(resources.GetObject("CopyToolStripMenuItem.Image"), System.Drawing.Image)
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.CopyToolStripMenuItem.Text = "Copy"
        '
        'PasteToolStripMenuItem
        '
        Me.PasteToolStripMenuItem.Enabled = False
        Me.PasteToolStripMenuItem.Image = CType(resources.GetObject("PasteToolStripMenuItem.Image"), System.Drawing.Image)
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        Me.PasteToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.PasteToolStripMenuItem.Text = "Paste"
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Image = CType(resources.GetObject("DeleteToolStripMenuItem.Image"), System.Drawing.Image)
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'EditUserTxt
        '
        Me.EditUserTxt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.EditUserTxt.ForeColor = System.Drawing.Color.Silver
        Me.EditUserTxt.Location = New System.Drawing.Point(7, 342)
        Me.EditUserTxt.Name = "EditUserTxt"
        Me.EditUserTxt.Size = New System.Drawing.Size(182, 20)
        Me.EditUserTxt.TabIndex = 5
        Me.EditUserTxt.Text = "Enter username"
        '
        'UserDetails
        '
        Me.UserDetails.BackColor = System.Drawing.SystemColors.Control
        Me.UserDetails.Controls.Add(Me.MailboxGrid)
        Me.UserDetails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserDetails.Location = New System.Drawing.Point(0, 0)
        Me.UserDetails.Name = "UserDetails"
        Me.UserDetails.Size = New System.Drawing.Size(314, 368)
        Me.UserDetails.TabIndex = 0
        Me.UserDetails.TabStop = False
        Me.UserDetails.Text = "No mailbox selected"
        '
        'MailboxGrid
        '
        Me.MailboxGrid.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MailboxGrid.Location = New System.Drawing.Point(6, 16)
        Me.MailboxGrid.Name = "MailboxGrid"
        Me.MailboxGrid.PropertySort = System.Windows.Forms.PropertySort.NoSort
        Me.MailboxGrid.Size = New System.Drawing.Size(302, 346)
        Me.MailboxGrid.TabIndex = 0
        Me.MailboxGrid.ToolbarVisible = False
        '
        'SettingsTab
        '
        Me.SettingsTab.BackColor = System.Drawing.SystemColors.Control
        Me.SettingsTab.Controls.Add(Me.SettingsSubTab)
        Me.SettingsTab.Controls.Add(Me.SaveSettings)
        Me.SettingsTab.Controls.Add(Me.RevertSettings)
        Me.SettingsTab.Controls.Add(Me.ApplyButton)
        Me.SettingsTab.Controls.Add(Me.AboutButton)
        Me.SettingsTab.Controls.Add(Me.ThreadControl)
        Me.SettingsTab.Location = New System.Drawing.Point(4, 22)
        Me.SettingsTab.Name = "SettingsTab"
        Me.SettingsTab.Padding = New System.Windows.Forms.Padding(3)
        Me.SettingsTab.Size = New System.Drawing.Size(569, 374)
        Me.SettingsTab.TabIndex = 2
        Me.SettingsTab.Text = "Settings"
        '
        'SettingsSubTab
        '
        Me.SettingsSubTab.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SettingsSubTab.Appearance = System.Windows.Forms.TabAppearance.FlatButtons
        Me.SettingsSubTab.Controls.Add(Me.ServiceParameters)
        Me.SettingsSubTab.Controls.Add(Me.ProtocolsTab)
        Me.SettingsSubTab.Controls.Add(Me.AntiSPAMTab)
        Me.SettingsSubTab.Controls.Add(Me.CountersSubTab)
        Me.SettingsSubTab.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.SettingsSubTab.Location = New System.Drawing.Point(6, 6)
        Me.SettingsSubTab.Name = "SettingsSubTab"
        Me.SettingsSubTab.SelectedIndex = 0
        Me.SettingsSubTab.Size = New System.Drawing.Size(560, 335)
        Me.SettingsSubTab.TabIndex = 0
        '
        'ServiceParameters
        '
        Me.ServiceParameters.Controls.Add(Me.ServiceParametersGroup)
        Me.ServiceParameters.Location = New System.Drawing.Point(4, 25)
        Me.ServiceParameters.Name = "ServiceParameters"
        Me.ServiceParameters.Padding = New System.Windows.Forms.Padding(3)
        Me.ServiceParameters.Size = New System.Drawing.Size(552, 306)
        Me.ServiceParameters.TabIndex = 0
        Me.ServiceParameters.Text = "Service Parameters"
        Me.ServiceParameters.UseVisualStyleBackColor = True
        '
        'ServiceParametersGroup
        '
        Me.ServiceParametersGroup.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ServiceParametersGroup.Controls.Add(Me.DiscoveryEndsEntry)
        Me.ServiceParametersGroup.Controls.Add(Me.TLSEnabledCheck)
        Me.ServiceParametersGroup.Controls.Add(Me.DiscoveryEnabled)
        Me.ServiceParametersGroup.Controls.Add(Me.Label2)
        Me.ServiceParametersGroup.Controls.Add(Me.TLSEnabledLabel)
        Me.ServiceParametersGroup.Controls.Add(Me.DiscoveryEnabledLabel)
        Me.ServiceParametersGroup.Controls.Add(Me.ServerCertLabel)
        Me.ServiceParametersGroup.Controls.Add(Me.ServerCert)
        Me.ServiceParametersGroup.Controls.Add(Me.StartupModeLabel)
        Me.ServiceParametersGroup.Controls.Add(LoggingLabel)
        Me.ServiceParametersGroup.Controls.Add(Me.LoggingLevel)
        Me.ServiceParametersGroup.Controls.Add(Me.StartupMode)
        Me.ServiceParametersGroup.Location = New System.Drawing.Point(6, 6)
        Me.ServiceParametersGroup.Name = "ServiceParametersGroup"
        Me.ServiceParametersGroup.Size = New System.Drawing.Size(540, 294)
        Me.ServiceParametersGroup.TabIndex = 1
        Me.ServiceParametersGroup.TabStop = False
        Me.ServiceParametersGroup.Text = "Service Parameters"
        '
        'DiscoveryEndsEntry
        '
        Me.DiscoveryEndsEntry.CustomFormat = "dd.MMM.yyyy HH:mm"
        Me.DiscoveryEndsEntry.Enabled = False
        Me.DiscoveryEndsEntry.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DiscoveryEndsEntry.Location = New System.Drawing.Point(186, 140)
        Me.DiscoveryEndsEntry.Name = "DiscoveryEndsEntry"
        Me.DiscoveryEndsEntry.RightToLeftLayout = True
        Me.DiscoveryEndsEntry.ShowUpDown = True
        Me.DiscoveryEndsEntry.Size = New System.Drawing.Size(132, 20)
        Me.DiscoveryEndsEntry.TabIndex = 10
        '
        'TLSEnabledCheck
        '
        Me.TLSEnabledCheck.AutoSize = True
        Me.TLSEnabledCheck.Location = New System.Drawing.Point(185, 76)
        Me.TLSEnabledCheck.Name = "TLSEnabledCheck"
        Me.TLSEnabledCheck.Size = New System.Drawing.Size(15, 14)
        Me.TLSEnabledCheck.TabIndex = 5
        Me.TLSEnabledCheck.UseVisualStyleBackColor = True
        '
        'DiscoveryEnabled
        '
        Me.DiscoveryEnabled.AutoSize = True
        Me.DiscoveryEnabled.Location = New System.Drawing.Point(186, 121)
        Me.DiscoveryEnabled.Name = "DiscoveryEnabled"
        Me.DiscoveryEnabled.Size = New System.Drawing.Size(15, 14)
        Me.DiscoveryEnabled.TabIndex = 7
        Me.DiscoveryEnabled.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Label2.Location = New System.Drawing.Point(73, 144)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(107, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Discovery Ends  :"
        '
        'TLSEnabledLabel
        '
        Me.TLSEnabledLabel.AutoSize = True
        Me.TLSEnabledLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.TLSEnabledLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TLSEnabledLabel.Location = New System.Drawing.Point(92, 75)
        Me.TLSEnabledLabel.Name = "TLSEnabledLabel"
        Me.TLSEnabledLabel.Size = New System.Drawing.Size(88, 13)
        Me.TLSEnabledLabel.TabIndex = 4
        Me.TLSEnabledLabel.Text = "TLS Enabled :"
        '
        'DiscoveryEnabledLabel
        '
        Me.DiscoveryEnabledLabel.AutoSize = True
        Me.DiscoveryEnabledLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.DiscoveryEnabledLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.DiscoveryEnabledLabel.Location = New System.Drawing.Point(55, 121)
        Me.DiscoveryEnabledLabel.Name = "DiscoveryEnabledLabel"
        Me.DiscoveryEnabledLabel.Size = New System.Drawing.Size(125, 13)
        Me.DiscoveryEnabledLabel.TabIndex = 8
        Me.DiscoveryEnabledLabel.Text = "Discovery Enabled  :"
        '
        'ServerCertLabel
        '
        Me.ServerCertLabel.AutoSize = True
        Me.ServerCertLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ServerCertLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ServerCertLabel.Location = New System.Drawing.Point(66, 97)
        Me.ServerCertLabel.Name = "ServerCertLabel"
        Me.ServerCertLabel.Size = New System.Drawing.Size(114, 13)
        Me.ServerCertLabel.TabIndex = 6
        Me.ServerCertLabel.Text = "Server Certificate :"
        '
        'ServerCert
        '
        Me.ServerCert.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ServerCert.Enabled = False
        Me.ServerCert.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.ServerCert.FormattingEnabled = True
        Me.ServerCert.Location = New System.Drawing.Point(186, 94)
        Me.ServerCert.Name = "ServerCert"
        Me.ServerCert.Size = New System.Drawing.Size(133, 21)
        Me.ServerCert.TabIndex = 7
        '
        'StartupModeLabel
        '
        Me.StartupModeLabel.AutoSize = True
        Me.StartupModeLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.StartupModeLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.StartupModeLabel.Location = New System.Drawing.Point(89, 53)
        Me.StartupModeLabel.Name = "StartupModeLabel"
        Me.StartupModeLabel.Size = New System.Drawing.Size(91, 13)
        Me.StartupModeLabel.TabIndex = 2
        Me.StartupModeLabel.Text = "Startup Mode :"
        '
        'LoggingLevel
        '
        Me.LoggingLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.LoggingLevel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.LoggingLevel.FormattingEnabled = True
        Me.LoggingLevel.Items.AddRange(New Object() {"None", "Errors", "Sessions", "Debug"})
        Me.LoggingLevel.Location = New System.Drawing.Point(186, 23)
        Me.LoggingLevel.Name = "LoggingLevel"
        Me.LoggingLevel.Size = New System.Drawing.Size(133, 21)
        Me.LoggingLevel.TabIndex = 1
        '
        'StartupMode
        '
        Me.StartupMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StartupMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.StartupMode.FormattingEnabled = True
        Me.StartupMode.Items.AddRange(New Object() {"Automatic", "Manual", "Disabled"})
        Me.StartupMode.Location = New System.Drawing.Point(186, 50)
        Me.StartupMode.Name = "StartupMode"
        Me.StartupMode.Size = New System.Drawing.Size(133, 21)
        Me.StartupMode.TabIndex = 3
        '
        'ProtocolsTab
        '
        Me.ProtocolsTab.Controls.Add(Me.GroupBox1)
        Me.ProtocolsTab.Controls.Add(Me.POP3Group)
        Me.ProtocolsTab.Controls.Add(Me.AuthGroup)
        Me.ProtocolsTab.Location = New System.Drawing.Point(4, 25)
        Me.ProtocolsTab.Name = "ProtocolsTab"
        Me.ProtocolsTab.Padding = New System.Windows.Forms.Padding(3)
        Me.ProtocolsTab.Size = New System.Drawing.Size(552, 306)
        Me.ProtocolsTab.TabIndex = 2
        Me.ProtocolsTab.Text = "Protocols"
        Me.ProtocolsTab.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.SMTPProxyEntry)
        Me.GroupBox1.Controls.Add(Me.Proxy)
        Me.GroupBox1.Controls.Add(Me.DNSLookup)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 232)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(540, 68)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "SMTP Delivery"
        '
        'SMTPProxyEntry
        '
        Me.SMTPProxyEntry.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.SMTPProxyEntry.Location = New System.Drawing.Point(120, 42)
        Me.SMTPProxyEntry.Name = "SMTPProxyEntry"
        Me.SMTPProxyEntry.Size = New System.Drawing.Size(122, 20)
        Me.SMTPProxyEntry.TabIndex = 3
        '
        'Proxy
        '
        Me.Proxy.AutoSize = True
        Me.Proxy.Location = New System.Drawing.Point(39, 43)
        Me.Proxy.Name = "Proxy"
        Me.Proxy.Size = New System.Drawing.Size(51, 17)
        Me.Proxy.TabIndex = 0
        Me.Proxy.TabStop = True
        Me.Proxy.Text = "Proxy"
        Me.Proxy.UseVisualStyleBackColor = True
        '
        'DNSLookup
        '
        Me.DNSLookup.AutoSize = True
        Me.DNSLookup.Location = New System.Drawing.Point(39, 20)
        Me.DNSLookup.Name = "DNSLookup"
        Me.DNSLookup.Size = New System.Drawing.Size(87, 17)
        Me.DNSLookup.TabIndex = 0
        Me.DNSLookup.TabStop = True
        Me.DNSLookup.Text = "DNS Lookup"
        Me.DNSLookup.UseVisualStyleBackColor = True
        '
        'POP3Group
        '
        Me.POP3Group.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.POP3Group.Controls.Add(Me.POP3PortEntry)
        Me.POP3Group.Controls.Add(Me.POP3PortLabel)
        Me.POP3Group.Location = New System.Drawing.Point(6, 6)
        Me.POP3Group.Name = "POP3Group"
        Me.POP3Group.Size = New System.Drawing.Size(540, 41)
        Me.POP3Group.TabIndex = 0
        Me.POP3Group.TabStop = False
        Me.POP3Group.Text = "POP3 Settings"
        '
        'POP3PortEntry
        '
        Me.POP3PortEntry.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.POP3PortEntry.Location = New System.Drawing.Point(171, 13)
        Me.POP3PortEntry.Name = "POP3PortEntry"
        Me.POP3PortEntry.Size = New System.Drawing.Size(61, 20)
        Me.POP3PortEntry.TabIndex = 1
        '
        'POP3PortLabel
        '
        Me.POP3PortLabel.AutoSize = True
        Me.POP3PortLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.POP3PortLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.POP3PortLabel.Location = New System.Drawing.Point(91, 16)
        Me.POP3PortLabel.Name = "POP3PortLabel"
        Me.POP3PortLabel.Size = New System.Drawing.Size(74, 13)
        Me.POP3PortLabel.TabIndex = 0
        Me.POP3PortLabel.Text = "POP3 Port :"
        '
        'AuthGroup
        '
        Me.AuthGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AuthGroup.Controls.Add(Me.FailureCountEntry)
        Me.AuthGroup.Controls.Add(BlacklistLabel2)
        Me.AuthGroup.Controls.Add(Me.QuarantinePeriodEntry)
        Me.AuthGroup.Controls.Add(BlacklistLabel3)
        Me.AuthGroup.Controls.Add(BlacklistLabel5)
        Me.AuthGroup.Controls.Add(BlacklistLabel4)
        Me.AuthGroup.Controls.Add(Me.FailurePeriodEntry)
        Me.AuthGroup.Controls.Add(Me.BlacklistEPCheck)
        Me.AuthGroup.Controls.Add(Me.BlacklistLabel1)
        Me.AuthGroup.Controls.Add(Me.SMTPListenPortRemove)
        Me.AuthGroup.Controls.Add(Me.SMTPListenPortAdd)
        Me.AuthGroup.Controls.Add(Me.SMTPListenPortsList)
        Me.AuthGroup.Controls.Add(Me.SMTPDomainEntry)
        Me.AuthGroup.Controls.Add(Me.SMTPPortEntry)
        Me.AuthGroup.Controls.Add(Me.SMTPDomainLabel)
        Me.AuthGroup.Controls.Add(SMTPListenPortsLabel)
        Me.AuthGroup.Controls.Add(AuthRequiredLabel)
        Me.AuthGroup.Controls.Add(Me.AuthRequiredCheck)
        Me.AuthGroup.Location = New System.Drawing.Point(6, 53)
        Me.AuthGroup.Name = "AuthGroup"
        Me.AuthGroup.Size = New System.Drawing.Size(540, 173)
        Me.AuthGroup.TabIndex = 1
        Me.AuthGroup.TabStop = False
        Me.AuthGroup.Text = "SMTP Settings"
        '
        'FailureCountEntry
        '
        Me.FailureCountEntry.Enabled = False
        Me.FailureCountEntry.Location = New System.Drawing.Point(329, 142)
        Me.FailureCountEntry.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.FailureCountEntry.Name = "FailureCountEntry"
        Me.FailureCountEntry.Size = New System.Drawing.Size(39, 20)
        Me.FailureCountEntry.TabIndex = 14
        Me.FailureCountEntry.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'QuarantinePeriodEntry
        '
        Me.QuarantinePeriodEntry.Enabled = False
        Me.QuarantinePeriodEntry.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.QuarantinePeriodEntry.Location = New System.Drawing.Point(211, 141)
        Me.QuarantinePeriodEntry.Name = "QuarantinePeriodEntry"
        Me.QuarantinePeriodEntry.Size = New System.Drawing.Size(37, 20)
        Me.QuarantinePeriodEntry.TabIndex = 12
        Me.QuarantinePeriodEntry.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'FailurePeriodEntry
        '
        Me.FailurePeriodEntry.Enabled = False
        Me.FailurePeriodEntry.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.FailurePeriodEntry.Location = New System.Drawing.Point(418, 141)
        Me.FailurePeriodEntry.Name = "FailurePeriodEntry"
        Me.FailurePeriodEntry.Size = New System.Drawing.Size(33, 20)
        Me.FailurePeriodEntry.TabIndex = 16
        Me.FailurePeriodEntry.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BlacklistEPCheck
        '
        Me.BlacklistEPCheck.AutoSize = True
        Me.BlacklistEPCheck.Enabled = False
        Me.BlacklistEPCheck.Location = New System.Drawing.Point(171, 145)
        Me.BlacklistEPCheck.Name = "BlacklistEPCheck"
        Me.BlacklistEPCheck.Size = New System.Drawing.Size(15, 14)
        Me.BlacklistEPCheck.TabIndex = 10
        Me.BlacklistEPCheck.UseVisualStyleBackColor = True
        '
        'BlacklistLabel1
        '
        Me.BlacklistLabel1.AutoSize = True
        Me.BlacklistLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.BlacklistLabel1.ForeColor = System.Drawing.Color.Black
        Me.BlacklistLabel1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.BlacklistLabel1.Location = New System.Drawing.Point(26, 145)
        Me.BlacklistLabel1.Name = "BlacklistLabel1"
        Me.BlacklistLabel1.Size = New System.Drawing.Size(139, 13)
        Me.BlacklistLabel1.TabIndex = 9
        Me.BlacklistLabel1.Text = "Blacklist IP Endpoints :"
        '
        'SMTPListenPortRemove
        '
        Me.SMTPListenPortRemove.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.SMTPListenPortRemove.ForeColor = System.Drawing.SystemColors.ButtonFace
        Me.SMTPListenPortRemove.Image = My.Resources.Resources.DeleteHS_Red
        Me.SMTPListenPortRemove.Location = New System.Drawing.Point(281, 47)
        Me.SMTPListenPortRemove.Name = "SMTPListenPortRemove"
        Me.SMTPListenPortRemove.Size = New System.Drawing.Size(21, 21)
        Me.SMTPListenPortRemove.TabIndex = 5
        Me.SMTPListenPortRemove.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.SMTPListenPortRemove.UseVisualStyleBackColor = True
        '
        'SMTPListenPortAdd
        '
        Me.SMTPListenPortAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.SMTPListenPortAdd.ForeColor = System.Drawing.SystemColors.ButtonFace
        Me.SMTPListenPortAdd.Image = My.Resources.Resources.AddTableHS
        Me.SMTPListenPortAdd.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.SMTPListenPortAdd.Location = New System.Drawing.Point(254, 47)
        Me.SMTPListenPortAdd.Name = "SMTPListenPortAdd"
        Me.SMTPListenPortAdd.Size = New System.Drawing.Size(21, 21)
        Me.SMTPListenPortAdd.TabIndex = 4
        Me.SMTPListenPortAdd.UseVisualStyleBackColor = True
        '
        'SMTPListenPortsList
        '
        Me.SMTPListenPortsList.FormattingEnabled = True
        Me.SMTPListenPortsList.Location = New System.Drawing.Point(171, 73)
        Me.SMTPListenPortsList.Name = "SMTPListenPortsList"
        Me.SMTPListenPortsList.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.SMTPListenPortsList.Size = New System.Drawing.Size(131, 43)
        Me.SMTPListenPortsList.TabIndex = 6
        '
        'SMTPDomainEntry
        '
        Me.SMTPDomainEntry.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SMTPDomainEntry.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.SMTPDomainEntry.FormattingEnabled = True
        Me.SMTPDomainEntry.Location = New System.Drawing.Point(171, 22)
        Me.SMTPDomainEntry.Name = "SMTPDomainEntry"
        Me.SMTPDomainEntry.Size = New System.Drawing.Size(131, 21)
        Me.SMTPDomainEntry.TabIndex = 1
        '
        'SMTPPortEntry
        '
        Me.SMTPPortEntry.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.SMTPPortEntry.Location = New System.Drawing.Point(171, 48)
        Me.SMTPPortEntry.Name = "SMTPPortEntry"
        Me.SMTPPortEntry.Size = New System.Drawing.Size(77, 20)
        Me.SMTPPortEntry.TabIndex = 3
        Me.SMTPPortEntry.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SMTPDomainLabel
        '
        Me.SMTPDomainLabel.AutoSize = True
        Me.SMTPDomainLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.SMTPDomainLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.SMTPDomainLabel.Location = New System.Drawing.Point(25, 25)
        Me.SMTPDomainLabel.Name = "SMTPDomainLabel"
        Me.SMTPDomainLabel.Size = New System.Drawing.Size(140, 13)
        Me.SMTPDomainLabel.TabIndex = 0
        Me.SMTPDomainLabel.Text = "Primary SMTP Domain :"
        '
        'AuthRequiredCheck
        '
        Me.AuthRequiredCheck.AutoSize = True
        Me.AuthRequiredCheck.Location = New System.Drawing.Point(171, 123)
        Me.AuthRequiredCheck.Name = "AuthRequiredCheck"
        Me.AuthRequiredCheck.Size = New System.Drawing.Size(15, 14)
        Me.AuthRequiredCheck.TabIndex = 8
        Me.AuthRequiredCheck.UseVisualStyleBackColor = True
        '
        'AntiSPAMTab
        '
        Me.AntiSPAMTab.Controls.Add(Me.SPFCheckList)
        Me.AntiSPAMTab.Controls.Add(Me.RetentionDurationEntry)
        Me.AntiSPAMTab.Controls.Add(Me.ProperHELOCheckCheck)
        Me.AntiSPAMTab.Controls.Add(Me.DNSBLGroup)
        Me.AntiSPAMTab.Controls.Add(Me.RetentionDurationLabel2)
        Me.AntiSPAMTab.Controls.Add(Me.ProperHELOCheckLabel)
        Me.AntiSPAMTab.Controls.Add(Me.RetentionDurationLabel1)
        Me.AntiSPAMTab.Controls.Add(Me.EnableSPFCheckLabel)
        Me.AntiSPAMTab.Location = New System.Drawing.Point(4, 25)
        Me.AntiSPAMTab.Name = "AntiSPAMTab"
        Me.AntiSPAMTab.Padding = New System.Windows.Forms.Padding(3)
        Me.AntiSPAMTab.Size = New System.Drawing.Size(552, 306)
        Me.AntiSPAMTab.TabIndex = 3
        Me.AntiSPAMTab.Text = "Anti-SPAM"
        Me.AntiSPAMTab.UseVisualStyleBackColor = True
        '
        'SPFCheckList
        '
        Me.SPFCheckList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SPFCheckList.FormattingEnabled = True
        Me.SPFCheckList.Items.AddRange(New Object() {"None", "Normal", "Aggressive"})
        Me.SPFCheckList.Location = New System.Drawing.Point(153, 11)
        Me.SPFCheckList.Name = "SPFCheckList"
        Me.SPFCheckList.Size = New System.Drawing.Size(93, 21)
        Me.SPFCheckList.TabIndex = 1
        '
        'RetentionDurationEntry
        '
        Me.RetentionDurationEntry.Location = New System.Drawing.Point(153, 36)
        Me.RetentionDurationEntry.Maximum = New Decimal(New Integer() {4320, 0, 0, 0})
        Me.RetentionDurationEntry.Name = "RetentionDurationEntry"
        Me.RetentionDurationEntry.ReadOnly = True
        Me.RetentionDurationEntry.Size = New System.Drawing.Size(45, 20)
        Me.RetentionDurationEntry.TabIndex = 3
        Me.RetentionDurationEntry.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ProperHELOCheckCheck
        '
        Me.ProperHELOCheckCheck.AutoSize = True
        Me.ProperHELOCheckCheck.Location = New System.Drawing.Point(441, 15)
        Me.ProperHELOCheckCheck.Name = "ProperHELOCheckCheck"
        Me.ProperHELOCheckCheck.Size = New System.Drawing.Size(15, 14)
        Me.ProperHELOCheckCheck.TabIndex = 6
        Me.ProperHELOCheckCheck.UseVisualStyleBackColor = True
        '
        'DNSBLGroup
        '
        Me.DNSBLGroup.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DNSBLGroup.Controls.Add(Me.BLDirect)
        Me.DNSBLGroup.Controls.Add(Me.BLSuffix)
        Me.DNSBLGroup.Controls.Add(Me.BLName)
        Me.DNSBLGroup.Controls.Add(Me.DeleteBL)
        Me.DNSBLGroup.Controls.Add(Me.AddBL)
        Me.DNSBLGroup.Controls.Add(Me.DNSBLList)
        Me.DNSBLGroup.Location = New System.Drawing.Point(0, 62)
        Me.DNSBLGroup.Name = "DNSBLGroup"
        Me.DNSBLGroup.Size = New System.Drawing.Size(552, 244)
        Me.DNSBLGroup.TabIndex = 7
        Me.DNSBLGroup.TabStop = False
        Me.DNSBLGroup.Text = "DNS Black Lists"
        '
        'BLDirect
        '
        Me.BLDirect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BLDirect.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BLDirect.FormattingEnabled = True
        Me.BLDirect.Items.AddRange(New Object() {"Yes", "No"})
        Me.BLDirect.Location = New System.Drawing.Point(333, 215)
        Me.BLDirect.Name = "BLDirect"
        Me.BLDirect.Size = New System.Drawing.Size(40, 21)
        Me.BLDirect.TabIndex = 3
        '
        'BLSuffix
        '
        Me.BLSuffix.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BLSuffix.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.BLSuffix.ForeColor = System.Drawing.Color.Silver
        Me.BLSuffix.Location = New System.Drawing.Point(195, 215)
        Me.BLSuffix.Name = "BLSuffix"
        Me.BLSuffix.Size = New System.Drawing.Size(132, 20)
        Me.BLSuffix.TabIndex = 2
        Me.BLSuffix.Text = "Enter DNS suffix"
        '
        'BLName
        '
        Me.BLName.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BLName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.BLName.ForeColor = System.Drawing.Color.Silver
        Me.BLName.Location = New System.Drawing.Point(6, 215)
        Me.BLName.Name = "BLName"
        Me.BLName.Size = New System.Drawing.Size(183, 20)
        Me.BLName.TabIndex = 1
        Me.BLName.Text = "Enter black list name"
        '
        'DeleteBL
        '
        Me.DeleteBL.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DeleteBL.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.DeleteBL.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.DeleteBL.ForeColor = System.Drawing.Color.Red
        Me.DeleteBL.Image = My.Resources.Resources.DeleteHS_Red
        Me.DeleteBL.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.DeleteBL.Location = New System.Drawing.Point(476, 215)
        Me.DeleteBL.Name = "DeleteBL"
        Me.DeleteBL.Size = New System.Drawing.Size(70, 23)
        Me.DeleteBL.TabIndex = 5
        Me.DeleteBL.Text = "Remove"
        Me.DeleteBL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.DeleteBL.UseVisualStyleBackColor = True
        '
        'AddBL
        '
        Me.AddBL.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AddBL.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.AddBL.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.AddBL.Image = My.Resources.Resources.EditCodeHS
        Me.AddBL.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.AddBL.Location = New System.Drawing.Point(379, 215)
        Me.AddBL.Name = "AddBL"
        Me.AddBL.Size = New System.Drawing.Size(91, 23)
        Me.AddBL.TabIndex = 4
        Me.AddBL.Text = "Add/Update"
        Me.AddBL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.AddBL.UseVisualStyleBackColor = True
        '
        'DNSBLList
        '
        Me.DNSBLList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DNSBLList.CheckBoxes = True
        Me.DNSBLList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {NameHeader, Me.DNSBLSuffix, Me.DNSBLDirect})
        Me.DNSBLList.FullRowSelect = True
        Me.DNSBLList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.DNSBLList.HideSelection = False
        Me.DNSBLList.Location = New System.Drawing.Point(6, 19)
        Me.DNSBLList.Name = "DNSBLList"
        Me.DNSBLList.Size = New System.Drawing.Size(540, 190)
        Me.DNSBLList.TabIndex = 0
        Me.DNSBLList.UseCompatibleStateImageBehavior = False
        Me.DNSBLList.View = System.Windows.Forms.View.Details
        '
        'DNSBLSuffix
        '
        Me.DNSBLSuffix.Text = "DNS Suffix"
        Me.DNSBLSuffix.Width = 154
        '
        'DNSBLDirect
        '
        Me.DNSBLDirect.Text = "Direct"
        '
        'RetentionDurationLabel2
        '
        Me.RetentionDurationLabel2.AutoSize = True
        Me.RetentionDurationLabel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.RetentionDurationLabel2.ForeColor = System.Drawing.Color.Black
        Me.RetentionDurationLabel2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.RetentionDurationLabel2.Location = New System.Drawing.Point(203, 39)
        Me.RetentionDurationLabel2.Name = "RetentionDurationLabel2"
        Me.RetentionDurationLabel2.Size = New System.Drawing.Size(43, 13)
        Me.RetentionDurationLabel2.TabIndex = 4
        Me.RetentionDurationLabel2.Text = "minutes"
        '
        'ProperHELOCheckLabel
        '
        Me.ProperHELOCheckLabel.AutoSize = True
        Me.ProperHELOCheckLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.ProperHELOCheckLabel.ForeColor = System.Drawing.Color.Black
        Me.ProperHELOCheckLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ProperHELOCheckLabel.Location = New System.Drawing.Point(259, 15)
        Me.ProperHELOCheckLabel.Name = "ProperHELOCheckLabel"
        Me.ProperHELOCheckLabel.Size = New System.Drawing.Size(176, 13)
        Me.ProperHELOCheckLabel.TabIndex = 5
        Me.ProperHELOCheckLabel.Text = "Enforce Proper HELO/EHLO :"
        '
        'RetentionDurationLabel1
        '
        Me.RetentionDurationLabel1.AutoSize = True
        Me.RetentionDurationLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.RetentionDurationLabel1.ForeColor = System.Drawing.Color.Black
        Me.RetentionDurationLabel1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.RetentionDurationLabel1.Location = New System.Drawing.Point(25, 39)
        Me.RetentionDurationLabel1.Name = "RetentionDurationLabel1"
        Me.RetentionDurationLabel1.Size = New System.Drawing.Size(122, 13)
        Me.RetentionDurationLabel1.TabIndex = 2
        Me.RetentionDurationLabel1.Text = "Retention Duration :"
        '
        'EnableSPFCheckLabel
        '
        Me.EnableSPFCheckLabel.AutoSize = True
        Me.EnableSPFCheckLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.EnableSPFCheckLabel.ForeColor = System.Drawing.Color.Black
        Me.EnableSPFCheckLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.EnableSPFCheckLabel.Location = New System.Drawing.Point(69, 16)
        Me.EnableSPFCheckLabel.Name = "EnableSPFCheckLabel"
        Me.EnableSPFCheckLabel.Size = New System.Drawing.Size(78, 13)
        Me.EnableSPFCheckLabel.TabIndex = 0
        Me.EnableSPFCheckLabel.Text = "SPF Check :"
        '
        'CountersSubTab
        '
        Me.CountersSubTab.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.CountersSubTab.Controls.Add(Me.ResetCountersButton)
        Me.CountersSubTab.Controls.Add(Me.StartupDate)
        Me.CountersSubTab.Controls.Add(Me.StartupDateLabel)
        Me.CountersSubTab.Controls.Add(Me.CopyButton)
        Me.CountersSubTab.Controls.Add(Me.RefreshCounters)
        Me.CountersSubTab.Controls.Add(Me.CounterList)
        Me.CountersSubTab.Location = New System.Drawing.Point(4, 25)
        Me.CountersSubTab.Name = "CountersSubTab"
        Me.CountersSubTab.Padding = New System.Windows.Forms.Padding(3)
        Me.CountersSubTab.Size = New System.Drawing.Size(552, 306)
        Me.CountersSubTab.TabIndex = 4
        Me.CountersSubTab.Text = "Counters"
        Me.CountersSubTab.UseVisualStyleBackColor = True
        '
        'ResetCountersButton
        '
        Me.ResetCountersButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ResetCountersButton.FlatAppearance.BorderColor = System.Drawing.Color.Red
        Me.ResetCountersButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ResetCountersButton.ForeColor = System.Drawing.Color.Red
        Me.ResetCountersButton.Image = My.Resources.Resources.DeleteHS_Red
        Me.ResetCountersButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ResetCountersButton.Location = New System.Drawing.Point(299, 272)
        Me.ResetCountersButton.Name = "ResetCountersButton"
        Me.ResetCountersButton.Size = New System.Drawing.Size(77, 23)
        Me.ResetCountersButton.TabIndex = 3
        Me.ResetCountersButton.Text = "    Reset"
        Me.ResetCountersButton.UseVisualStyleBackColor = True
        '
        'StartupDate
        '
        Me.StartupDate.AutoSize = True
        Me.StartupDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.StartupDate.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.StartupDate.Location = New System.Drawing.Point(125, 9)
        Me.StartupDate.Name = "StartupDate"
        Me.StartupDate.Size = New System.Drawing.Size(27, 13)
        Me.StartupDate.TabIndex = 1
        Me.StartupDate.Text = "N/A"
        '
        'StartupDateLabel
        '
        Me.StartupDateLabel.AutoSize = True
        Me.StartupDateLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.StartupDateLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.StartupDateLabel.Location = New System.Drawing.Point(6, 9)
        Me.StartupDateLabel.Name = "StartupDateLabel"
        Me.StartupDateLabel.Size = New System.Drawing.Size(123, 13)
        Me.StartupDateLabel.TabIndex = 0
        Me.StartupDateLabel.Text = "Service started on : "
        '
        'CopyButton
        '
        Me.CopyButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CopyButton.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.CopyButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CopyButton.Image = My.Resources.Resources.CopyHS
        Me.CopyButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CopyButton.Location = New System.Drawing.Point(382, 272)
        Me.CopyButton.Name = "CopyButton"
        Me.CopyButton.Size = New System.Drawing.Size(77, 23)
        Me.CopyButton.TabIndex = 4
        Me.CopyButton.Text = "    Copy"
        Me.CopyButton.UseVisualStyleBackColor = True
        '
        'RefreshCounters
        '
        Me.RefreshCounters.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RefreshCounters.FlatAppearance.BorderColor = System.Drawing.Color.Silver
        Me.RefreshCounters.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RefreshCounters.Image = My.Resources.Resources.RefreshDocViewHS
        Me.RefreshCounters.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.RefreshCounters.Location = New System.Drawing.Point(465, 272)
        Me.RefreshCounters.Name = "RefreshCounters"
        Me.RefreshCounters.Size = New System.Drawing.Size(77, 23)
        Me.RefreshCounters.TabIndex = 5
        Me.RefreshCounters.Text = "    Refresh"
        Me.RefreshCounters.UseVisualStyleBackColor = True
        '
        'CounterList
        '
        Me.CounterList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CounterList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CounterName, Me.CounterValue})
        Me.CounterList.FullRowSelect = True
        Me.CounterList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.CounterList.HideSelection = False
        Me.CounterList.Location = New System.Drawing.Point(8, 30)
        Me.CounterList.Name = "CounterList"
        Me.CounterList.Size = New System.Drawing.Size(534, 236)
        Me.CounterList.TabIndex = 2
        Me.CounterList.UseCompatibleStateImageBehavior = False
        Me.CounterList.View = System.Windows.Forms.View.Details
        '
        'CounterName
        '
        Me.CounterName.Text = "Counter Name"
        Me.CounterName.Width = 371
        '
        'CounterValue
        '
        Me.CounterValue.Text = "Value"
        Me.CounterValue.Width = 86
        '
        'SaveSettings
        '
        Me.SaveSettings.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SaveSettings.Enabled = False
        Me.SaveSettings.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.SaveSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.SaveSettings.Image = CType(resources.GetObject("SaveSettings.Image"), System.Drawing.Image)
        Me.SaveSettings.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.SaveSettings.Location = New System.Drawing.Point(475, 343)
        Me.SaveSettings.Name = "SaveSettings"
        Me.SaveSettings.Size = New System.Drawing.Size(57, 24)
        Me.SaveSettings.TabIndex = 4
        Me.SaveSettings.Text = "Save"
        Me.SaveSettings.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.SaveSettings.UseVisualStyleBackColor = True
        '
        'RevertSettings
        '
        Me.RevertSettings.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RevertSettings.Enabled = False
        Me.RevertSettings.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RevertSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.RevertSettings.Image = My.Resources.Resources.Edit_UndoHS
        Me.RevertSettings.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.RevertSettings.Location = New System.Drawing.Point(343, 343)
        Me.RevertSettings.Name = "RevertSettings"
        Me.RevertSettings.Size = New System.Drawing.Size(63, 24)
        Me.RevertSettings.TabIndex = 2
        Me.RevertSettings.Text = "Revert"
        Me.RevertSettings.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.RevertSettings.UseVisualStyleBackColor = True
        '
        'ApplyButton
        '
        Me.ApplyButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ApplyButton.Enabled = False
        Me.ApplyButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ApplyButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.ApplyButton.Image = My.Resources.Resources.CheckBoxHS
        Me.ApplyButton.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ApplyButton.Location = New System.Drawing.Point(412, 343)
        Me.ApplyButton.Name = "ApplyButton"
        Me.ApplyButton.Size = New System.Drawing.Size(57, 24)
        Me.ApplyButton.TabIndex = 3
        Me.ApplyButton.Text = "Apply"
        Me.ApplyButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ApplyButton.UseVisualStyleBackColor = True
        '
        'AboutButton
        '
        Me.AboutButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AboutButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.AboutButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.AboutButton.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.AboutButton.Image = CType(resources.GetObject("AboutButton.Image"), System.Drawing.Image)
        Me.AboutButton.Location = New System.Drawing.Point(538, 343)
        Me.AboutButton.Name = "AboutButton"
        Me.AboutButton.Size = New System.Drawing.Size(24, 24)
        Me.AboutButton.TabIndex = 5
        Me.ToolTip.SetToolTip(Me.AboutButton, "About TekSMTP")
        Me.AboutButton.UseVisualStyleBackColor = True
        '
        'ThreadControl
        '
        Me.ThreadControl.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ThreadControl.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ThreadControl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(162, Byte))
        Me.ThreadControl.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ThreadControl.Image = CType(resources.GetObject("ThreadControl.Image"), System.Drawing.Image)
        Me.ThreadControl.Location = New System.Drawing.Point(313, 343)
        Me.ThreadControl.Name = "ThreadControl"
        Me.ThreadControl.Size = New System.Drawing.Size(24, 24)
        Me.ThreadControl.TabIndex = 1
        Me.ThreadControl.UseVisualStyleBackColor = True
        '
        'ApplicationLog
        '
        Me.ApplicationLog.BackColor = System.Drawing.SystemColors.Control
        Me.ApplicationLog.Controls.Add(LogAutoRefreshLabel)
        Me.ApplicationLog.Controls.Add(Me.LogAutoRefresh)
        Me.ApplicationLog.Controls.Add(Me.LogRefresh_Button)
        Me.ApplicationLog.Controls.Add(Me.ClearLog)
        Me.ApplicationLog.Controls.Add(Me.Logs)
        Me.ApplicationLog.Location = New System.Drawing.Point(4, 22)
        Me.ApplicationLog.Name = "ApplicationLog"
        Me.ApplicationLog.Padding = New System.Windows.Forms.Padding(3)
        Me.ApplicationLog.Size = New System.Drawing.Size(569, 374)
        Me.ApplicationLog.TabIndex = 3
        Me.ApplicationLog.Text = "Application Log"
        '
        'LogAutoRefresh
        '
        Me.LogAutoRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.LogAutoRefresh.AutoSize = True
        Me.LogAutoRefresh.Location = New System.Drawing.Point(125, 349)
        Me.LogAutoRefresh.Name = "LogAutoRefresh"
        Me.LogAutoRefresh.Size = New System.Drawing.Size(15, 14)
        Me.LogAutoRefresh.TabIndex = 2
        Me.LogAutoRefresh.UseVisualStyleBackColor = True
        '
        'LogRefresh_Button
        '
        Me.LogRefresh_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LogRefresh_Button.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.LogRefresh_Button.Image = My.Resources.Resources.RefreshDocViewHS
        Me.LogRefresh_Button.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LogRefresh_Button.Location = New System.Drawing.Point(473, 345)
        Me.LogRefresh_Button.Name = "LogRefresh_Button"
        Me.LogRefresh_Button.Size = New System.Drawing.Size(90, 23)
        Me.LogRefresh_Button.TabIndex = 4
        Me.LogRefresh_Button.Text = "Refresh Log"
        Me.LogRefresh_Button.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LogRefresh_Button.UseVisualStyleBackColor = True
        '
        'ClearLog
        '
        Me.ClearLog.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ClearLog.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ClearLog.Image = My.Resources.Resources.DeleteHS
        Me.ClearLog.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ClearLog.Location = New System.Drawing.Point(390, 345)
        Me.ClearLog.Name = "ClearLog"
        Me.ClearLog.Size = New System.Drawing.Size(77, 23)
        Me.ClearLog.TabIndex = 3
        Me.ClearLog.Text = "Clear Log"
        Me.ClearLog.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ClearLog.UseVisualStyleBackColor = True
        '
        'Logs
        '
        Me.Logs.AllowColumnReorder = True
        Me.Logs.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Logs.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.EventIndex, Me.EventDate, Me.EventTime, Me.EventType, Me.EventMessage})
        Me.Logs.FullRowSelect = True
        Me.Logs.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.Logs.HideSelection = False
        Me.Logs.Location = New System.Drawing.Point(6, 6)
        Me.Logs.MultiSelect = False
        Me.Logs.Name = "Logs"
        Me.Logs.Size = New System.Drawing.Size(557, 333)
        Me.Logs.TabIndex = 0
        Me.Logs.UseCompatibleStateImageBehavior = False
        Me.Logs.View = System.Windows.Forms.View.Details
        '
        'EventIndex
        '
        Me.EventIndex.Text = "EventIndex"
        Me.EventIndex.Width = 0
        '
        'EventDate
        '
        Me.EventDate.Text = "Date"
        Me.EventDate.Width = 70
        '
        'EventTime
        '
        Me.EventTime.Text = "Time"
        Me.EventTime.Width = 67
        '
        'EventType
        '
        Me.EventType.Text = "Type"
        Me.EventType.Width = 67
        '
        'EventMessage
        '
        Me.EventMessage.Text = "Message"
        Me.EventMessage.Width = 310
        '
        'QuarantineTab
        '
        Me.QuarantineTab.BackColor = System.Drawing.SystemColors.Control
        Me.QuarantineTab.Controls.Add(QuarantineAutoRefreshLabel)
        Me.QuarantineTab.Controls.Add(Me.QuarantineAutoRefresh)
        Me.QuarantineTab.Controls.Add(Me.RefreshQuarantineList)
        Me.QuarantineTab.Controls.Add(Me.QuarantineList)
        Me.QuarantineTab.Location = New System.Drawing.Point(4, 22)
        Me.QuarantineTab.Name = "QuarantineTab"
        Me.QuarantineTab.Padding = New System.Windows.Forms.Padding(3)
        Me.QuarantineTab.Size = New System.Drawing.Size(569, 374)
        Me.QuarantineTab.TabIndex = 4
        Me.QuarantineTab.Text = "Quarantine"
        '
        'QuarantineAutoRefresh
        '
        Me.QuarantineAutoRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.QuarantineAutoRefresh.AutoSize = True
        Me.QuarantineAutoRefresh.Location = New System.Drawing.Point(125, 349)
        Me.QuarantineAutoRefresh.Name = "QuarantineAutoRefresh"
        Me.QuarantineAutoRefresh.Size = New System.Drawing.Size(15, 14)
        Me.QuarantineAutoRefresh.TabIndex = 7
        Me.QuarantineAutoRefresh.UseVisualStyleBackColor = True
        '
        'RefreshQuarantineList
        '
        Me.RefreshQuarantineList.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RefreshQuarantineList.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RefreshQuarantineList.Image = My.Resources.Resources.RefreshDocViewHS
        Me.RefreshQuarantineList.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.RefreshQuarantineList.Location = New System.Drawing.Point(493, 345)
        Me.RefreshQuarantineList.Name = "RefreshQuarantineList"
        Me.RefreshQuarantineList.Size = New System.Drawing.Size(70, 23)
        Me.RefreshQuarantineList.TabIndex = 9
        Me.RefreshQuarantineList.Text = "Refresh"
        Me.RefreshQuarantineList.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.RefreshQuarantineList.UseVisualStyleBackColor = True
        '
        'QuarantineList
        '
        Me.QuarantineList.AllowColumnReorder = True
        Me.QuarantineList.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.QuarantineList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader6, Me.ColumnHeader7, Me.ColumnHeader8, Me.ColumnHeader9, Me.ColumnHeader10})
        Me.QuarantineList.FullRowSelect = True
        Me.QuarantineList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.QuarantineList.HideSelection = False
        Me.QuarantineList.Location = New System.Drawing.Point(6, 6)
        Me.QuarantineList.MultiSelect = False
        Me.QuarantineList.Name = "QuarantineList"
        Me.QuarantineList.Size = New System.Drawing.Size(557, 333)
        Me.QuarantineList.TabIndex = 5
        Me.QuarantineList.UseCompatibleStateImageBehavior = False
        Me.QuarantineList.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Host"
        Me.ColumnHeader6.Width = 100
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "DNSBL"
        Me.ColumnHeader7.Width = 70
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "Date"
        Me.ColumnHeader8.Width = 80
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "Time"
        Me.ColumnHeader9.Width = 67
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = "Message"
        Me.ColumnHeader10.Width = 310
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel, Me.StatusImage})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 428)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(584, 22)
        Me.StatusStrip.TabIndex = 2
        Me.StatusStrip.Text = "StatusStrip1"
        '
        'StatusLabel
        '
        Me.StatusLabel.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.StatusLabel.Margin = New System.Windows.Forms.Padding(0, 3, 0, 1)
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.StatusLabel.Size = New System.Drawing.Size(547, 18)
        Me.StatusLabel.Spring = True
        Me.StatusLabel.Text = "Mail Manager"
        Me.StatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'StatusImage
        '
        Me.StatusImage.Image = CType(resources.GetObject("StatusImage.Image"), System.Drawing.Image)
        Me.StatusImage.Margin = New System.Windows.Forms.Padding(3, 3, 3, 2)
        Me.StatusImage.Name = "StatusImage"
        Me.StatusImage.Size = New System.Drawing.Size(16, 17)
        '
        'Timer
        '
        Me.Timer.Enabled = True
        Me.Timer.Interval = 5000
        '
        'ServiceController
        '
        Me.ServiceController.ServiceName = "BeltaraSMTP"
        '
        'CheckBox1
        '
        Me.CheckBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(125, 349)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(15, 14)
        Me.CheckBox1.TabIndex = 2
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Image = My.Resources.Resources.RefreshDocViewHS
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.Location = New System.Drawing.Point(473, 345)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(90, 23)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "Refresh Log"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.Image = My.Resources.Resources.DeleteHS
        Me.Button2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button2.Location = New System.Drawing.Point(390, 345)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(77, 23)
        Me.Button2.TabIndex = 3
        Me.Button2.Text = "Clear Log"
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button2.UseVisualStyleBackColor = True
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "EventIndex"
        Me.ColumnHeader1.Width = 0
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Date"
        Me.ColumnHeader2.Width = 70
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Time"
        Me.ColumnHeader3.Width = 67
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Type"
        Me.ColumnHeader4.Width = 67
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Message"
        Me.ColumnHeader5.Width = 310
        '
        'MailManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 450)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.MainTab)
        Me.Controls.Add(Me.MenuStrip)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(600, 489)
        Me.Name = "MailManager"
        Me.Text = "Mail Manager"
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.MainTab.ResumeLayout(False)
        Me.MailBoxesTab.ResumeLayout(False)
        Me.UsersSplitContainer.Panel1.ResumeLayout(False)
        Me.UsersSplitContainer.Panel2.ResumeLayout(False)
        CType(Me.UsersSplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UsersSplitContainer.ResumeLayout(False)
        Me.BrowseUsers.ResumeLayout(False)
        Me.BrowseUsers.PerformLayout()
        Me.EditMenuStrip.ResumeLayout(False)
        Me.UserDetails.ResumeLayout(False)
        Me.SettingsTab.ResumeLayout(False)
        Me.SettingsSubTab.ResumeLayout(False)
        Me.ServiceParameters.ResumeLayout(False)
        Me.ServiceParametersGroup.ResumeLayout(False)
        Me.ServiceParametersGroup.PerformLayout()
        Me.ProtocolsTab.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.POP3Group.ResumeLayout(False)
        Me.POP3Group.PerformLayout()
        Me.AuthGroup.ResumeLayout(False)
        Me.AuthGroup.PerformLayout()
        CType(Me.FailureCountEntry, System.ComponentModel.ISupportInitialize).EndInit()
        Me.AntiSPAMTab.ResumeLayout(False)
        Me.AntiSPAMTab.PerformLayout()
        CType(Me.RetentionDurationEntry, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DNSBLGroup.ResumeLayout(False)
        Me.DNSBLGroup.PerformLayout()
        Me.CountersSubTab.ResumeLayout(False)
        Me.CountersSubTab.PerformLayout()
        Me.ApplicationLog.ResumeLayout(False)
        Me.ApplicationLog.PerformLayout()
        Me.QuarantineTab.ResumeLayout(False)
        Me.QuarantineTab.PerformLayout()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
