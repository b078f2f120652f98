Partial Class frmVJ
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVJ))
        Me.cmbProfile = New System.Windows.Forms.ComboBox()
        Me.cmbResolution = New System.Windows.Forms.ComboBox()
        Me.cmbMode = New System.Windows.Forms.ComboBox()
        Me.cmbTv = New System.Windows.Forms.ComboBox()
        Me.cmbAV = New System.Windows.Forms.ComboBox()
        Me.cmbISO = New System.Windows.Forms.ComboBox()
        Me.cmbTray = New System.Windows.Forms.ComboBox()
        Me.txtDestination = New System.Windows.Forms.TextBox()
        Me.cmdBrowse = New System.Windows.Forms.Button()
        Me.EvalWB = New System.Windows.Forms.Button()
        Me.tmrPreview = New System.Windows.Forms.Timer(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cmdCapture = New System.Windows.Forms.Button()
        Me.cmdCapture3D = New System.Windows.Forms.Button()
        Me.cmdAddProfile = New System.Windows.Forms.Button()
        Me.cmdDeleteProfile = New System.Windows.Forms.Button()
        Me.panelCapture = New System.Windows.Forms.Panel()
        Me.butSaveDL = New System.Windows.Forms.Button()
        Me.ButZoomMinus = New System.Windows.Forms.Button()
        Me.butZoomPlus = New System.Windows.Forms.Button()
        Me.txtDL = New System.Windows.Forms.TextBox()
        Me.AutoEnhance2 = New System.Windows.Forms.CheckBox()
        Me.ZoomValue = New System.Windows.Forms.TextBox()
        Me.lblCameraStatus = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.chkLockTransparency = New System.Windows.Forms.CheckBox()
        Me.ChkLockExposure = New System.Windows.Forms.CheckBox()
        Me.AutoEnhance = New System.Windows.Forms.CheckBox()
        Me.FocusValue = New System.Windows.Forms.TextBox()
        Me.chkLockFocus = New System.Windows.Forms.CheckBox()
        Me.AutoFocus = New System.Windows.Forms.CheckBox()
        Me.butSave = New System.Windows.Forms.Button()
        Me.scriptOutput = New System.Windows.Forms.Label()
        Me.txtScript = New System.Windows.Forms.TextBox()
        Me.scrlFocus = New VJControl.ScrollSlow()
        Me.scrlZoom = New VJControl.ScrollSlow()
        Me.txtCopyTo = New System.Windows.Forms.TextBox()
        Me.cmdBrowseCopy = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.butcamS = New System.Windows.Forms.Button()
        Me.Folder1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.tmrConnect = New System.Windows.Forms.Timer(Me.components)
        Me.pnlButtons = New System.Windows.Forms.Panel()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.butCamRight = New System.Windows.Forms.Button()
        Me.butCamLeft = New System.Windows.Forms.Button()
        Me.butCamDown = New System.Windows.Forms.Button()
        Me.butCamUP = New System.Windows.Forms.Button()
        Me.butCamD = New System.Windows.Forms.Button()
        Me.butCamM = New System.Windows.Forms.Button()
        Me.tmrFPS = New System.Windows.Forms.Timer(Me.components)
        Me.tmrKeepAlive = New System.Windows.Forms.Timer(Me.components)
        Me.ChkCurrentOnly = New System.Windows.Forms.CheckBox()
        Me.PanelAuto = New System.Windows.Forms.Panel()
        Me.chkUseVS = New System.Windows.Forms.CheckBox()
        Me.LEDbls = New System.Windows.Forms.PictureBox()
        Me.ScrollLT = New VJControl.ScrollSlow()
        Me.LEDLtop = New System.Windows.Forms.PictureBox()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.lblAutoBL = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.chkRotate = New System.Windows.Forms.CheckBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.MotorV = New System.Windows.Forms.PictureBox()
        Me.MotorH = New System.Windows.Forms.PictureBox()
        Me.LEDbl = New System.Windows.Forms.PictureBox()
        Me.LEDarm = New System.Windows.Forms.PictureBox()
        Me.LEDRight = New System.Windows.Forms.PictureBox()
        Me.LEDLBottom = New System.Windows.Forms.PictureBox()
        Me.ScrollBL = New VJControl.ScrollSlow()
        Me.ScrollMaster = New VJControl.ScrollSlow()
        Me.ScrollLB = New VJControl.ScrollSlow()
        Me.ScrollR = New VJControl.ScrollSlow()
        Me.picLink = New System.Windows.Forms.PictureBox()
        Me.lblCamStop = New System.Windows.Forms.Label()
        Me.lblCamBottom = New System.Windows.Forms.Label()
        Me.lblCamTop = New System.Windows.Forms.Label()
        Me.picPreview = New System.Windows.Forms.PictureBox()
        Me.Worker1 = New System.ComponentModel.BackgroundWorker()
        Me.ThumbView1 = New VJControl.ThumbView()
        Me.panelCapture.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.PanelAuto.SuspendLayout()
        CType(Me.LEDbls, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LEDLtop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MotorV, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MotorH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LEDbl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LEDarm, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LEDRight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LEDLBottom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLink, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmbProfile
        '
        Me.cmbProfile.FormattingEnabled = True
        Me.cmbProfile.Location = New System.Drawing.Point(99, 4)
        Me.cmbProfile.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbProfile.Name = "cmbProfile"
        Me.cmbProfile.Size = New System.Drawing.Size(520, 24)
        Me.cmbProfile.TabIndex = 22
        '
        'cmbResolution
        '
        Me.cmbResolution.FormattingEnabled = True
        Me.cmbResolution.Location = New System.Drawing.Point(99, 144)
        Me.cmbResolution.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbResolution.Name = "cmbResolution"
        Me.cmbResolution.Size = New System.Drawing.Size(616, 24)
        Me.cmbResolution.TabIndex = 23
        '
        'cmbMode
        '
        Me.cmbMode.FormattingEnabled = True
        Me.cmbMode.Location = New System.Drawing.Point(99, 177)
        Me.cmbMode.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbMode.Name = "cmbMode"
        Me.cmbMode.Size = New System.Drawing.Size(429, 24)
        Me.cmbMode.TabIndex = 24
        '
        'cmbTv
        '
        Me.cmbTv.FormattingEnabled = True
        Me.cmbTv.Location = New System.Drawing.Point(99, 210)
        Me.cmbTv.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbTv.Name = "cmbTv"
        Me.cmbTv.Size = New System.Drawing.Size(429, 24)
        Me.cmbTv.TabIndex = 25
        '
        'cmbAV
        '
        Me.cmbAV.FormattingEnabled = True
        Me.cmbAV.Location = New System.Drawing.Point(99, 244)
        Me.cmbAV.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbAV.Name = "cmbAV"
        Me.cmbAV.Size = New System.Drawing.Size(429, 24)
        Me.cmbAV.TabIndex = 26
        '
        'cmbISO
        '
        Me.cmbISO.FormattingEnabled = True
        Me.cmbISO.Location = New System.Drawing.Point(99, 277)
        Me.cmbISO.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbISO.Name = "cmbISO"
        Me.cmbISO.Size = New System.Drawing.Size(429, 24)
        Me.cmbISO.TabIndex = 27
        '
        'cmbTray
        '
        Me.cmbTray.FormattingEnabled = True
        Me.cmbTray.Location = New System.Drawing.Point(99, 310)
        Me.cmbTray.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbTray.Name = "cmbTray"
        Me.cmbTray.Size = New System.Drawing.Size(429, 24)
        Me.cmbTray.TabIndex = 28
        '
        'txtDestination
        '
        Me.txtDestination.Location = New System.Drawing.Point(99, 343)
        Me.txtDestination.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDestination.Name = "txtDestination"
        Me.txtDestination.Size = New System.Drawing.Size(616, 22)
        Me.txtDestination.TabIndex = 29
        '
        'cmdBrowse
        '
        Me.cmdBrowse.Location = New System.Drawing.Point(9, 342)
        Me.cmdBrowse.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.Size = New System.Drawing.Size(81, 25)
        Me.cmdBrowse.TabIndex = 30
        Me.cmdBrowse.Text = "Path"
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'EvalWB
        '
        Me.EvalWB.Location = New System.Drawing.Point(4, 37)
        Me.EvalWB.Margin = New System.Windows.Forms.Padding(4)
        Me.EvalWB.Name = "EvalWB"
        Me.EvalWB.Size = New System.Drawing.Size(33, 25)
        Me.EvalWB.TabIndex = 33
        Me.EvalWB.Text = "WB"
        Me.EvalWB.UseVisualStyleBackColor = True
        '
        'tmrPreview
        '
        Me.tmrPreview.Interval = 500
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 7)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 17)
        Me.Label1.TabIndex = 34
        Me.Label1.Text = "Profile"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Location = New System.Drawing.Point(15, 65)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(44, 17)
        Me.Label2.TabIndex = 35
        Me.Label2.Text = "Zoom"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(9, 148)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(75, 17)
        Me.Label3.TabIndex = 35
        Me.Label3.Text = "Resolution"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(9, 214)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(67, 17)
        Me.Label4.TabIndex = 35
        Me.Label4.Text = "Exposure"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(9, 247)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(63, 17)
        Me.Label5.TabIndex = 35
        Me.Label5.Text = "Aperture"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(9, 181)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(43, 17)
        Me.Label6.TabIndex = 35
        Me.Label6.Text = "Mode"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(9, 281)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(31, 17)
        Me.Label7.TabIndex = 35
        Me.Label7.Text = "ISO"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(9, 314)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(72, 17)
        Me.Label8.TabIndex = 35
        Me.Label8.Text = "Tray/Lens"
        '
        'cmdCapture
        '
        Me.cmdCapture.Location = New System.Drawing.Point(634, 33)
        Me.cmdCapture.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdCapture.Name = "cmdCapture"
        Me.cmdCapture.Size = New System.Drawing.Size(81, 25)
        Me.cmdCapture.TabIndex = 30
        Me.cmdCapture.Text = "Capture"
        Me.cmdCapture.UseVisualStyleBackColor = True
        '
        'cmdCapture3D
        '
        Me.cmdCapture3D.Location = New System.Drawing.Point(545, 33)
        Me.cmdCapture3D.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdCapture3D.Name = "cmdCapture3D"
        Me.cmdCapture3D.Size = New System.Drawing.Size(81, 25)
        Me.cmdCapture3D.TabIndex = 36
        Me.cmdCapture3D.Text = "Cap 3D"
        Me.cmdCapture3D.UseVisualStyleBackColor = True
        '
        'cmdAddProfile
        '
        Me.cmdAddProfile.Location = New System.Drawing.Point(634, 3)
        Me.cmdAddProfile.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdAddProfile.Name = "cmdAddProfile"
        Me.cmdAddProfile.Size = New System.Drawing.Size(39, 25)
        Me.cmdAddProfile.TabIndex = 37
        Me.cmdAddProfile.Text = "+"
        Me.cmdAddProfile.UseVisualStyleBackColor = True
        '
        'cmdDeleteProfile
        '
        Me.cmdDeleteProfile.Location = New System.Drawing.Point(677, 3)
        Me.cmdDeleteProfile.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdDeleteProfile.Name = "cmdDeleteProfile"
        Me.cmdDeleteProfile.Size = New System.Drawing.Size(39, 25)
        Me.cmdDeleteProfile.TabIndex = 38
        Me.cmdDeleteProfile.Text = "-"
        Me.cmdDeleteProfile.UseVisualStyleBackColor = True
        '
        'panelCapture
        '
        Me.panelCapture.Controls.Add(Me.butSaveDL)
        Me.panelCapture.Controls.Add(Me.ButZoomMinus)
        Me.panelCapture.Controls.Add(Me.butZoomPlus)
        Me.panelCapture.Controls.Add(Me.txtDL)
        Me.panelCapture.Controls.Add(Me.AutoEnhance2)
        Me.panelCapture.Controls.Add(Me.ZoomValue)
        Me.panelCapture.Controls.Add(Me.lblCameraStatus)
        Me.panelCapture.Controls.Add(Me.Label10)
        Me.panelCapture.Controls.Add(Me.chkLockTransparency)
        Me.panelCapture.Controls.Add(Me.ChkLockExposure)
        Me.panelCapture.Controls.Add(Me.AutoEnhance)
        Me.panelCapture.Controls.Add(Me.FocusValue)
        Me.panelCapture.Controls.Add(Me.chkLockFocus)
        Me.panelCapture.Controls.Add(Me.AutoFocus)
        Me.panelCapture.Controls.Add(Me.cmdCapture3D)
        Me.panelCapture.Controls.Add(Me.butSave)
        Me.panelCapture.Controls.Add(Me.scriptOutput)
        Me.panelCapture.Controls.Add(Me.txtScript)
        Me.panelCapture.Controls.Add(Me.scrlFocus)
        Me.panelCapture.Controls.Add(Me.scrlZoom)
        Me.panelCapture.Controls.Add(Me.cmbTv)
        Me.panelCapture.Controls.Add(Me.cmdDeleteProfile)
        Me.panelCapture.Controls.Add(Me.cmdAddProfile)
        Me.panelCapture.Controls.Add(Me.cmbProfile)
        Me.panelCapture.Controls.Add(Me.cmbResolution)
        Me.panelCapture.Controls.Add(Me.Label6)
        Me.panelCapture.Controls.Add(Me.cmbMode)
        Me.panelCapture.Controls.Add(Me.Label8)
        Me.panelCapture.Controls.Add(Me.cmbAV)
        Me.panelCapture.Controls.Add(Me.Label7)
        Me.panelCapture.Controls.Add(Me.cmbISO)
        Me.panelCapture.Controls.Add(Me.Label5)
        Me.panelCapture.Controls.Add(Me.cmbTray)
        Me.panelCapture.Controls.Add(Me.Label4)
        Me.panelCapture.Controls.Add(Me.txtCopyTo)
        Me.panelCapture.Controls.Add(Me.txtDestination)
        Me.panelCapture.Controls.Add(Me.Label3)
        Me.panelCapture.Controls.Add(Me.cmdBrowseCopy)
        Me.panelCapture.Controls.Add(Me.Label9)
        Me.panelCapture.Controls.Add(Me.cmdBrowse)
        Me.panelCapture.Controls.Add(Me.Label2)
        Me.panelCapture.Controls.Add(Me.cmdCapture)
        Me.panelCapture.Controls.Add(Me.Label1)
        Me.panelCapture.Controls.Add(Me.EvalWB)
        Me.panelCapture.Enabled = False
        Me.panelCapture.Location = New System.Drawing.Point(7, 378)
        Me.panelCapture.Margin = New System.Windows.Forms.Padding(4)
        Me.panelCapture.Name = "panelCapture"
        Me.panelCapture.Size = New System.Drawing.Size(720, 452)
        Me.panelCapture.TabIndex = 39
        '
        'butSaveDL
        '
        Me.butSaveDL.Location = New System.Drawing.Point(495, 177)
        Me.butSaveDL.Margin = New System.Windows.Forms.Padding(4)
        Me.butSaveDL.Name = "butSaveDL"
        Me.butSaveDL.Size = New System.Drawing.Size(33, 24)
        Me.butSaveDL.TabIndex = 54
        Me.butSaveDL.Text = "S"
        Me.butSaveDL.UseVisualStyleBackColor = True
        Me.butSaveDL.Visible = False
        '
        'ButZoomMinus
        '
        Me.ButZoomMinus.Location = New System.Drawing.Point(676, 66)
        Me.ButZoomMinus.Margin = New System.Windows.Forms.Padding(4)
        Me.ButZoomMinus.Name = "ButZoomMinus"
        Me.ButZoomMinus.Size = New System.Drawing.Size(39, 25)
        Me.ButZoomMinus.TabIndex = 53
        Me.ButZoomMinus.Text = "-"
        Me.ButZoomMinus.UseVisualStyleBackColor = True
        '
        'butZoomPlus
        '
        Me.butZoomPlus.Location = New System.Drawing.Point(634, 65)
        Me.butZoomPlus.Margin = New System.Windows.Forms.Padding(4)
        Me.butZoomPlus.Name = "butZoomPlus"
        Me.butZoomPlus.Size = New System.Drawing.Size(39, 25)
        Me.butZoomPlus.TabIndex = 52
        Me.butZoomPlus.Text = "+"
        Me.butZoomPlus.UseVisualStyleBackColor = True
        '
        'txtDL
        '
        Me.txtDL.Location = New System.Drawing.Point(335, 177)
        Me.txtDL.Name = "txtDL"
        Me.txtDL.Size = New System.Drawing.Size(149, 22)
        Me.txtDL.TabIndex = 51
        Me.txtDL.Visible = False
        '
        'AutoEnhance2
        '
        Me.AutoEnhance2.AutoSize = True
        Me.AutoEnhance2.Checked = True
        Me.AutoEnhance2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AutoEnhance2.Location = New System.Drawing.Point(545, 214)
        Me.AutoEnhance2.Margin = New System.Windows.Forms.Padding(4)
        Me.AutoEnhance2.Name = "AutoEnhance2"
        Me.AutoEnhance2.Size = New System.Drawing.Size(141, 21)
        Me.AutoEnhance2.TabIndex = 50
        Me.AutoEnhance2.Text = "Auto Transparent"
        Me.AutoEnhance2.UseVisualStyleBackColor = True
        '
        'ZoomValue
        '
        Me.ZoomValue.BackColor = System.Drawing.SystemColors.Control
        Me.ZoomValue.Location = New System.Drawing.Point(68, 62)
        Me.ZoomValue.Margin = New System.Windows.Forms.Padding(4)
        Me.ZoomValue.Name = "ZoomValue"
        Me.ZoomValue.Size = New System.Drawing.Size(32, 22)
        Me.ZoomValue.TabIndex = 49
        Me.ZoomValue.Text = "0"
        Me.ZoomValue.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblCameraStatus
        '
        Me.lblCameraStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCameraStatus.ForeColor = System.Drawing.Color.Blue
        Me.lblCameraStatus.Location = New System.Drawing.Point(127, 401)
        Me.lblCameraStatus.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCameraStatus.Name = "lblCameraStatus"
        Me.lblCameraStatus.Size = New System.Drawing.Size(492, 51)
        Me.lblCameraStatus.TabIndex = 41
        Me.lblCameraStatus.Text = "Trying to detect Device - Ensure that it is on"
        Me.lblCameraStatus.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(95, 41)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(38, 17)
        Me.Label10.TabIndex = 48
        Me.Label10.Text = "Lock"
        '
        'chkLockTransparency
        '
        Me.chkLockTransparency.AutoSize = True
        Me.chkLockTransparency.Location = New System.Drawing.Point(308, 41)
        Me.chkLockTransparency.Margin = New System.Windows.Forms.Padding(4)
        Me.chkLockTransparency.Name = "chkLockTransparency"
        Me.chkLockTransparency.Size = New System.Drawing.Size(118, 21)
        Me.chkLockTransparency.TabIndex = 47
        Me.chkLockTransparency.Text = "Transparency"
        Me.chkLockTransparency.UseVisualStyleBackColor = True
        '
        'ChkLockExposure
        '
        Me.ChkLockExposure.AutoSize = True
        Me.ChkLockExposure.Location = New System.Drawing.Point(231, 41)
        Me.ChkLockExposure.Margin = New System.Windows.Forms.Padding(4)
        Me.ChkLockExposure.Name = "ChkLockExposure"
        Me.ChkLockExposure.Size = New System.Drawing.Size(53, 21)
        Me.ChkLockExposure.TabIndex = 47
        Me.ChkLockExposure.Text = "Exp"
        Me.ChkLockExposure.UseVisualStyleBackColor = True
        '
        'AutoEnhance
        '
        Me.AutoEnhance.AutoSize = True
        Me.AutoEnhance.Checked = True
        Me.AutoEnhance.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AutoEnhance.Location = New System.Drawing.Point(545, 180)
        Me.AutoEnhance.Margin = New System.Windows.Forms.Padding(4)
        Me.AutoEnhance.Name = "AutoEnhance"
        Me.AutoEnhance.Size = New System.Drawing.Size(119, 21)
        Me.AutoEnhance.TabIndex = 46
        Me.AutoEnhance.Text = "Auto Enhance"
        Me.AutoEnhance.UseVisualStyleBackColor = True
        '
        'FocusValue
        '
        Me.FocusValue.Location = New System.Drawing.Point(124, 108)
        Me.FocusValue.Margin = New System.Windows.Forms.Padding(4)
        Me.FocusValue.Name = "FocusValue"
        Me.FocusValue.Size = New System.Drawing.Size(98, 22)
        Me.FocusValue.TabIndex = 45
        '
        'chkLockFocus
        '
        Me.chkLockFocus.AutoSize = True
        Me.chkLockFocus.Location = New System.Drawing.Point(149, 41)
        Me.chkLockFocus.Margin = New System.Windows.Forms.Padding(4)
        Me.chkLockFocus.Name = "chkLockFocus"
        Me.chkLockFocus.Size = New System.Drawing.Size(68, 21)
        Me.chkLockFocus.TabIndex = 43
        Me.chkLockFocus.Text = "Focus"
        Me.chkLockFocus.UseVisualStyleBackColor = True
        '
        'AutoFocus
        '
        Me.AutoFocus.AutoSize = True
        Me.AutoFocus.Checked = True
        Me.AutoFocus.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AutoFocus.Location = New System.Drawing.Point(13, 111)
        Me.AutoFocus.Margin = New System.Windows.Forms.Padding(4)
        Me.AutoFocus.Name = "AutoFocus"
        Me.AutoFocus.Size = New System.Drawing.Size(97, 21)
        Me.AutoFocus.TabIndex = 44
        Me.AutoFocus.Text = "AutoFocus"
        Me.AutoFocus.UseVisualStyleBackColor = True
        '
        'butSave
        '
        Me.butSave.Location = New System.Drawing.Point(39, 37)
        Me.butSave.Margin = New System.Windows.Forms.Padding(4)
        Me.butSave.Name = "butSave"
        Me.butSave.Size = New System.Drawing.Size(33, 25)
        Me.butSave.TabIndex = 42
        Me.butSave.Text = "Save"
        Me.butSave.UseVisualStyleBackColor = True
        '
        'scriptOutput
        '
        Me.scriptOutput.AutoSize = True
        Me.scriptOutput.Location = New System.Drawing.Point(179, 255)
        Me.scriptOutput.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.scriptOutput.Name = "scriptOutput"
        Me.scriptOutput.Size = New System.Drawing.Size(0, 17)
        Me.scriptOutput.TabIndex = 41
        '
        'txtScript
        '
        Me.txtScript.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtScript.Location = New System.Drawing.Point(149, 213)
        Me.txtScript.Margin = New System.Windows.Forms.Padding(4)
        Me.txtScript.Multiline = True
        Me.txtScript.Name = "txtScript"
        Me.txtScript.Size = New System.Drawing.Size(335, 103)
        Me.txtScript.TabIndex = 40
        Me.txtScript.Visible = False
        '
        'scrlFocus
        '
        Me.scrlFocus.delayValue = 500
        Me.scrlFocus.Enabled = False
        Me.scrlFocus.LargeChange = 1000
        Me.scrlFocus.Location = New System.Drawing.Point(231, 105)
        Me.scrlFocus.Margin = New System.Windows.Forms.Padding(5)
        Me.scrlFocus.Max = 7000
        Me.scrlFocus.Min = 100
        Me.scrlFocus.Name = "scrlFocus"
        Me.scrlFocus.Size = New System.Drawing.Size(484, 32)
        Me.scrlFocus.SmallChange = 100
        Me.scrlFocus.TabIndex = 39
        Me.scrlFocus.value = 1000
        '
        'scrlZoom
        '
        Me.scrlZoom.delayValue = 500
        Me.scrlZoom.LargeChange = 1
        Me.scrlZoom.Location = New System.Drawing.Point(99, 60)
        Me.scrlZoom.Margin = New System.Windows.Forms.Padding(5)
        Me.scrlZoom.Max = 22
        Me.scrlZoom.Min = 0
        Me.scrlZoom.Name = "scrlZoom"
        Me.scrlZoom.Size = New System.Drawing.Size(540, 32)
        Me.scrlZoom.SmallChange = 1
        Me.scrlZoom.TabIndex = 39
        Me.scrlZoom.value = 0
        '
        'txtCopyTo
        '
        Me.txtCopyTo.Location = New System.Drawing.Point(99, 375)
        Me.txtCopyTo.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCopyTo.Name = "txtCopyTo"
        Me.txtCopyTo.Size = New System.Drawing.Size(616, 22)
        Me.txtCopyTo.TabIndex = 29
        '
        'cmdBrowseCopy
        '
        Me.cmdBrowseCopy.Location = New System.Drawing.Point(9, 374)
        Me.cmdBrowseCopy.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdBrowseCopy.Name = "cmdBrowseCopy"
        Me.cmdBrowseCopy.Size = New System.Drawing.Size(81, 25)
        Me.cmdBrowseCopy.TabIndex = 30
        Me.cmdBrowseCopy.Text = "Copy"
        Me.cmdBrowseCopy.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(15, 121)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(0, 17)
        Me.Label9.TabIndex = 35
        '
        'butcamS
        '
        Me.butcamS.Location = New System.Drawing.Point(7, 11)
        Me.butcamS.Margin = New System.Windows.Forms.Padding(4)
        Me.butcamS.Name = "butcamS"
        Me.butcamS.Size = New System.Drawing.Size(41, 25)
        Me.butcamS.TabIndex = 33
        Me.butcamS.Text = "S"
        Me.butcamS.UseVisualStyleBackColor = True
        '
        'tmrConnect
        '
        Me.tmrConnect.Enabled = True
        Me.tmrConnect.Interval = 500
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.Button2)
        Me.pnlButtons.Controls.Add(Me.Button1)
        Me.pnlButtons.Controls.Add(Me.butCamRight)
        Me.pnlButtons.Controls.Add(Me.butCamLeft)
        Me.pnlButtons.Controls.Add(Me.butCamDown)
        Me.pnlButtons.Controls.Add(Me.butCamUP)
        Me.pnlButtons.Controls.Add(Me.butCamD)
        Me.pnlButtons.Controls.Add(Me.butCamM)
        Me.pnlButtons.Controls.Add(Me.butcamS)
        Me.pnlButtons.Location = New System.Drawing.Point(774, 58)
        Me.pnlButtons.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(480, 66)
        Me.pnlButtons.TabIndex = 42
        Me.pnlButtons.Visible = False
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(385, 37)
        Me.Button2.Margin = New System.Windows.Forms.Padding(4)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(81, 26)
        Me.Button2.TabIndex = 49
        Me.Button2.Text = "Reset"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(385, 11)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(81, 25)
        Me.Button1.TabIndex = 43
        Me.Button1.Text = "test"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'butCamRight
        '
        Me.butCamRight.Location = New System.Drawing.Point(253, 11)
        Me.butCamRight.Margin = New System.Windows.Forms.Padding(4)
        Me.butCamRight.Name = "butCamRight"
        Me.butCamRight.Size = New System.Drawing.Size(41, 25)
        Me.butCamRight.TabIndex = 34
        Me.butCamRight.Text = ">"
        Me.butCamRight.UseVisualStyleBackColor = True
        '
        'butCamLeft
        '
        Me.butCamLeft.Location = New System.Drawing.Point(204, 11)
        Me.butCamLeft.Margin = New System.Windows.Forms.Padding(4)
        Me.butCamLeft.Name = "butCamLeft"
        Me.butCamLeft.Size = New System.Drawing.Size(41, 25)
        Me.butCamLeft.TabIndex = 33
        Me.butCamLeft.Text = "<"
        Me.butCamLeft.UseVisualStyleBackColor = True
        '
        'butCamDown
        '
        Me.butCamDown.Location = New System.Drawing.Point(155, 11)
        Me.butCamDown.Margin = New System.Windows.Forms.Padding(4)
        Me.butCamDown.Name = "butCamDown"
        Me.butCamDown.Size = New System.Drawing.Size(41, 25)
        Me.butCamDown.TabIndex = 34
        Me.butCamDown.Text = "v"
        Me.butCamDown.UseVisualStyleBackColor = True
        '
        'butCamUP
        '
        Me.butCamUP.Location = New System.Drawing.Point(105, 11)
        Me.butCamUP.Margin = New System.Windows.Forms.Padding(4)
        Me.butCamUP.Name = "butCamUP"
        Me.butCamUP.Size = New System.Drawing.Size(41, 25)
        Me.butCamUP.TabIndex = 33
        Me.butCamUP.Text = "^"
        Me.butCamUP.UseVisualStyleBackColor = True
        '
        'butCamD
        '
        Me.butCamD.Location = New System.Drawing.Point(56, 11)
        Me.butCamD.Margin = New System.Windows.Forms.Padding(4)
        Me.butCamD.Name = "butCamD"
        Me.butCamD.Size = New System.Drawing.Size(41, 25)
        Me.butCamD.TabIndex = 34
        Me.butCamD.Text = "D"
        Me.butCamD.UseVisualStyleBackColor = True
        '
        'butCamM
        '
        Me.butCamM.Location = New System.Drawing.Point(7, 38)
        Me.butCamM.Margin = New System.Windows.Forms.Padding(4)
        Me.butCamM.Name = "butCamM"
        Me.butCamM.Size = New System.Drawing.Size(41, 25)
        Me.butCamM.TabIndex = 33
        Me.butCamM.Text = "m"
        Me.butCamM.UseVisualStyleBackColor = True
        '
        'tmrFPS
        '
        Me.tmrFPS.Interval = 1000
        '
        'tmrKeepAlive
        '
        Me.tmrKeepAlive.Interval = 20000
        '
        'ChkCurrentOnly
        '
        Me.ChkCurrentOnly.AutoSize = True
        Me.ChkCurrentOnly.Checked = True
        Me.ChkCurrentOnly.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkCurrentOnly.Location = New System.Drawing.Point(735, 5)
        Me.ChkCurrentOnly.Margin = New System.Windows.Forms.Padding(4)
        Me.ChkCurrentOnly.Name = "ChkCurrentOnly"
        Me.ChkCurrentOnly.Size = New System.Drawing.Size(369, 21)
        Me.ChkCurrentOnly.TabIndex = 47
        Me.ChkCurrentOnly.Text = "Show Thumbnails From Current Session Only (Faster)"
        Me.ChkCurrentOnly.UseVisualStyleBackColor = True
        '
        'PanelAuto
        '
        Me.PanelAuto.Controls.Add(Me.chkUseVS)
        Me.PanelAuto.Controls.Add(Me.LEDbls)
        Me.PanelAuto.Controls.Add(Me.ScrollLT)
        Me.PanelAuto.Controls.Add(Me.LEDLtop)
        Me.PanelAuto.Controls.Add(Me.lblStatus)
        Me.PanelAuto.Controls.Add(Me.lblAutoBL)
        Me.PanelAuto.Controls.Add(Me.Label11)
        Me.PanelAuto.Controls.Add(Me.chkRotate)
        Me.PanelAuto.Controls.Add(Me.PictureBox2)
        Me.PanelAuto.Controls.Add(Me.MotorV)
        Me.PanelAuto.Controls.Add(Me.MotorH)
        Me.PanelAuto.Controls.Add(Me.LEDbl)
        Me.PanelAuto.Controls.Add(Me.LEDarm)
        Me.PanelAuto.Controls.Add(Me.LEDRight)
        Me.PanelAuto.Controls.Add(Me.LEDLBottom)
        Me.PanelAuto.Controls.Add(Me.ScrollBL)
        Me.PanelAuto.Controls.Add(Me.ScrollMaster)
        Me.PanelAuto.Controls.Add(Me.ScrollLB)
        Me.PanelAuto.Controls.Add(Me.ScrollR)
        Me.PanelAuto.Controls.Add(Me.picLink)
        Me.PanelAuto.Controls.Add(Me.lblCamStop)
        Me.PanelAuto.Controls.Add(Me.lblCamBottom)
        Me.PanelAuto.Controls.Add(Me.lblCamTop)
        Me.PanelAuto.Location = New System.Drawing.Point(7, 5)
        Me.PanelAuto.Name = "PanelAuto"
        Me.PanelAuto.Size = New System.Drawing.Size(732, 370)
        Me.PanelAuto.TabIndex = 51
        '
        'chkUseVS
        '
        Me.chkUseVS.AutoSize = True
        Me.chkUseVS.Location = New System.Drawing.Point(649, 298)
        Me.chkUseVS.Name = "chkUseVS"
        Me.chkUseVS.Size = New System.Drawing.Size(73, 21)
        Me.chkUseVS.TabIndex = 72
        Me.chkUseVS.Text = "UseVS"
        Me.chkUseVS.UseVisualStyleBackColor = True
        '
        'LEDbls
        '
        Me.LEDbls.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.LEDbls.Location = New System.Drawing.Point(124, 53)
        Me.LEDbls.Name = "LEDbls"
        Me.LEDbls.Size = New System.Drawing.Size(10, 282)
        Me.LEDbls.TabIndex = 71
        Me.LEDbls.TabStop = False
        '
        'ScrollLT
        '
        Me.ScrollLT.delayValue = 500
        Me.ScrollLT.LargeChange = 75
        Me.ScrollLT.Location = New System.Drawing.Point(28, 126)
        Me.ScrollLT.Margin = New System.Windows.Forms.Padding(5)
        Me.ScrollLT.Max = 255
        Me.ScrollLT.Min = 0
        Me.ScrollLT.Name = "ScrollLT"
        Me.ScrollLT.Size = New System.Drawing.Size(102, 32)
        Me.ScrollLT.SmallChange = 10
        Me.ScrollLT.TabIndex = 54
        Me.ScrollLT.value = 0
        '
        'LEDLtop
        '
        Me.LEDLtop.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.LEDLtop.Location = New System.Drawing.Point(53, 62)
        Me.LEDLtop.Name = "LEDLtop"
        Me.LEDLtop.Size = New System.Drawing.Size(42, 40)
        Me.LEDLtop.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.LEDLtop.TabIndex = 59
        Me.LEDLtop.TabStop = False
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.lblStatus.Location = New System.Drawing.Point(-4, 0)
        Me.lblStatus.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(129, 16)
        Me.lblStatus.TabIndex = 63
        Me.lblStatus.Tag = "0"
        Me.lblStatus.Text = "No Auto (Click Here)"
        '
        'lblAutoBL
        '
        Me.lblAutoBL.AutoSize = True
        Me.lblAutoBL.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAutoBL.Location = New System.Drawing.Point(403, 343)
        Me.lblAutoBL.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblAutoBL.Name = "lblAutoBL"
        Me.lblAutoBL.Size = New System.Drawing.Size(102, 18)
        Me.lblAutoBL.TabIndex = 53
        Me.lblAutoBL.Text = "BG Value: 100"
        Me.lblAutoBL.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(641, 13)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(61, 17)
        Me.Label11.TabIndex = 70
        Me.Label11.Text = "CamTop"
        Me.Label11.Visible = False
        '
        'chkRotate
        '
        Me.chkRotate.AutoSize = True
        Me.chkRotate.Location = New System.Drawing.Point(648, 346)
        Me.chkRotate.Name = "chkRotate"
        Me.chkRotate.Size = New System.Drawing.Size(72, 21)
        Me.chkRotate.TabIndex = 69
        Me.chkRotate.Text = "Rotate"
        Me.chkRotate.UseVisualStyleBackColor = True
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.PictureBox2.Location = New System.Drawing.Point(491, 5)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(42, 28)
        Me.PictureBox2.TabIndex = 66
        Me.PictureBox2.TabStop = False
        Me.PictureBox2.Visible = False
        '
        'MotorV
        '
        Me.MotorV.BackColor = System.Drawing.Color.Olive
        Me.MotorV.Location = New System.Drawing.Point(354, 5)
        Me.MotorV.Name = "MotorV"
        Me.MotorV.Size = New System.Drawing.Size(42, 28)
        Me.MotorV.TabIndex = 65
        Me.MotorV.TabStop = False
        '
        'MotorH
        '
        Me.MotorH.BackColor = System.Drawing.Color.Olive
        Me.MotorH.Location = New System.Drawing.Point(354, 336)
        Me.MotorH.Name = "MotorH"
        Me.MotorH.Size = New System.Drawing.Size(42, 28)
        Me.MotorH.TabIndex = 64
        Me.MotorH.TabStop = False
        '
        'LEDbl
        '
        Me.LEDbl.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.LEDbl.Location = New System.Drawing.Point(135, 342)
        Me.LEDbl.Name = "LEDbl"
        Me.LEDbl.Size = New System.Drawing.Size(480, 22)
        Me.LEDbl.TabIndex = 62
        Me.LEDbl.TabStop = False
        '
        'LEDarm
        '
        Me.LEDarm.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.LEDarm.Location = New System.Drawing.Point(308, 11)
        Me.LEDarm.Name = "LEDarm"
        Me.LEDarm.Size = New System.Drawing.Size(134, 22)
        Me.LEDarm.TabIndex = 61
        Me.LEDarm.TabStop = False
        '
        'LEDRight
        '
        Me.LEDRight.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.LEDRight.Location = New System.Drawing.Point(651, 62)
        Me.LEDRight.Name = "LEDRight"
        Me.LEDRight.Size = New System.Drawing.Size(42, 40)
        Me.LEDRight.TabIndex = 60
        Me.LEDRight.TabStop = False
        '
        'LEDLBottom
        '
        Me.LEDLBottom.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.LEDLBottom.Location = New System.Drawing.Point(53, 210)
        Me.LEDLBottom.Name = "LEDLBottom"
        Me.LEDLBottom.Size = New System.Drawing.Size(42, 40)
        Me.LEDLBottom.TabIndex = 67
        Me.LEDLBottom.TabStop = False
        '
        'ScrollBL
        '
        Me.ScrollBL.delayValue = 500
        Me.ScrollBL.LargeChange = 75
        Me.ScrollBL.Location = New System.Drawing.Point(23, 336)
        Me.ScrollBL.Margin = New System.Windows.Forms.Padding(5)
        Me.ScrollBL.Max = 255
        Me.ScrollBL.Min = 0
        Me.ScrollBL.Name = "ScrollBL"
        Me.ScrollBL.Size = New System.Drawing.Size(102, 32)
        Me.ScrollBL.SmallChange = 10
        Me.ScrollBL.TabIndex = 58
        Me.ScrollBL.value = 0
        '
        'ScrollMaster
        '
        Me.ScrollMaster.delayValue = 500
        Me.ScrollMaster.LargeChange = 75
        Me.ScrollMaster.Location = New System.Drawing.Point(622, 258)
        Me.ScrollMaster.Margin = New System.Windows.Forms.Padding(5)
        Me.ScrollMaster.Max = 255
        Me.ScrollMaster.Min = 0
        Me.ScrollMaster.Name = "ScrollMaster"
        Me.ScrollMaster.Size = New System.Drawing.Size(102, 32)
        Me.ScrollMaster.SmallChange = 10
        Me.ScrollMaster.TabIndex = 57
        Me.ScrollMaster.value = 0
        '
        'ScrollLB
        '
        Me.ScrollLB.delayValue = 500
        Me.ScrollLB.LargeChange = 75
        Me.ScrollLB.Location = New System.Drawing.Point(23, 258)
        Me.ScrollLB.Margin = New System.Windows.Forms.Padding(5)
        Me.ScrollLB.Max = 255
        Me.ScrollLB.Min = 0
        Me.ScrollLB.Name = "ScrollLB"
        Me.ScrollLB.Size = New System.Drawing.Size(102, 32)
        Me.ScrollLB.SmallChange = 10
        Me.ScrollLB.TabIndex = 56
        Me.ScrollLB.value = 0
        '
        'ScrollR
        '
        Me.ScrollR.delayValue = 500
        Me.ScrollR.LargeChange = 75
        Me.ScrollR.Location = New System.Drawing.Point(622, 110)
        Me.ScrollR.Margin = New System.Windows.Forms.Padding(5)
        Me.ScrollR.Max = 255
        Me.ScrollR.Min = 0
        Me.ScrollR.Name = "ScrollR"
        Me.ScrollR.Size = New System.Drawing.Size(102, 32)
        Me.ScrollR.SmallChange = 10
        Me.ScrollR.TabIndex = 55
        Me.ScrollR.value = 0
        '
        'picLink
        '
        Me.picLink.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picLink.Location = New System.Drawing.Point(73, 88)
        Me.picLink.Name = "picLink"
        Me.picLink.Size = New System.Drawing.Size(605, 183)
        Me.picLink.TabIndex = 68
        Me.picLink.TabStop = False
        '
        'lblCamStop
        '
        Me.lblCamStop.AutoSize = True
        Me.lblCamStop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCamStop.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCamStop.Location = New System.Drawing.Point(259, 11)
        Me.lblCamStop.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCamStop.Name = "lblCamStop"
        Me.lblCamStop.Size = New System.Drawing.Size(41, 20)
        Me.lblCamStop.TabIndex = 52
        Me.lblCamStop.Text = "Stop"
        '
        'lblCamBottom
        '
        Me.lblCamBottom.AutoSize = True
        Me.lblCamBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCamBottom.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCamBottom.Location = New System.Drawing.Point(151, 11)
        Me.lblCamBottom.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCamBottom.Name = "lblCamBottom"
        Me.lblCamBottom.Size = New System.Drawing.Size(91, 20)
        Me.lblCamBottom.TabIndex = 53
        Me.lblCamBottom.Text = "CamBottom"
        '
        'lblCamTop
        '
        Me.lblCamTop.AutoSize = True
        Me.lblCamTop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCamTop.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCamTop.Location = New System.Drawing.Point(557, 11)
        Me.lblCamTop.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCamTop.Name = "lblCamTop"
        Me.lblCamTop.Size = New System.Drawing.Size(68, 20)
        Me.lblCamTop.TabIndex = 51
        Me.lblCamTop.Text = "CamTop"
        '
        'picPreview
        '
        Me.picPreview.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.picPreview.Location = New System.Drawing.Point(142, 45)
        Me.picPreview.Margin = New System.Windows.Forms.Padding(4)
        Me.picPreview.Name = "picPreview"
        Me.picPreview.Size = New System.Drawing.Size(480, 295)
        Me.picPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picPreview.TabIndex = 52
        Me.picPreview.TabStop = False
        '
        'ThumbView1
        '
        Me.ThumbView1.HideSelection = False
        Me.ThumbView1.Location = New System.Drawing.Point(735, 34)
        Me.ThumbView1.Margin = New System.Windows.Forms.Padding(4)
        Me.ThumbView1.Name = "ThumbView1"
        Me.ThumbView1.OwnerDraw = True
        Me.ThumbView1.Size = New System.Drawing.Size(529, 726)
        Me.ThumbView1.TabIndex = 40
        Me.ThumbView1.TBDataBase = Nothing
        Me.ThumbView1.TileSize = New System.Drawing.Size(160, 120)
        Me.ThumbView1.UseCompatibleStateImageBehavior = False
        Me.ThumbView1.View = System.Windows.Forms.View.Tile
        '
        'frmVJ
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1334, 840)
        Me.Controls.Add(Me.picPreview)
        Me.Controls.Add(Me.ChkCurrentOnly)
        Me.Controls.Add(Me.ThumbView1)
        Me.Controls.Add(Me.PanelAuto)
        Me.Controls.Add(Me.pnlButtons)
        Me.Controls.Add(Me.panelCapture)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmVJ"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "VirtuaJewel 3D"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.panelCapture.ResumeLayout(False)
        Me.panelCapture.PerformLayout()
        Me.pnlButtons.ResumeLayout(False)
        Me.PanelAuto.ResumeLayout(False)
        Me.PanelAuto.PerformLayout()
        CType(Me.LEDbls, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LEDLtop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MotorV, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MotorH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LEDbl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LEDarm, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LEDRight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LEDLBottom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLink, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picPreview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
