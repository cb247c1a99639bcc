<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGenetecDataSetup
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnTestConnect = New System.Windows.Forms.Button()
        Me.btnDefaults = New System.Windows.Forms.Button()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tabMain = New System.Windows.Forms.TabPage()
        Me.CtlCustomFields1 = New DataManagerBase.ctlCustomFields()
        Me.grpBoxRIOStatus = New System.Windows.Forms.GroupBox()
        Me.btnUpdateDoor = New System.Windows.Forms.Button()
        Me.btnUpdateRIOReaders = New System.Windows.Forms.Button()
        Me.chkLstDoors = New System.Windows.Forms.CheckedListBox()
        Me.chkShowAllDoorsOnline = New System.Windows.Forms.CheckBox()
        Me.txtRIODoorFilter = New System.Windows.Forms.TextBox()
        Me.lblDoorFilter = New System.Windows.Forms.Label()
        Me.lblRIOReaderTimeout = New System.Windows.Forms.Label()
        Me.nudRioTimeout = New System.Windows.Forms.NumericUpDown()
        Me.grpBoxData = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.nudPageSize = New System.Windows.Forms.NumericUpDown()
        Me.chkUseRawData = New System.Windows.Forms.CheckBox()
        Me.chkDownloadRelatedData = New System.Windows.Forms.CheckBox()
        Me.chkCardholderSoftwareEvents = New System.Windows.Forms.CheckBox()
        Me.chkCredentialSoftwareEvents = New System.Windows.Forms.CheckBox()
        Me.chkAccessRuleSoftwareEvents = New System.Windows.Forms.CheckBox()
        Me.grpBoxRIOServer = New System.Windows.Forms.GroupBox()
        Me.txtRIOPassword = New System.Windows.Forms.TextBox()
        Me.lblRIOServer = New System.Windows.Forms.Label()
        Me.lblRIOPassword = New System.Windows.Forms.Label()
        Me.lblRIOUser = New System.Windows.Forms.Label()
        Me.txtRIOServer = New System.Windows.Forms.TextBox()
        Me.chkEnableRIO = New System.Windows.Forms.CheckBox()
        Me.txtRIOUser = New System.Windows.Forms.TextBox()
        Me.chkAcceptUntrustedCert = New System.Windows.Forms.CheckBox()
        Me.lblUntrustedCertMsg = New System.Windows.Forms.Label()
        Me.grpBoxGenetecServer = New System.Windows.Forms.GroupBox()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.lblServer = New System.Windows.Forms.Label()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.lblUser = New System.Windows.Forms.Label()
        Me.txtServer = New System.Windows.Forms.TextBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.grpBoxOccupancy = New System.Windows.Forms.GroupBox()
        Me.chkUpdateCardholderOccupancy = New System.Windows.Forms.CheckBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.nudMinHourOfActivitiesToPull = New System.Windows.Forms.NumericUpDown()
        Me.grpBoxCustomCard = New System.Windows.Forms.GroupBox()
        Me.chkCustomFormat = New System.Windows.Forms.CheckBox()
        Me.lblCardNumStartBit = New System.Windows.Forms.Label()
        Me.nudCardNumStartBit = New System.Windows.Forms.NumericUpDown()
        Me.lblCardNumBitLength = New System.Windows.Forms.Label()
        Me.nudCardNumBitLength = New System.Windows.Forms.NumericUpDown()
        Me.lblFCStartBit = New System.Windows.Forms.Label()
        Me.nudFCStartBit = New System.Windows.Forms.NumericUpDown()
        Me.lblFCBitLength = New System.Windows.Forms.Label()
        Me.nudFCBitLength = New System.Windows.Forms.NumericUpDown()
        Me.tabCustom = New System.Windows.Forms.TabPage()
        Me.btnCreateJunkData = New System.Windows.Forms.Button()
        Me.grpBoxCustomEvent = New System.Windows.Forms.GroupBox()
        Me.txtCredentialEventName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtCardholderEventName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtCardholderEventNameDenied = New System.Windows.Forms.TextBox()
        Me.txtAreaEventName = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtCredentialEventNameDenied = New System.Windows.Forms.TextBox()
        Me.btnLoadUDFs = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.tabMain.SuspendLayout()
        Me.grpBoxRIOStatus.SuspendLayout()
        CType(Me.nudRioTimeout, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpBoxData.SuspendLayout()
        CType(Me.nudPageSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpBoxRIOServer.SuspendLayout()
        Me.grpBoxGenetecServer.SuspendLayout()
        Me.grpBoxOccupancy.SuspendLayout()
        CType(Me.nudMinHourOfActivitiesToPull, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpBoxCustomCard.SuspendLayout()
        CType(Me.nudCardNumStartBit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudCardNumBitLength, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudFCStartBit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudFCBitLength, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabCustom.SuspendLayout()
        Me.grpBoxCustomEvent.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(708, 649)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(103, 33)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnTestConnect
        '
        Me.btnTestConnect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnTestConnect.Location = New System.Drawing.Point(546, 649)
        Me.btnTestConnect.Name = "btnTestConnect"
        Me.btnTestConnect.Size = New System.Drawing.Size(87, 33)
        Me.btnTestConnect.TabIndex = 4
        Me.btnTestConnect.Text = "Test Connect"
        Me.btnTestConnect.UseVisualStyleBackColor = True
        '
        'btnDefaults
        '
        Me.btnDefaults.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDefaults.Location = New System.Drawing.Point(639, 649)
        Me.btnDefaults.Name = "btnDefaults"
        Me.btnDefaults.Size = New System.Drawing.Size(63, 33)
        Me.btnDefaults.TabIndex = 5
        Me.btnDefaults.Text = "Defaults"
        Me.btnDefaults.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        Me.lblStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblStatus.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblStatus.Location = New System.Drawing.Point(0, 686)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(823, 57)
        Me.lblStatus.TabIndex = 45
        Me.lblStatus.Text = "Status"
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "genetecField"
        Me.DataGridViewTextBoxColumn1.HeaderText = "Genetec Field"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DataGridViewTextBoxColumn2.DataPropertyName = "xpeField"
        Me.DataGridViewTextBoxColumn2.HeaderText = "XPressEntry Field"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.tabMain)
        Me.TabControl1.Controls.Add(Me.tabCustom)
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(823, 647)
        Me.TabControl1.TabIndex = 120
        '
        'tabMain
        '
        Me.tabMain.Controls.Add(Me.CtlCustomFields1)
        Me.tabMain.Controls.Add(Me.grpBoxRIOStatus)
        Me.tabMain.Controls.Add(Me.grpBoxData)
        Me.tabMain.Controls.Add(Me.grpBoxRIOServer)
        Me.tabMain.Controls.Add(Me.grpBoxGenetecServer)
        Me.tabMain.Controls.Add(Me.grpBoxOccupancy)
        Me.tabMain.Controls.Add(Me.grpBoxCustomCard)
        Me.tabMain.Location = New System.Drawing.Point(4, 22)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.Padding = New System.Windows.Forms.Padding(3)
        Me.tabMain.Size = New System.Drawing.Size(815, 621)
        Me.tabMain.TabIndex = 1
        Me.tabMain.Text = "General"
        Me.tabMain.UseVisualStyleBackColor = True
        '
        'CtlCustomFields1
        '
        Me.CtlCustomFields1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CtlCustomFields1.Location = New System.Drawing.Point(8, 423)
        Me.CtlCustomFields1.Name = "CtlCustomFields1"
        Me.CtlCustomFields1.Size = New System.Drawing.Size(799, 177)
        Me.CtlCustomFields1.TabIndex = 129
        '
        'grpBoxRIOStatus
        '
        Me.grpBoxRIOStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpBoxRIOStatus.Controls.Add(Me.btnUpdateDoor)
        Me.grpBoxRIOStatus.Controls.Add(Me.btnUpdateRIOReaders)
        Me.grpBoxRIOStatus.Controls.Add(Me.chkLstDoors)
        Me.grpBoxRIOStatus.Controls.Add(Me.chkShowAllDoorsOnline)
        Me.grpBoxRIOStatus.Controls.Add(Me.txtRIODoorFilter)
        Me.grpBoxRIOStatus.Controls.Add(Me.lblDoorFilter)
        Me.grpBoxRIOStatus.Controls.Add(Me.lblRIOReaderTimeout)
        Me.grpBoxRIOStatus.Controls.Add(Me.nudRioTimeout)
        Me.grpBoxRIOStatus.Location = New System.Drawing.Point(346, 113)
        Me.grpBoxRIOStatus.Name = "grpBoxRIOStatus"
        Me.grpBoxRIOStatus.Size = New System.Drawing.Size(461, 189)
        Me.grpBoxRIOStatus.TabIndex = 128
        Me.grpBoxRIOStatus.TabStop = False
        Me.grpBoxRIOStatus.Text = "RIO Door Settings"
        '
        'btnUpdateDoor
        '
        Me.btnUpdateDoor.Enabled = False
        Me.btnUpdateDoor.Location = New System.Drawing.Point(252, 151)
        Me.btnUpdateDoor.Name = "btnUpdateDoor"
        Me.btnUpdateDoor.Size = New System.Drawing.Size(100, 23)
        Me.btnUpdateDoor.TabIndex = 109
        Me.btnUpdateDoor.Text = "Update Door List"
        Me.btnUpdateDoor.UseVisualStyleBackColor = True
        Me.btnUpdateDoor.Visible = False
        '
        'btnUpdateRIOReaders
        '
        Me.btnUpdateRIOReaders.Enabled = False
        Me.btnUpdateRIOReaders.Location = New System.Drawing.Point(365, 151)
        Me.btnUpdateRIOReaders.Name = "btnUpdateRIOReaders"
        Me.btnUpdateRIOReaders.Size = New System.Drawing.Size(90, 23)
        Me.btnUpdateRIOReaders.TabIndex = 93
        Me.btnUpdateRIOReaders.Text = "Update RIO"
        Me.btnUpdateRIOReaders.UseVisualStyleBackColor = True
        '
        'chkLstDoors
        '
        Me.chkLstDoors.CheckOnClick = True
        Me.chkLstDoors.FormattingEnabled = True
        Me.chkLstDoors.Location = New System.Drawing.Point(10, 36)
        Me.chkLstDoors.Name = "chkLstDoors"
        Me.chkLstDoors.Size = New System.Drawing.Size(445, 109)
        Me.chkLstDoors.TabIndex = 92
        '
        'chkShowAllDoorsOnline
        '
        Me.chkShowAllDoorsOnline.AutoSize = True
        Me.chkShowAllDoorsOnline.Location = New System.Drawing.Point(10, 16)
        Me.chkShowAllDoorsOnline.Name = "chkShowAllDoorsOnline"
        Me.chkShowAllDoorsOnline.Size = New System.Drawing.Size(198, 17)
        Me.chkShowAllDoorsOnline.TabIndex = 91
        Me.chkShowAllDoorsOnline.Text = "Always Show Selected Doors Online"
        Me.chkShowAllDoorsOnline.UseVisualStyleBackColor = True
        '
        'txtRIODoorFilter
        '
        Me.txtRIODoorFilter.Location = New System.Drawing.Point(372, 13)
        Me.txtRIODoorFilter.Name = "txtRIODoorFilter"
        Me.txtRIODoorFilter.Size = New System.Drawing.Size(83, 20)
        Me.txtRIODoorFilter.TabIndex = 90
        Me.txtRIODoorFilter.Visible = False
        '
        'lblDoorFilter
        '
        Me.lblDoorFilter.AutoSize = True
        Me.lblDoorFilter.Location = New System.Drawing.Point(308, 13)
        Me.lblDoorFilter.Name = "lblDoorFilter"
        Me.lblDoorFilter.Size = New System.Drawing.Size(58, 13)
        Me.lblDoorFilter.TabIndex = 85
        Me.lblDoorFilter.Text = "Door Filter:"
        Me.lblDoorFilter.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblDoorFilter.Visible = False
        '
        'lblRIOReaderTimeout
        '
        Me.lblRIOReaderTimeout.AutoSize = True
        Me.lblRIOReaderTimeout.Location = New System.Drawing.Point(7, 157)
        Me.lblRIOReaderTimeout.Name = "lblRIOReaderTimeout"
        Me.lblRIOReaderTimeout.Size = New System.Drawing.Size(135, 13)
        Me.lblRIOReaderTimeout.TabIndex = 107
        Me.lblRIOReaderTimeout.Text = "RIO Reader Timeout (mins)"
        '
        'nudRioTimeout
        '
        Me.nudRioTimeout.Location = New System.Drawing.Point(148, 155)
        Me.nudRioTimeout.Maximum = New Decimal(New Integer() {59, 0, 0, 0})
        Me.nudRioTimeout.Name = "nudRioTimeout"
        Me.nudRioTimeout.Size = New System.Drawing.Size(48, 20)
        Me.nudRioTimeout.TabIndex = 108
        '
        'grpBoxData
        '
        Me.grpBoxData.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpBoxData.Controls.Add(Me.Label6)
        Me.grpBoxData.Controls.Add(Me.nudPageSize)
        Me.grpBoxData.Controls.Add(Me.chkUseRawData)
        Me.grpBoxData.Controls.Add(Me.chkDownloadRelatedData)
        Me.grpBoxData.Controls.Add(Me.chkCardholderSoftwareEvents)
        Me.grpBoxData.Controls.Add(Me.chkCredentialSoftwareEvents)
        Me.grpBoxData.Controls.Add(Me.chkAccessRuleSoftwareEvents)
        Me.grpBoxData.Location = New System.Drawing.Point(346, 6)
        Me.grpBoxData.Name = "grpBoxData"
        Me.grpBoxData.Size = New System.Drawing.Size(461, 101)
        Me.grpBoxData.TabIndex = 126
        Me.grpBoxData.TabStop = False
        Me.grpBoxData.Text = "Data Settings"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(261, 43)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(80, 13)
        Me.Label6.TabIndex = 101
        Me.Label6.Text = "SDK Page Size"
        '
        'nudPageSize
        '
        Me.nudPageSize.Location = New System.Drawing.Point(347, 39)
        Me.nudPageSize.Maximum = New Decimal(New Integer() {50000, 0, 0, 0})
        Me.nudPageSize.Name = "nudPageSize"
        Me.nudPageSize.Size = New System.Drawing.Size(95, 20)
        Me.nudPageSize.TabIndex = 100
        '
        'chkUseRawData
        '
        Me.chkUseRawData.AutoSize = True
        Me.chkUseRawData.Location = New System.Drawing.Point(245, 16)
        Me.chkUseRawData.Name = "chkUseRawData"
        Me.chkUseRawData.Size = New System.Drawing.Size(197, 17)
        Me.chkUseRawData.TabIndex = 99
        Me.chkUseRawData.Text = "Use Raw Badge Data from Genetec"
        Me.chkUseRawData.UseVisualStyleBackColor = True
        '
        'chkDownloadRelatedData
        '
        Me.chkDownloadRelatedData.AutoSize = True
        Me.chkDownloadRelatedData.Location = New System.Drawing.Point(10, 16)
        Me.chkDownloadRelatedData.Name = "chkDownloadRelatedData"
        Me.chkDownloadRelatedData.Size = New System.Drawing.Size(140, 17)
        Me.chkDownloadRelatedData.TabIndex = 47
        Me.chkDownloadRelatedData.Text = "Download Related Data"
        Me.chkDownloadRelatedData.UseVisualStyleBackColor = True
        '
        'chkCardholderSoftwareEvents
        '
        Me.chkCardholderSoftwareEvents.AutoSize = True
        Me.chkCardholderSoftwareEvents.Location = New System.Drawing.Point(10, 39)
        Me.chkCardholderSoftwareEvents.Name = "chkCardholderSoftwareEvents"
        Me.chkCardholderSoftwareEvents.Size = New System.Drawing.Size(158, 17)
        Me.chkCardholderSoftwareEvents.TabIndex = 81
        Me.chkCardholderSoftwareEvents.Text = "Cardholder Software Events"
        Me.chkCardholderSoftwareEvents.UseVisualStyleBackColor = True
        '
        'chkCredentialSoftwareEvents
        '
        Me.chkCredentialSoftwareEvents.AutoSize = True
        Me.chkCredentialSoftwareEvents.Location = New System.Drawing.Point(10, 60)
        Me.chkCredentialSoftwareEvents.Name = "chkCredentialSoftwareEvents"
        Me.chkCredentialSoftwareEvents.Size = New System.Drawing.Size(154, 17)
        Me.chkCredentialSoftwareEvents.TabIndex = 82
        Me.chkCredentialSoftwareEvents.Text = "Credential Software Events"
        Me.chkCredentialSoftwareEvents.UseVisualStyleBackColor = True
        '
        'chkAccessRuleSoftwareEvents
        '
        Me.chkAccessRuleSoftwareEvents.AutoSize = True
        Me.chkAccessRuleSoftwareEvents.Location = New System.Drawing.Point(10, 81)
        Me.chkAccessRuleSoftwareEvents.Name = "chkAccessRuleSoftwareEvents"
        Me.chkAccessRuleSoftwareEvents.Size = New System.Drawing.Size(167, 17)
        Me.chkAccessRuleSoftwareEvents.TabIndex = 83
        Me.chkAccessRuleSoftwareEvents.Text = "Access Rule Software Events"
        Me.chkAccessRuleSoftwareEvents.UseVisualStyleBackColor = True
        '
        'grpBoxRIOServer
        '
        Me.grpBoxRIOServer.Controls.Add(Me.txtRIOPassword)
        Me.grpBoxRIOServer.Controls.Add(Me.lblRIOServer)
        Me.grpBoxRIOServer.Controls.Add(Me.lblRIOPassword)
        Me.grpBoxRIOServer.Controls.Add(Me.lblRIOUser)
        Me.grpBoxRIOServer.Controls.Add(Me.txtRIOServer)
        Me.grpBoxRIOServer.Controls.Add(Me.chkEnableRIO)
        Me.grpBoxRIOServer.Controls.Add(Me.txtRIOUser)
        Me.grpBoxRIOServer.Controls.Add(Me.chkAcceptUntrustedCert)
        Me.grpBoxRIOServer.Controls.Add(Me.lblUntrustedCertMsg)
        Me.grpBoxRIOServer.Location = New System.Drawing.Point(7, 113)
        Me.grpBoxRIOServer.Name = "grpBoxRIOServer"
        Me.grpBoxRIOServer.Size = New System.Drawing.Size(333, 170)
        Me.grpBoxRIOServer.TabIndex = 124
        Me.grpBoxRIOServer.TabStop = False
        Me.grpBoxRIOServer.Text = "Synergis RIO Login"
        '
        'txtRIOPassword
        '
        Me.txtRIOPassword.Location = New System.Drawing.Point(83, 65)
        Me.txtRIOPassword.Name = "txtRIOPassword"
        Me.txtRIOPassword.Size = New System.Drawing.Size(219, 20)
        Me.txtRIOPassword.TabIndex = 101
        Me.txtRIOPassword.UseSystemPasswordChar = True
        '
        'lblRIOServer
        '
        Me.lblRIOServer.AutoSize = True
        Me.lblRIOServer.Location = New System.Drawing.Point(5, 18)
        Me.lblRIOServer.Name = "lblRIOServer"
        Me.lblRIOServer.Size = New System.Drawing.Size(66, 13)
        Me.lblRIOServer.TabIndex = 104
        Me.lblRIOServer.Text = "RIO Server: "
        Me.lblRIOServer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblRIOPassword
        '
        Me.lblRIOPassword.AutoSize = True
        Me.lblRIOPassword.Location = New System.Drawing.Point(5, 69)
        Me.lblRIOPassword.Name = "lblRIOPassword"
        Me.lblRIOPassword.Size = New System.Drawing.Size(81, 13)
        Me.lblRIOPassword.TabIndex = 103
        Me.lblRIOPassword.Text = "RIO Password: "
        Me.lblRIOPassword.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblRIOUser
        '
        Me.lblRIOUser.AutoSize = True
        Me.lblRIOUser.Location = New System.Drawing.Point(5, 44)
        Me.lblRIOUser.Name = "lblRIOUser"
        Me.lblRIOUser.Size = New System.Drawing.Size(57, 13)
        Me.lblRIOUser.TabIndex = 102
        Me.lblRIOUser.Text = "RIO User: "
        Me.lblRIOUser.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtRIOServer
        '
        Me.txtRIOServer.Location = New System.Drawing.Point(83, 15)
        Me.txtRIOServer.Name = "txtRIOServer"
        Me.txtRIOServer.Size = New System.Drawing.Size(219, 20)
        Me.txtRIOServer.TabIndex = 99
        Me.txtRIOServer.Text = "192.168.200.102"
        '
        'chkEnableRIO
        '
        Me.chkEnableRIO.AutoSize = True
        Me.chkEnableRIO.Location = New System.Drawing.Point(10, 90)
        Me.chkEnableRIO.Name = "chkEnableRIO"
        Me.chkEnableRIO.Size = New System.Drawing.Size(81, 17)
        Me.chkEnableRIO.TabIndex = 109
        Me.chkEnableRIO.Text = "Enable RIO"
        Me.chkEnableRIO.UseVisualStyleBackColor = True
        '
        'txtRIOUser
        '
        Me.txtRIOUser.Location = New System.Drawing.Point(83, 40)
        Me.txtRIOUser.Name = "txtRIOUser"
        Me.txtRIOUser.Size = New System.Drawing.Size(219, 20)
        Me.txtRIOUser.TabIndex = 100
        '
        'chkAcceptUntrustedCert
        '
        Me.chkAcceptUntrustedCert.AutoSize = True
        Me.chkAcceptUntrustedCert.Location = New System.Drawing.Point(10, 113)
        Me.chkAcceptUntrustedCert.Name = "chkAcceptUntrustedCert"
        Me.chkAcceptUntrustedCert.Size = New System.Drawing.Size(159, 17)
        Me.chkAcceptUntrustedCert.TabIndex = 105
        Me.chkAcceptUntrustedCert.Text = "Accept Untrusted Certificate"
        Me.chkAcceptUntrustedCert.UseVisualStyleBackColor = True
        '
        'lblUntrustedCertMsg
        '
        Me.lblUntrustedCertMsg.AutoSize = True
        Me.lblUntrustedCertMsg.Location = New System.Drawing.Point(7, 132)
        Me.lblUntrustedCertMsg.Name = "lblUntrustedCertMsg"
        Me.lblUntrustedCertMsg.Size = New System.Drawing.Size(275, 13)
        Me.lblUntrustedCertMsg.TabIndex = 106
        Me.lblUntrustedCertMsg.Text = "(Setting Untrusted Cert to False requires a service restart)"
        Me.lblUntrustedCertMsg.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grpBoxGenetecServer
        '
        Me.grpBoxGenetecServer.Controls.Add(Me.txtUserName)
        Me.grpBoxGenetecServer.Controls.Add(Me.lblServer)
        Me.grpBoxGenetecServer.Controls.Add(Me.lblPassword)
        Me.grpBoxGenetecServer.Controls.Add(Me.lblUser)
        Me.grpBoxGenetecServer.Controls.Add(Me.txtServer)
        Me.grpBoxGenetecServer.Controls.Add(Me.txtPassword)
        Me.grpBoxGenetecServer.Location = New System.Drawing.Point(7, 6)
        Me.grpBoxGenetecServer.Name = "grpBoxGenetecServer"
        Me.grpBoxGenetecServer.Size = New System.Drawing.Size(333, 101)
        Me.grpBoxGenetecServer.TabIndex = 123
        Me.grpBoxGenetecServer.TabStop = False
        Me.grpBoxGenetecServer.Text = "Genetec Security Center Login"
        '
        'txtUserName
        '
        Me.txtUserName.Location = New System.Drawing.Point(83, 45)
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(219, 20)
        Me.txtUserName.TabIndex = 2
        '
        'lblServer
        '
        Me.lblServer.AutoSize = True
        Me.lblServer.Location = New System.Drawing.Point(5, 23)
        Me.lblServer.Name = "lblServer"
        Me.lblServer.Size = New System.Drawing.Size(44, 13)
        Me.lblServer.TabIndex = 19
        Me.lblServer.Text = "Server: "
        Me.lblServer.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Location = New System.Drawing.Point(5, 74)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(59, 13)
        Me.lblPassword.TabIndex = 18
        Me.lblPassword.Text = "Password: "
        Me.lblPassword.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblUser
        '
        Me.lblUser.AutoSize = True
        Me.lblUser.Location = New System.Drawing.Point(5, 49)
        Me.lblUser.Name = "lblUser"
        Me.lblUser.Size = New System.Drawing.Size(35, 13)
        Me.lblUser.TabIndex = 17
        Me.lblUser.Text = "User: "
        Me.lblUser.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtServer
        '
        Me.txtServer.Location = New System.Drawing.Point(83, 19)
        Me.txtServer.Name = "txtServer"
        Me.txtServer.Size = New System.Drawing.Size(219, 20)
        Me.txtServer.TabIndex = 0
        Me.txtServer.Text = "192.168.200.102"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(83, 71)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.Size = New System.Drawing.Size(219, 20)
        Me.txtPassword.TabIndex = 3
        Me.txtPassword.UseSystemPasswordChar = True
        '
        'grpBoxOccupancy
        '
        Me.grpBoxOccupancy.Controls.Add(Me.chkUpdateCardholderOccupancy)
        Me.grpBoxOccupancy.Controls.Add(Me.Label17)
        Me.grpBoxOccupancy.Controls.Add(Me.nudMinHourOfActivitiesToPull)
        Me.grpBoxOccupancy.Location = New System.Drawing.Point(7, 289)
        Me.grpBoxOccupancy.Name = "grpBoxOccupancy"
        Me.grpBoxOccupancy.Size = New System.Drawing.Size(333, 128)
        Me.grpBoxOccupancy.TabIndex = 122
        Me.grpBoxOccupancy.TabStop = False
        Me.grpBoxOccupancy.Text = "Occupancy Settings"
        '
        'chkUpdateCardholderOccupancy
        '
        Me.chkUpdateCardholderOccupancy.AutoSize = True
        Me.chkUpdateCardholderOccupancy.Checked = True
        Me.chkUpdateCardholderOccupancy.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUpdateCardholderOccupancy.Location = New System.Drawing.Point(9, 19)
        Me.chkUpdateCardholderOccupancy.Name = "chkUpdateCardholderOccupancy"
        Me.chkUpdateCardholderOccupancy.Size = New System.Drawing.Size(173, 17)
        Me.chkUpdateCardholderOccupancy.TabIndex = 111
        Me.chkUpdateCardholderOccupancy.Text = "Update Cardholder Occupancy"
        Me.chkUpdateCardholderOccupancy.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(6, 43)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(133, 13)
        Me.Label17.TabIndex = 112
        Me.Label17.Text = "Download Activity # Hours"
        '
        'nudMinHourOfActivitiesToPull
        '
        Me.nudMinHourOfActivitiesToPull.Location = New System.Drawing.Point(145, 41)
        Me.nudMinHourOfActivitiesToPull.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nudMinHourOfActivitiesToPull.Name = "nudMinHourOfActivitiesToPull"
        Me.nudMinHourOfActivitiesToPull.Size = New System.Drawing.Size(64, 20)
        Me.nudMinHourOfActivitiesToPull.TabIndex = 113
        Me.nudMinHourOfActivitiesToPull.Value = New Decimal(New Integer() {4, 0, 0, 0})
        '
        'grpBoxCustomCard
        '
        Me.grpBoxCustomCard.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpBoxCustomCard.Controls.Add(Me.chkCustomFormat)
        Me.grpBoxCustomCard.Controls.Add(Me.lblCardNumStartBit)
        Me.grpBoxCustomCard.Controls.Add(Me.nudCardNumStartBit)
        Me.grpBoxCustomCard.Controls.Add(Me.lblCardNumBitLength)
        Me.grpBoxCustomCard.Controls.Add(Me.nudCardNumBitLength)
        Me.grpBoxCustomCard.Controls.Add(Me.lblFCStartBit)
        Me.grpBoxCustomCard.Controls.Add(Me.nudFCStartBit)
        Me.grpBoxCustomCard.Controls.Add(Me.lblFCBitLength)
        Me.grpBoxCustomCard.Controls.Add(Me.nudFCBitLength)
        Me.grpBoxCustomCard.Location = New System.Drawing.Point(346, 308)
        Me.grpBoxCustomCard.Name = "grpBoxCustomCard"
        Me.grpBoxCustomCard.Size = New System.Drawing.Size(461, 109)
        Me.grpBoxCustomCard.TabIndex = 121
        Me.grpBoxCustomCard.TabStop = False
        Me.grpBoxCustomCard.Text = "Custom Card Formatting"
        '
        'chkCustomFormat
        '
        Me.chkCustomFormat.AutoSize = True
        Me.chkCustomFormat.Location = New System.Drawing.Point(6, 22)
        Me.chkCustomFormat.Name = "chkCustomFormat"
        Me.chkCustomFormat.Size = New System.Drawing.Size(121, 17)
        Me.chkCustomFormat.TabIndex = 90
        Me.chkCustomFormat.Text = "Custom Card Format"
        Me.chkCustomFormat.UseVisualStyleBackColor = True
        '
        'lblCardNumStartBit
        '
        Me.lblCardNumStartBit.AutoSize = True
        Me.lblCardNumStartBit.Location = New System.Drawing.Point(7, 46)
        Me.lblCardNumStartBit.Name = "lblCardNumStartBit"
        Me.lblCardNumStartBit.Size = New System.Drawing.Size(79, 13)
        Me.lblCardNumStartBit.TabIndex = 91
        Me.lblCardNumStartBit.Text = "Card # Start Bit"
        '
        'nudCardNumStartBit
        '
        Me.nudCardNumStartBit.Location = New System.Drawing.Point(92, 44)
        Me.nudCardNumStartBit.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nudCardNumStartBit.Name = "nudCardNumStartBit"
        Me.nudCardNumStartBit.Size = New System.Drawing.Size(48, 20)
        Me.nudCardNumStartBit.TabIndex = 92
        '
        'lblCardNumBitLength
        '
        Me.lblCardNumBitLength.AutoSize = True
        Me.lblCardNumBitLength.Location = New System.Drawing.Point(185, 46)
        Me.lblCardNumBitLength.Name = "lblCardNumBitLength"
        Me.lblCardNumBitLength.Size = New System.Drawing.Size(90, 13)
        Me.lblCardNumBitLength.TabIndex = 93
        Me.lblCardNumBitLength.Text = "Card # Bit Length"
        '
        'nudCardNumBitLength
        '
        Me.nudCardNumBitLength.Location = New System.Drawing.Point(281, 44)
        Me.nudCardNumBitLength.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nudCardNumBitLength.Name = "nudCardNumBitLength"
        Me.nudCardNumBitLength.Size = New System.Drawing.Size(42, 20)
        Me.nudCardNumBitLength.TabIndex = 94
        '
        'lblFCStartBit
        '
        Me.lblFCStartBit.AutoSize = True
        Me.lblFCStartBit.Location = New System.Drawing.Point(7, 72)
        Me.lblFCStartBit.Name = "lblFCStartBit"
        Me.lblFCStartBit.Size = New System.Drawing.Size(60, 13)
        Me.lblFCStartBit.TabIndex = 95
        Me.lblFCStartBit.Text = "FC Start Bit"
        '
        'nudFCStartBit
        '
        Me.nudFCStartBit.Location = New System.Drawing.Point(92, 70)
        Me.nudFCStartBit.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nudFCStartBit.Name = "nudFCStartBit"
        Me.nudFCStartBit.Size = New System.Drawing.Size(48, 20)
        Me.nudFCStartBit.TabIndex = 96
        '
        'lblFCBitLength
        '
        Me.lblFCBitLength.AutoSize = True
        Me.lblFCBitLength.Location = New System.Drawing.Point(185, 72)
        Me.lblFCBitLength.Name = "lblFCBitLength"
        Me.lblFCBitLength.Size = New System.Drawing.Size(71, 13)
        Me.lblFCBitLength.TabIndex = 97
        Me.lblFCBitLength.Text = "FC Bit Length"
        '
        'nudFCBitLength
        '
        Me.nudFCBitLength.Location = New System.Drawing.Point(281, 70)
        Me.nudFCBitLength.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.nudFCBitLength.Name = "nudFCBitLength"
        Me.nudFCBitLength.Size = New System.Drawing.Size(42, 20)
        Me.nudFCBitLength.TabIndex = 98
        '
        'tabCustom
        '
        Me.tabCustom.Controls.Add(Me.btnCreateJunkData)
        Me.tabCustom.Controls.Add(Me.grpBoxCustomEvent)
        Me.tabCustom.Location = New System.Drawing.Point(4, 22)
        Me.tabCustom.Name = "tabCustom"
        Me.tabCustom.Padding = New System.Windows.Forms.Padding(3)
        Me.tabCustom.Size = New System.Drawing.Size(815, 621)
        Me.tabCustom.TabIndex = 0
        Me.tabCustom.Text = "Custom"
        Me.tabCustom.UseVisualStyleBackColor = True
        '
        'btnCreateJunkData
        '
        Me.btnCreateJunkData.Location = New System.Drawing.Point(138, 156)
        Me.btnCreateJunkData.Name = "btnCreateJunkData"
        Me.btnCreateJunkData.Size = New System.Drawing.Size(124, 38)
        Me.btnCreateJunkData.TabIndex = 127
        Me.btnCreateJunkData.Text = "Generate Junk Data"
        Me.btnCreateJunkData.UseVisualStyleBackColor = True
        Me.btnCreateJunkData.Visible = False
        '
        'grpBoxCustomEvent
        '
        Me.grpBoxCustomEvent.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpBoxCustomEvent.Controls.Add(Me.txtCredentialEventName)
        Me.grpBoxCustomEvent.Controls.Add(Me.Label1)
        Me.grpBoxCustomEvent.Controls.Add(Me.txtCardholderEventName)
        Me.grpBoxCustomEvent.Controls.Add(Me.Label2)
        Me.grpBoxCustomEvent.Controls.Add(Me.Label3)
        Me.grpBoxCustomEvent.Controls.Add(Me.txtCardholderEventNameDenied)
        Me.grpBoxCustomEvent.Controls.Add(Me.txtAreaEventName)
        Me.grpBoxCustomEvent.Controls.Add(Me.Label4)
        Me.grpBoxCustomEvent.Controls.Add(Me.Label5)
        Me.grpBoxCustomEvent.Controls.Add(Me.txtCredentialEventNameDenied)
        Me.grpBoxCustomEvent.Location = New System.Drawing.Point(8, 6)
        Me.grpBoxCustomEvent.Name = "grpBoxCustomEvent"
        Me.grpBoxCustomEvent.Size = New System.Drawing.Size(442, 144)
        Me.grpBoxCustomEvent.TabIndex = 126
        Me.grpBoxCustomEvent.TabStop = False
        Me.grpBoxCustomEvent.Text = "Custom Events"
        '
        'txtCredentialEventName
        '
        Me.txtCredentialEventName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCredentialEventName.Location = New System.Drawing.Point(149, 66)
        Me.txtCredentialEventName.Name = "txtCredentialEventName"
        Me.txtCredentialEventName.Size = New System.Drawing.Size(287, 20)
        Me.txtCredentialEventName.TabIndex = 79
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(137, 13)
        Me.Label1.TabIndex = 78
        Me.Label1.Text = "Custom Cardholder Granted"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCardholderEventName
        '
        Me.txtCardholderEventName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCardholderEventName.Location = New System.Drawing.Point(149, 11)
        Me.txtCardholderEventName.Name = "txtCardholderEventName"
        Me.txtCardholderEventName.Size = New System.Drawing.Size(287, 20)
        Me.txtCardholderEventName.TabIndex = 77
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 69)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(133, 13)
        Me.Label2.TabIndex = 80
        Me.Label2.Text = "Custom Credential Granted"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 42)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(133, 13)
        Me.Label3.TabIndex = 85
        Me.Label3.Text = "Custom Cardholder Denied"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCardholderEventNameDenied
        '
        Me.txtCardholderEventNameDenied.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCardholderEventNameDenied.Location = New System.Drawing.Point(149, 39)
        Me.txtCardholderEventNameDenied.Name = "txtCardholderEventNameDenied"
        Me.txtCardholderEventNameDenied.Size = New System.Drawing.Size(287, 20)
        Me.txtCardholderEventNameDenied.TabIndex = 84
        '
        'txtAreaEventName
        '
        Me.txtAreaEventName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtAreaEventName.Location = New System.Drawing.Point(149, 118)
        Me.txtAreaEventName.Name = "txtAreaEventName"
        Me.txtAreaEventName.Size = New System.Drawing.Size(287, 20)
        Me.txtAreaEventName.TabIndex = 88
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 95)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(129, 13)
        Me.Label4.TabIndex = 87
        Me.Label4.Text = "Custom Credential Denied"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 121)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(98, 13)
        Me.Label5.TabIndex = 89
        Me.Label5.Text = "Custom Area Event"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCredentialEventNameDenied
        '
        Me.txtCredentialEventNameDenied.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCredentialEventNameDenied.Location = New System.Drawing.Point(149, 92)
        Me.txtCredentialEventNameDenied.Name = "txtCredentialEventNameDenied"
        Me.txtCredentialEventNameDenied.Size = New System.Drawing.Size(287, 20)
        Me.txtCredentialEventNameDenied.TabIndex = 86
        '
        'btnLoadUDFs
        '
        Me.btnLoadUDFs.Location = New System.Drawing.Point(12, 649)
        Me.btnLoadUDFs.Name = "btnLoadUDFs"
        Me.btnLoadUDFs.Size = New System.Drawing.Size(158, 33)
        Me.btnLoadUDFs.TabIndex = 121
        Me.btnLoadUDFs.Text = "Load Genetec Custom Fields"
        Me.btnLoadUDFs.UseVisualStyleBackColor = True
        '
        'frmGenetecDataSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(823, 743)
        Me.Controls.Add(Me.btnLoadUDFs)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnTestConnect)
        Me.Controls.Add(Me.btnDefaults)
        Me.MinimumSize = New System.Drawing.Size(793, 663)
        Me.Name = "frmGenetecDataSetup"
        Me.ShowIcon = False
        Me.Text = "Genetec Data Manager"
        Me.TabControl1.ResumeLayout(False)
        Me.tabMain.ResumeLayout(False)
        Me.grpBoxRIOStatus.ResumeLayout(False)
        Me.grpBoxRIOStatus.PerformLayout()
        CType(Me.nudRioTimeout, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpBoxData.ResumeLayout(False)
        Me.grpBoxData.PerformLayout()
        CType(Me.nudPageSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpBoxRIOServer.ResumeLayout(False)
        Me.grpBoxRIOServer.PerformLayout()
        Me.grpBoxGenetecServer.ResumeLayout(False)
        Me.grpBoxGenetecServer.PerformLayout()
        Me.grpBoxOccupancy.ResumeLayout(False)
        Me.grpBoxOccupancy.PerformLayout()
        CType(Me.nudMinHourOfActivitiesToPull, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpBoxCustomCard.ResumeLayout(False)
        Me.grpBoxCustomCard.PerformLayout()
        CType(Me.nudCardNumStartBit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudCardNumBitLength, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudFCStartBit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudFCBitLength, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabCustom.ResumeLayout(False)
        Me.grpBoxCustomEvent.ResumeLayout(False)
        Me.grpBoxCustomEvent.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnTestConnect As System.Windows.Forms.Button
    Friend WithEvents btnDefaults As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tabMain As System.Windows.Forms.TabPage
    Friend WithEvents grpBoxRIOStatus As System.Windows.Forms.GroupBox
    Friend WithEvents grpBoxData As System.Windows.Forms.GroupBox
    Friend WithEvents chkDownloadRelatedData As System.Windows.Forms.CheckBox
    Friend WithEvents chkCardholderSoftwareEvents As System.Windows.Forms.CheckBox
    Friend WithEvents chkCredentialSoftwareEvents As System.Windows.Forms.CheckBox
    Friend WithEvents chkAccessRuleSoftwareEvents As System.Windows.Forms.CheckBox
    Friend WithEvents grpBoxRIOServer As System.Windows.Forms.GroupBox
    Private WithEvents txtRIOPassword As System.Windows.Forms.TextBox
    Private WithEvents lblRIOServer As System.Windows.Forms.Label
    Private WithEvents lblRIOPassword As System.Windows.Forms.Label
    Private WithEvents lblRIOUser As System.Windows.Forms.Label
    Private WithEvents txtRIOServer As System.Windows.Forms.TextBox
    Friend WithEvents chkEnableRIO As System.Windows.Forms.CheckBox
    Private WithEvents txtRIOUser As System.Windows.Forms.TextBox
    Friend WithEvents nudRioTimeout As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkAcceptUntrustedCert As System.Windows.Forms.CheckBox
    Friend WithEvents lblRIOReaderTimeout As System.Windows.Forms.Label
    Private WithEvents lblUntrustedCertMsg As System.Windows.Forms.Label
    Friend WithEvents grpBoxGenetecServer As System.Windows.Forms.GroupBox
    Private WithEvents txtUserName As System.Windows.Forms.TextBox
    Private WithEvents lblServer As System.Windows.Forms.Label
    Private WithEvents lblPassword As System.Windows.Forms.Label
    Private WithEvents lblUser As System.Windows.Forms.Label
    Private WithEvents txtServer As System.Windows.Forms.TextBox
    Private WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents grpBoxOccupancy As System.Windows.Forms.GroupBox
    Friend WithEvents chkUpdateCardholderOccupancy As System.Windows.Forms.CheckBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents nudMinHourOfActivitiesToPull As System.Windows.Forms.NumericUpDown
    Friend WithEvents grpBoxCustomCard As System.Windows.Forms.GroupBox
    Friend WithEvents chkCustomFormat As System.Windows.Forms.CheckBox
    Friend WithEvents lblCardNumStartBit As System.Windows.Forms.Label
    Friend WithEvents nudCardNumStartBit As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblCardNumBitLength As System.Windows.Forms.Label
    Friend WithEvents nudCardNumBitLength As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblFCStartBit As System.Windows.Forms.Label
    Friend WithEvents nudFCStartBit As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblFCBitLength As System.Windows.Forms.Label
    Friend WithEvents nudFCBitLength As System.Windows.Forms.NumericUpDown
    Friend WithEvents tabCustom As System.Windows.Forms.TabPage
    Friend WithEvents grpBoxCustomEvent As System.Windows.Forms.GroupBox
    Private WithEvents txtCredentialEventName As System.Windows.Forms.TextBox
    Private WithEvents Label1 As System.Windows.Forms.Label
    Private WithEvents txtCardholderEventName As System.Windows.Forms.TextBox
    Private WithEvents Label2 As System.Windows.Forms.Label
    Private WithEvents Label3 As System.Windows.Forms.Label
    Private WithEvents txtCardholderEventNameDenied As System.Windows.Forms.TextBox
    Private WithEvents txtAreaEventName As System.Windows.Forms.TextBox
    Private WithEvents Label4 As System.Windows.Forms.Label
    Private WithEvents Label5 As System.Windows.Forms.Label
    Private WithEvents txtCredentialEventNameDenied As System.Windows.Forms.TextBox
    Friend WithEvents CtlCustomFields1 As DataManagerBase.ctlCustomFields
    Friend WithEvents chkShowAllDoorsOnline As System.Windows.Forms.CheckBox
    Friend WithEvents btnUpdateRIOReaders As System.Windows.Forms.Button
    Friend WithEvents chkLstDoors As System.Windows.Forms.CheckedListBox
    Private WithEvents txtRIODoorFilter As System.Windows.Forms.TextBox
    Private WithEvents lblDoorFilter As System.Windows.Forms.Label
    Friend WithEvents btnUpdateDoor As System.Windows.Forms.Button
    Friend WithEvents chkUseRawData As System.Windows.Forms.CheckBox
    Friend WithEvents btnCreateJunkData As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents nudPageSize As System.Windows.Forms.NumericUpDown
    Friend WithEvents btnLoadUDFs As System.Windows.Forms.Button
End Class
