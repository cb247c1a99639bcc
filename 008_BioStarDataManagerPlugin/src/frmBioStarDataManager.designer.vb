<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBioStarDataManager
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBioStarDataManager))
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.btnDefaults = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnTestConnect = New System.Windows.Forms.Button()
        Me.lblServerAddress = New System.Windows.Forms.Label()
        Me.txtServerURL = New System.Windows.Forms.TextBox()
        Me.txtServerPort = New System.Windows.Forms.TextBox()
        Me.lblServerPort = New System.Windows.Forms.Label()
        Me.txtSubDomain = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtUserID = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkBioStarCloud = New System.Windows.Forms.CheckBox()
        Me.chkShowPassword = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtDBName = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtdbPort = New System.Windows.Forms.TextBox()
        Me.txtDbPassword = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtDbUser = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtDatabaseServer = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cboTemplateType = New System.Windows.Forms.ComboBox()
        Me.txtCertPath = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.nudConcurrentThreads = New System.Windows.Forms.NumericUpDown()
        Me.chkDownloadFingerprints = New System.Windows.Forms.CheckBox()
        Me.chkDownloadPictures = New System.Windows.Forms.CheckBox()
        Me.chkVerboseAPIData = New System.Windows.Forms.CheckBox()
        Me.chkTestDBConn = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.txtPrefix = New System.Windows.Forms.TextBox()
        Me.cboDeviceGroup = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtIDIndex = New System.Windows.Forms.TextBox()
        Me.btnCreateDevice = New System.Windows.Forms.Button()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtDeviceID = New System.Windows.Forms.TextBox()
        Me.cboDeviceType = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtIPAddress = New System.Windows.Forms.TextBox()
        Me.cboHandheld = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.nudConcurrentThreads, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblStatus
        '
        Me.lblStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblStatus.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblStatus.Location = New System.Drawing.Point(0, 566)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(836, 49)
        Me.lblStatus.TabIndex = 44
        Me.lblStatus.Text = "Status"
        '
        'btnDefaults
        '
        Me.btnDefaults.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDefaults.Location = New System.Drawing.Point(100, 15)
        Me.btnDefaults.Name = "btnDefaults"
        Me.btnDefaults.Size = New System.Drawing.Size(63, 33)
        Me.btnDefaults.TabIndex = 48
        Me.btnDefaults.Text = "Defaults"
        Me.btnDefaults.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(171, 15)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(103, 33)
        Me.btnOK.TabIndex = 47
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnTestConnect
        '
        Me.btnTestConnect.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnTestConnect.Location = New System.Drawing.Point(7, 15)
        Me.btnTestConnect.Name = "btnTestConnect"
        Me.btnTestConnect.Size = New System.Drawing.Size(87, 33)
        Me.btnTestConnect.TabIndex = 46
        Me.btnTestConnect.Text = "Test Connect"
        Me.btnTestConnect.UseVisualStyleBackColor = True
        '
        'lblServerAddress
        '
        Me.lblServerAddress.AutoSize = True
        Me.lblServerAddress.Location = New System.Drawing.Point(3, 27)
        Me.lblServerAddress.Name = "lblServerAddress"
        Me.lblServerAddress.Size = New System.Drawing.Size(83, 13)
        Me.lblServerAddress.TabIndex = 49
        Me.lblServerAddress.Text = "API Server URL"
        '
        'txtServerURL
        '
        Me.txtServerURL.Location = New System.Drawing.Point(116, 24)
        Me.txtServerURL.Name = "txtServerURL"
        Me.txtServerURL.Size = New System.Drawing.Size(287, 20)
        Me.txtServerURL.TabIndex = 50
        '
        'txtServerPort
        '
        Me.txtServerPort.Location = New System.Drawing.Point(116, 53)
        Me.txtServerPort.Name = "txtServerPort"
        Me.txtServerPort.Size = New System.Drawing.Size(71, 20)
        Me.txtServerPort.TabIndex = 52
        '
        'lblServerPort
        '
        Me.lblServerPort.AutoSize = True
        Me.lblServerPort.Location = New System.Drawing.Point(3, 56)
        Me.lblServerPort.Name = "lblServerPort"
        Me.lblServerPort.Size = New System.Drawing.Size(80, 13)
        Me.lblServerPort.TabIndex = 51
        Me.lblServerPort.Text = "API Server Port"
        '
        'txtSubDomain
        '
        Me.txtSubDomain.Location = New System.Drawing.Point(116, 80)
        Me.txtSubDomain.Name = "txtSubDomain"
        Me.txtSubDomain.Size = New System.Drawing.Size(287, 20)
        Me.txtSubDomain.TabIndex = 54
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 83)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(96, 13)
        Me.Label1.TabIndex = 53
        Me.Label1.Text = "Sub Domain Name"
        '
        'txtUserID
        '
        Me.txtUserID.Location = New System.Drawing.Point(116, 106)
        Me.txtUserID.Name = "txtUserID"
        Me.txtUserID.Size = New System.Drawing.Size(287, 20)
        Me.txtUserID.TabIndex = 56
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 109)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(43, 13)
        Me.Label2.TabIndex = 55
        Me.Label2.Text = "User ID"
        '
        'txtPassword
        '
        Me.txtPassword.Location = New System.Drawing.Point(116, 132)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(141, 20)
        Me.txtPassword.TabIndex = 58
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(3, 135)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 13)
        Me.Label3.TabIndex = 57
        Me.Label3.Text = "Password"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkBioStarCloud)
        Me.GroupBox1.Controls.Add(Me.chkShowPassword)
        Me.GroupBox1.Controls.Add(Me.lblServerAddress)
        Me.GroupBox1.Controls.Add(Me.txtServerURL)
        Me.GroupBox1.Controls.Add(Me.txtPassword)
        Me.GroupBox1.Controls.Add(Me.lblServerPort)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtServerPort)
        Me.GroupBox1.Controls.Add(Me.txtUserID)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtSubDomain)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 10)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox1.Size = New System.Drawing.Size(404, 168)
        Me.GroupBox1.TabIndex = 59
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "API Details"
        '
        'chkBioStarCloud
        '
        Me.chkBioStarCloud.AutoSize = True
        Me.chkBioStarCloud.Location = New System.Drawing.Point(274, 53)
        Me.chkBioStarCloud.Name = "chkBioStarCloud"
        Me.chkBioStarCloud.Size = New System.Drawing.Size(116, 17)
        Me.chkBioStarCloud.TabIndex = 60
        Me.chkBioStarCloud.Text = "use BioStar2 Cloud"
        Me.chkBioStarCloud.UseVisualStyleBackColor = True
        '
        'chkShowPassword
        '
        Me.chkShowPassword.AutoSize = True
        Me.chkShowPassword.Location = New System.Drawing.Point(274, 134)
        Me.chkShowPassword.Name = "chkShowPassword"
        Me.chkShowPassword.Size = New System.Drawing.Size(102, 17)
        Me.chkShowPassword.TabIndex = 59
        Me.chkShowPassword.Text = "Show Password"
        Me.chkShowPassword.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtDBName)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.txtdbPort)
        Me.GroupBox2.Controls.Add(Me.txtDbPassword)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.txtDbUser)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.txtDatabaseServer)
        Me.GroupBox2.Location = New System.Drawing.Point(417, 10)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(2)
        Me.GroupBox2.Size = New System.Drawing.Size(288, 168)
        Me.GroupBox2.TabIndex = 60
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Database"
        '
        'txtDBName
        '
        Me.txtDBName.Location = New System.Drawing.Point(110, 77)
        Me.txtDBName.Name = "txtDBName"
        Me.txtDBName.Size = New System.Drawing.Size(174, 20)
        Me.txtDBName.TabIndex = 66
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(10, 80)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(53, 13)
        Me.Label8.TabIndex = 65
        Me.Label8.Text = "DB Name"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(10, 56)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(26, 13)
        Me.Label7.TabIndex = 63
        Me.Label7.Text = "Port"
        '
        'txtdbPort
        '
        Me.txtdbPort.Location = New System.Drawing.Point(110, 53)
        Me.txtdbPort.Name = "txtdbPort"
        Me.txtdbPort.Size = New System.Drawing.Size(71, 20)
        Me.txtdbPort.TabIndex = 64
        '
        'txtDbPassword
        '
        Me.txtDbPassword.Location = New System.Drawing.Point(110, 131)
        Me.txtDbPassword.Name = "txtDbPassword"
        Me.txtDbPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtDbPassword.Size = New System.Drawing.Size(174, 20)
        Me.txtDbPassword.TabIndex = 62
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(10, 134)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(53, 13)
        Me.Label5.TabIndex = 61
        Me.Label5.Text = "Password"
        '
        'txtDbUser
        '
        Me.txtDbUser.Location = New System.Drawing.Point(110, 103)
        Me.txtDbUser.Name = "txtDbUser"
        Me.txtDbUser.Size = New System.Drawing.Size(174, 20)
        Me.txtDbUser.TabIndex = 60
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(10, 106)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(43, 13)
        Me.Label6.TabIndex = 59
        Me.Label6.Text = "User ID"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(10, 27)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(87, 13)
        Me.Label4.TabIndex = 51
        Me.Label4.Text = "Database Server"
        '
        'txtDatabaseServer
        '
        Me.txtDatabaseServer.Location = New System.Drawing.Point(110, 24)
        Me.txtDatabaseServer.Name = "txtDatabaseServer"
        Me.txtDatabaseServer.Size = New System.Drawing.Size(174, 20)
        Me.txtDatabaseServer.TabIndex = 52
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(14, 259)
        Me.Label9.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(136, 13)
        Me.Label9.TabIndex = 61
        Me.Label9.Text = "Fingerprint Template Type :"
        '
        'cboTemplateType
        '
        Me.cboTemplateType.FormattingEnabled = True
        Me.cboTemplateType.Location = New System.Drawing.Point(156, 257)
        Me.cboTemplateType.Margin = New System.Windows.Forms.Padding(2)
        Me.cboTemplateType.Name = "cboTemplateType"
        Me.cboTemplateType.Size = New System.Drawing.Size(256, 21)
        Me.cboTemplateType.TabIndex = 62
        '
        'txtCertPath
        '
        Me.txtCertPath.Location = New System.Drawing.Point(156, 223)
        Me.txtCertPath.Name = "txtCertPath"
        Me.txtCertPath.Size = New System.Drawing.Size(396, 20)
        Me.txtCertPath.TabIndex = 64
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(14, 225)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(118, 13)
        Me.Label10.TabIndex = 63
        Me.Label10.Text = "HTTPS Certificate Path"
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(569, 223)
        Me.btnBrowse.Margin = New System.Windows.Forms.Padding(2)
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.Size = New System.Drawing.Size(56, 19)
        Me.btnBrowse.TabIndex = 65
        Me.btnBrowse.Text = "Browse"
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(14, 193)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(107, 13)
        Me.Label11.TabIndex = 187
        Me.Label11.Text = "Concurrent Requests"
        '
        'nudConcurrentThreads
        '
        Me.nudConcurrentThreads.Location = New System.Drawing.Point(156, 191)
        Me.nudConcurrentThreads.Maximum = New Decimal(New Integer() {999999999, 0, 0, 0})
        Me.nudConcurrentThreads.Name = "nudConcurrentThreads"
        Me.nudConcurrentThreads.Size = New System.Drawing.Size(92, 20)
        Me.nudConcurrentThreads.TabIndex = 186
        Me.nudConcurrentThreads.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'chkDownloadFingerprints
        '
        Me.chkDownloadFingerprints.AutoSize = True
        Me.chkDownloadFingerprints.Location = New System.Drawing.Point(430, 258)
        Me.chkDownloadFingerprints.Name = "chkDownloadFingerprints"
        Me.chkDownloadFingerprints.Size = New System.Drawing.Size(131, 17)
        Me.chkDownloadFingerprints.TabIndex = 188
        Me.chkDownloadFingerprints.Text = "Download Fingerprints"
        Me.chkDownloadFingerprints.UseVisualStyleBackColor = True
        '
        'chkDownloadPictures
        '
        Me.chkDownloadPictures.AutoSize = True
        Me.chkDownloadPictures.Location = New System.Drawing.Point(271, 193)
        Me.chkDownloadPictures.Name = "chkDownloadPictures"
        Me.chkDownloadPictures.Size = New System.Drawing.Size(115, 17)
        Me.chkDownloadPictures.TabIndex = 189
        Me.chkDownloadPictures.Text = "Download Pictures"
        Me.chkDownloadPictures.UseVisualStyleBackColor = True
        '
        'chkVerboseAPIData
        '
        Me.chkVerboseAPIData.AutoSize = True
        Me.chkVerboseAPIData.Location = New System.Drawing.Point(405, 193)
        Me.chkVerboseAPIData.Name = "chkVerboseAPIData"
        Me.chkVerboseAPIData.Size = New System.Drawing.Size(111, 17)
        Me.chkVerboseAPIData.TabIndex = 190
        Me.chkVerboseAPIData.Text = "Verbose API Data"
        Me.chkVerboseAPIData.UseVisualStyleBackColor = True
        '
        'chkTestDBConn
        '
        Me.chkTestDBConn.AutoSize = True
        Me.chkTestDBConn.Location = New System.Drawing.Point(523, 193)
        Me.chkTestDBConn.Name = "chkTestDBConn"
        Me.chkTestDBConn.Size = New System.Drawing.Size(122, 17)
        Me.chkTestDBConn.TabIndex = 191
        Me.chkTestDBConn.Text = "Test DB Connection"
        Me.chkTestDBConn.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label18)
        Me.GroupBox3.Controls.Add(Me.txtPrefix)
        Me.GroupBox3.Controls.Add(Me.cboDeviceGroup)
        Me.GroupBox3.Controls.Add(Me.Label17)
        Me.GroupBox3.Controls.Add(Me.Label16)
        Me.GroupBox3.Controls.Add(Me.txtIDIndex)
        Me.GroupBox3.Controls.Add(Me.btnCreateDevice)
        Me.GroupBox3.Controls.Add(Me.Label15)
        Me.GroupBox3.Controls.Add(Me.txtDeviceID)
        Me.GroupBox3.Controls.Add(Me.cboDeviceType)
        Me.GroupBox3.Controls.Add(Me.Label14)
        Me.GroupBox3.Controls.Add(Me.Label13)
        Me.GroupBox3.Controls.Add(Me.txtIPAddress)
        Me.GroupBox3.Controls.Add(Me.cboHandheld)
        Me.GroupBox3.Controls.Add(Me.Label12)
        Me.GroupBox3.Location = New System.Drawing.Point(14, 304)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(1)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(1)
        Me.GroupBox3.Size = New System.Drawing.Size(684, 194)
        Me.GroupBox3.TabIndex = 192
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "XPressEntry Devices for BioStar"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(394, 27)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(101, 13)
        Me.Label18.TabIndex = 77
        Me.Label18.Text = "Device Name Prefix"
        '
        'txtPrefix
        '
        Me.txtPrefix.Location = New System.Drawing.Point(509, 23)
        Me.txtPrefix.Name = "txtPrefix"
        Me.txtPrefix.Size = New System.Drawing.Size(153, 20)
        Me.txtPrefix.TabIndex = 78
        '
        'cboDeviceGroup
        '
        Me.cboDeviceGroup.FormattingEnabled = True
        Me.cboDeviceGroup.Location = New System.Drawing.Point(123, 113)
        Me.cboDeviceGroup.Margin = New System.Windows.Forms.Padding(2)
        Me.cboDeviceGroup.Name = "cboDeviceGroup"
        Me.cboDeviceGroup.Size = New System.Drawing.Size(208, 21)
        Me.cboDeviceGroup.TabIndex = 76
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.Location = New System.Drawing.Point(9, 117)
        Me.Label17.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(73, 13)
        Me.Label17.TabIndex = 75
        Me.Label17.Text = "Device Group"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(394, 57)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(109, 13)
        Me.Label16.TabIndex = 73
        Me.Label16.Text = "Device ID Start Index"
        '
        'txtIDIndex
        '
        Me.txtIDIndex.Location = New System.Drawing.Point(509, 53)
        Me.txtIDIndex.Name = "txtIDIndex"
        Me.txtIDIndex.Size = New System.Drawing.Size(153, 20)
        Me.txtIDIndex.TabIndex = 74
        '
        'btnCreateDevice
        '
        Me.btnCreateDevice.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCreateDevice.Location = New System.Drawing.Point(262, 157)
        Me.btnCreateDevice.Name = "btnCreateDevice"
        Me.btnCreateDevice.Size = New System.Drawing.Size(150, 33)
        Me.btnCreateDevice.TabIndex = 71
        Me.btnCreateDevice.Text = "Create Device in BioStar"
        Me.btnCreateDevice.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(394, 87)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(55, 13)
        Me.Label15.TabIndex = 69
        Me.Label15.Text = "Device ID"
        '
        'txtDeviceID
        '
        Me.txtDeviceID.Location = New System.Drawing.Point(509, 83)
        Me.txtDeviceID.Name = "txtDeviceID"
        Me.txtDeviceID.Size = New System.Drawing.Size(153, 20)
        Me.txtDeviceID.TabIndex = 70
        '
        'cboDeviceType
        '
        Me.cboDeviceType.FormattingEnabled = True
        Me.cboDeviceType.Location = New System.Drawing.Point(123, 83)
        Me.cboDeviceType.Margin = New System.Windows.Forms.Padding(2)
        Me.cboDeviceType.Name = "cboDeviceType"
        Me.cboDeviceType.Size = New System.Drawing.Size(208, 21)
        Me.cboDeviceType.TabIndex = 68
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(9, 87)
        Me.Label14.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(68, 13)
        Me.Label14.TabIndex = 67
        Me.Label14.Text = "Device Type"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(9, 57)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(58, 13)
        Me.Label13.TabIndex = 65
        Me.Label13.Text = "IP Address"
        '
        'txtIPAddress
        '
        Me.txtIPAddress.Location = New System.Drawing.Point(123, 53)
        Me.txtIPAddress.Name = "txtIPAddress"
        Me.txtIPAddress.Size = New System.Drawing.Size(208, 20)
        Me.txtIPAddress.TabIndex = 66
        '
        'cboHandheld
        '
        Me.cboHandheld.FormattingEnabled = True
        Me.cboHandheld.Location = New System.Drawing.Point(123, 23)
        Me.cboHandheld.Margin = New System.Windows.Forms.Padding(2)
        Me.cboHandheld.Name = "cboHandheld"
        Me.cboHandheld.Size = New System.Drawing.Size(208, 21)
        Me.cboHandheld.TabIndex = 64
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(9, 27)
        Me.Label12.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(93, 13)
        Me.Label12.TabIndex = 63
        Me.Label12.Text = "Handheld To Map"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnOK)
        Me.Panel1.Controls.Add(Me.btnTestConnect)
        Me.Panel1.Controls.Add(Me.btnDefaults)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 505)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(836, 61)
        Me.Panel1.TabIndex = 193
        '
        'frmBioStarDataManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(836, 615)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.chkTestDBConn)
        Me.Controls.Add(Me.chkVerboseAPIData)
        Me.Controls.Add(Me.chkDownloadPictures)
        Me.Controls.Add(Me.chkDownloadFingerprints)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.nudConcurrentThreads)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.txtCertPath)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.cboTemplateType)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lblStatus)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(714, 650)
        Me.Name = "frmBioStarDataManager"
        Me.Text = "BioStar Data Manager Setup"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.nudConcurrentThreads, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblStatus As Label
    Friend WithEvents btnDefaults As Button
    Friend WithEvents btnOK As Button
    Friend WithEvents btnTestConnect As Button
    Friend WithEvents lblServerAddress As Label
    Friend WithEvents txtServerURL As TextBox
    Friend WithEvents txtServerPort As TextBox
    Friend WithEvents lblServerPort As Label
    Friend WithEvents txtSubDomain As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents txtUserID As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents txtPassword As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label4 As Label
    Friend WithEvents txtDatabaseServer As TextBox
    Friend WithEvents txtDbPassword As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents txtDbUser As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents txtdbPort As TextBox
    Friend WithEvents txtDBName As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents cboTemplateType As ComboBox
    Friend WithEvents txtCertPath As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents btnBrowse As Button
    Friend WithEvents Label11 As Label
    Friend WithEvents nudConcurrentThreads As NumericUpDown
    Friend WithEvents chkDownloadFingerprints As CheckBox
    Friend WithEvents chkDownloadPictures As CheckBox
    Friend WithEvents chkVerboseAPIData As CheckBox
    Friend WithEvents chkShowPassword As CheckBox
    Friend WithEvents chkTestDBConn As CheckBox
    Friend WithEvents chkBioStarCloud As CheckBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents Label13 As Label
    Friend WithEvents txtIPAddress As TextBox
    Friend WithEvents cboHandheld As ComboBox
    Friend WithEvents Label12 As Label
    Friend WithEvents cboDeviceType As ComboBox
    Friend WithEvents Label14 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents txtDeviceID As TextBox
    Friend WithEvents btnCreateDevice As Button
    Friend WithEvents Label16 As Label
    Friend WithEvents txtIDIndex As TextBox
    Friend WithEvents cboDeviceGroup As ComboBox
    Friend WithEvents Label17 As Label
    Friend WithEvents Label18 As Label
    Friend WithEvents txtPrefix As TextBox
    Friend WithEvents Panel1 As Panel
End Class
