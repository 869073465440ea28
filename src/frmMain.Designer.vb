Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.GrpModbus = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cmbComPorts = New System.Windows.Forms.ComboBox()
        Me.chkHSMode = New System.Windows.Forms.CheckBox()
        Me.btnConnect = New System.Windows.Forms.Button()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.LblHearBeat = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.CmbSlaveAddress = New System.Windows.Forms.ComboBox()
        Me.BtnSearchAvailableSlaves = New System.Windows.Forms.Button()
        Me.BtnStopSearch = New System.Windows.Forms.Button()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.cmbAvailableSlaves = New System.Windows.Forms.ComboBox()
        Me.lblSlaveSearchDisplay = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.CmbPollDelay = New System.Windows.Forms.ComboBox()
        Me.grpParams = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TxtPP_Gain = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TxtPIGain = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TxtPFFGain = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.TxtSLVAddr = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TxtEncPPR = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TxtMotionSpeed = New System.Windows.Forms.TextBox()
        Me.BtnSpeedMinus = New System.Windows.Forms.Button()
        Me.BtnSpeedPlus = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TxtMotionAcceleration = New System.Windows.Forms.TextBox()
        Me.BtnAccMinus = New System.Windows.Forms.Button()
        Me.BtnAccPlus = New System.Windows.Forms.Button()
        Me.btnReadParams = New System.Windows.Forms.Button()
        Me.btnWriteParams = New System.Windows.Forms.Button()
        Me.btnResetDefaults = New System.Windows.Forms.Button()
        Me.grpStreamData = New System.Windows.Forms.GroupBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.lblCurrentPosition = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.lblSpeed = New System.Windows.Forms.Label()
        Me.grpModeSelection = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmbModeSelection = New System.Windows.Forms.ComboBox()
        Me.btnEnableDisableMotor = New System.Windows.Forms.Button()
        Me.btnRestartDrive = New System.Windows.Forms.Button()
        Me.GrpMotion = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtMSteps = New System.Windows.Forms.TextBox()
        Me.btnMCommand = New System.Windows.Forms.Button()
        Me.btnNegM = New System.Windows.Forms.Button()
        Me.btnMN4000 = New System.Windows.Forms.Button()
        Me.btnMN1000 = New System.Windows.Forms.Button()
        Me.btnMN100 = New System.Windows.Forms.Button()
        Me.btnM100 = New System.Windows.Forms.Button()
        Me.btnM1000 = New System.Windows.Forms.Button()
        Me.btnM4000 = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TxtAbsolutePositionCommand = New System.Windows.Forms.TextBox()
        Me.BtnGoToAbsolutePosition = New System.Windows.Forms.Button()
        Me.btnGoHome = New System.Windows.Forms.Button()
        Me.BtnSetHome = New System.Windows.Forms.Button()
        Me.BtnJogMinus = New System.Windows.Forms.Button()
        Me.BtnJogPlus = New System.Windows.Forms.Button()
        Me.BtnStop = New System.Windows.Forms.Button()
        Me.BtnEStop = New System.Windows.Forms.Button()
        Me.grpSpeedControl = New System.Windows.Forms.GroupBox()
        Me.btnChangeDirection = New System.Windows.Forms.Button()
        Me.lblAnalogMode = New System.Windows.Forms.Label()
        Me.lblModbusError = New System.Windows.Forms.Label()
        Me.lblDBG = New System.Windows.Forms.Label()
        Me.lblInputControlByte = New System.Windows.Forms.Label()
        Me.lblInputModeByte = New System.Windows.Forms.Label()
        Me.PBoxRhinoMc = New System.Windows.Forms.PictureBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenSettingsFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveSettingsToFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ParametersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReadParametersFromDriveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WriteParametersToDriveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResetParametersToDefaultToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EnableTooltipHelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UserManualToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UserMaualOnlineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.StatusBar = New System.Windows.Forms.ToolStripStatusLabel()
        Me.cmbSpeedScale = New System.Windows.Forms.ToolStripComboBox()
        Me.cmbPositionErrScale = New System.Windows.Forms.ToolStripComboBox()
        Me.cmbEncoderPosScale = New System.Windows.Forms.ToolStripComboBox()
        Me.cmbCurrentScale = New System.Windows.Forms.ToolStripComboBox()
        Me.cmbGraphScale = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuSaveGraph = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveDlg = New System.Windows.Forms.SaveFileDialog()
        Me.OpenDlg = New System.Windows.Forms.OpenFileDialog()
        Me.ctxMnu1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.tmrWriteEnd = New System.Windows.Forms.Timer(Me.components)
        Me.tmrTemp = New System.Windows.Forms.Timer(Me.components)
        Me.TmrMotionTest = New System.Windows.Forms.Timer(Me.components)
        Me.TmrMsgOk = New System.Windows.Forms.Timer(Me.components)
        Me.Modbus = New AxMBAXPLib.AxMbaxp()
        Me.GrpModbus.SuspendLayout()
        Me.grpParams.SuspendLayout()
        Me.grpStreamData.SuspendLayout()
        Me.grpModeSelection.SuspendLayout()
        Me.GrpMotion.SuspendLayout()
        Me.grpSpeedControl.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.ctxMnu1.SuspendLayout()
        CType(Me.PBoxRhinoMc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GrpModbus
        '
        Me.GrpModbus.Controls.Add(Me.Label10)
        Me.GrpModbus.Controls.Add(Me.cmbComPorts)
        Me.GrpModbus.Controls.Add(Me.chkHSMode)
        Me.GrpModbus.Controls.Add(Me.btnConnect)
        Me.GrpModbus.Controls.Add(Me.lblStatus)
        Me.GrpModbus.Controls.Add(Me.LblHearBeat)
        Me.GrpModbus.Controls.Add(Me.Label26)
        Me.GrpModbus.Controls.Add(Me.CmbSlaveAddress)
        Me.GrpModbus.Controls.Add(Me.BtnSearchAvailableSlaves)
        Me.GrpModbus.Controls.Add(Me.Label27)
        Me.GrpModbus.Controls.Add(Me.cmbAvailableSlaves)
        Me.GrpModbus.Controls.Add(Me.Label28)
        Me.GrpModbus.Controls.Add(Me.CmbPollDelay)
        Me.GrpModbus.Location = New System.Drawing.Point(12, 30)
        Me.GrpModbus.Name = "GrpModbus"
        Me.GrpModbus.Size = New System.Drawing.Size(370, 175)
        Me.GrpModbus.Text = "Modbus Connection"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(10, 25)
        Me.Label10.Name = "Label10"
        Me.Label10.Text = "COM Port"
        Me.Label10.AutoSize = True
        '
        'cmbComPorts
        '
        Me.cmbComPorts.Location = New System.Drawing.Point(100, 21)
        Me.cmbComPorts.Name = "cmbComPorts"
        Me.cmbComPorts.Size = New System.Drawing.Size(100, 21)
        Me.cmbComPorts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbComPorts.FormattingEnabled = True
        '
        'chkHSMode
        '
        Me.chkHSMode.Location = New System.Drawing.Point(208, 23)
        Me.chkHSMode.Name = "chkHSMode"
        Me.chkHSMode.Text = "HS Mode"
        Me.chkHSMode.AutoSize = True
        Me.chkHSMode.UseVisualStyleBackColor = True
        '
        'btnConnect
        '
        Me.btnConnect.Location = New System.Drawing.Point(288, 19)
        Me.btnConnect.Name = "btnConnect"
        Me.btnConnect.Size = New System.Drawing.Size(74, 25)
        Me.btnConnect.Text = "Connect"
        Me.btnConnect.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(100, 55)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Text = "No Connection"
        Me.lblStatus.AutoSize = True
        '
        'LblHearBeat
        '
        Me.LblHearBeat.Location = New System.Drawing.Point(282, 53)
        Me.LblHearBeat.Name = "LblHearBeat"
        Me.LblHearBeat.Size = New System.Drawing.Size(80, 17)
        Me.LblHearBeat.Text = ""
        Me.LblHearBeat.BackColor = System.Drawing.Color.Red
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(10, 84)
        Me.Label26.Name = "Label26"
        Me.Label26.Text = "Slave ID"
        Me.Label26.AutoSize = True
        '
        'CmbSlaveAddress
        '
        Me.CmbSlaveAddress.Location = New System.Drawing.Point(100, 80)
        Me.CmbSlaveAddress.Name = "CmbSlaveAddress"
        Me.CmbSlaveAddress.Size = New System.Drawing.Size(60, 21)
        Me.CmbSlaveAddress.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbSlaveAddress.FormattingEnabled = True
        For slave As Integer = 1 To 247
            Me.CmbSlaveAddress.Items.Add(slave.ToString)
        Next
        '
        'BtnSearchAvailableSlaves
        '
        Me.BtnSearchAvailableSlaves.Location = New System.Drawing.Point(170, 78)
        Me.BtnSearchAvailableSlaves.Name = "BtnSearchAvailableSlaves"
        Me.BtnSearchAvailableSlaves.Size = New System.Drawing.Size(100, 25)
        Me.BtnSearchAvailableSlaves.Text = "Search Slaves"
        Me.BtnSearchAvailableSlaves.UseVisualStyleBackColor = True
        '
        'BtnStopSearch
        '
        Me.BtnStopSearch.Location = New System.Drawing.Point(288, 108)
        Me.BtnStopSearch.Name = "BtnStopSearch"
        Me.BtnStopSearch.Size = New System.Drawing.Size(86, 25)
        Me.BtnStopSearch.Text = "Stop Search"
        Me.BtnStopSearch.UseVisualStyleBackColor = True
        Me.BtnStopSearch.Visible = False
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(10, 114)
        Me.Label27.Name = "Label27"
        Me.Label27.Text = "Found Slaves"
        Me.Label27.AutoSize = True
        '
        'cmbAvailableSlaves
        '
        Me.cmbAvailableSlaves.Location = New System.Drawing.Point(100, 110)
        Me.cmbAvailableSlaves.Name = "cmbAvailableSlaves"
        Me.cmbAvailableSlaves.Size = New System.Drawing.Size(60, 21)
        Me.cmbAvailableSlaves.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAvailableSlaves.FormattingEnabled = True
        '
        'lblSlaveSearchDisplay
        '
        Me.lblSlaveSearchDisplay.Location = New System.Drawing.Point(182, 144)
        Me.lblSlaveSearchDisplay.Name = "lblSlaveSearchDisplay"
        Me.lblSlaveSearchDisplay.Text = ""
        Me.lblSlaveSearchDisplay.AutoSize = True
        Me.lblSlaveSearchDisplay.Visible = False
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(10, 144)
        Me.Label28.Name = "Label28"
        Me.Label28.Text = "Poll Delay (ms)"
        Me.Label28.AutoSize = True
        '
        'CmbPollDelay
        '
        Me.CmbPollDelay.Location = New System.Drawing.Point(100, 140)
        Me.CmbPollDelay.Name = "CmbPollDelay"
        Me.CmbPollDelay.Size = New System.Drawing.Size(60, 21)
        Me.CmbPollDelay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbPollDelay.FormattingEnabled = True
        Me.CmbPollDelay.Items.AddRange(New Object() {"50", "100", "200", "500"})
        '
        'grpParams
        '
        Me.grpParams.Controls.Add(Me.Label1)
        Me.grpParams.Controls.Add(Me.TxtPP_Gain)
        Me.grpParams.Controls.Add(Me.Label2)
        Me.grpParams.Controls.Add(Me.TxtPIGain)
        Me.grpParams.Controls.Add(Me.Label15)
        Me.grpParams.Controls.Add(Me.TxtPFFGain)
        Me.grpParams.Controls.Add(Me.Label17)
        Me.grpParams.Controls.Add(Me.TxtSLVAddr)
        Me.grpParams.Controls.Add(Me.Label14)
        Me.grpParams.Controls.Add(Me.TxtEncPPR)
        Me.grpParams.Controls.Add(Me.Label12)
        Me.grpParams.Controls.Add(Me.TxtMotionSpeed)
        Me.grpParams.Controls.Add(Me.BtnSpeedMinus)
        Me.grpParams.Controls.Add(Me.BtnSpeedPlus)
        Me.grpParams.Controls.Add(Me.Label9)
        Me.grpParams.Controls.Add(Me.TxtMotionAcceleration)
        Me.grpParams.Controls.Add(Me.BtnAccMinus)
        Me.grpParams.Controls.Add(Me.BtnAccPlus)
        Me.grpParams.Controls.Add(Me.btnReadParams)
        Me.grpParams.Controls.Add(Me.btnWriteParams)
        Me.grpParams.Controls.Add(Me.btnResetDefaults)
        Me.grpParams.Location = New System.Drawing.Point(12, 210)
        Me.grpParams.Name = "grpParams"
        Me.grpParams.Size = New System.Drawing.Size(370, 280)
        Me.grpParams.Text = "Drive Parameters"
        Me.grpParams.Enabled = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(10, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "P Gain"
        Me.Label1.AutoSize = True
        '
        'TxtPP_Gain
        '
        Me.TxtPP_Gain.Location = New System.Drawing.Point(140, 24)
        Me.TxtPP_Gain.Name = "TxtPP_Gain"
        Me.TxtPP_Gain.Size = New System.Drawing.Size(80, 20)
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(10, 57)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "I Gain"
        Me.Label2.AutoSize = True
        '
        'TxtPIGain
        '
        Me.TxtPIGain.Location = New System.Drawing.Point(140, 54)
        Me.TxtPIGain.Name = "TxtPIGain"
        Me.TxtPIGain.Size = New System.Drawing.Size(80, 20)
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(10, 87)
        Me.Label15.Name = "Label15"
        Me.Label15.Text = "FF Gain"
        Me.Label15.AutoSize = True
        '
        'TxtPFFGain
        '
        Me.TxtPFFGain.Location = New System.Drawing.Point(140, 84)
        Me.TxtPFFGain.Name = "TxtPFFGain"
        Me.TxtPFFGain.Size = New System.Drawing.Size(80, 20)
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(10, 117)
        Me.Label17.Name = "Label17"
        Me.Label17.Text = "Slave Address"
        Me.Label17.AutoSize = True
        '
        'TxtSLVAddr
        '
        Me.TxtSLVAddr.Location = New System.Drawing.Point(140, 114)
        Me.TxtSLVAddr.Name = "TxtSLVAddr"
        Me.TxtSLVAddr.Size = New System.Drawing.Size(80, 20)
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(10, 147)
        Me.Label14.Name = "Label14"
        Me.Label14.Text = "Lines Per Rotation"
        Me.Label14.AutoSize = True
        '
        'TxtEncPPR
        '
        Me.TxtEncPPR.Location = New System.Drawing.Point(140, 144)
        Me.TxtEncPPR.Name = "TxtEncPPR"
        Me.TxtEncPPR.Size = New System.Drawing.Size(80, 20)
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(10, 177)
        Me.Label12.Name = "Label12"
        Me.Label12.Text = "Motion Speed"
        Me.Label12.AutoSize = True
        '
        'TxtMotionSpeed
        '
        Me.TxtMotionSpeed.Location = New System.Drawing.Point(140, 174)
        Me.TxtMotionSpeed.Name = "TxtMotionSpeed"
        Me.TxtMotionSpeed.Size = New System.Drawing.Size(80, 20)
        '
        'BtnSpeedMinus
        '
        Me.BtnSpeedMinus.Location = New System.Drawing.Point(228, 172)
        Me.BtnSpeedMinus.Name = "BtnSpeedMinus"
        Me.BtnSpeedMinus.Size = New System.Drawing.Size(30, 24)
        Me.BtnSpeedMinus.Text = "-"
        Me.BtnSpeedMinus.UseVisualStyleBackColor = True
        '
        'BtnSpeedPlus
        '
        Me.BtnSpeedPlus.Location = New System.Drawing.Point(262, 172)
        Me.BtnSpeedPlus.Name = "BtnSpeedPlus"
        Me.BtnSpeedPlus.Size = New System.Drawing.Size(30, 24)
        Me.BtnSpeedPlus.Text = "+"
        Me.BtnSpeedPlus.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(10, 207)
        Me.Label9.Name = "Label9"
        Me.Label9.Text = "Acceleration"
        Me.Label9.AutoSize = True
        '
        'TxtMotionAcceleration
        '
        Me.TxtMotionAcceleration.Location = New System.Drawing.Point(140, 204)
        Me.TxtMotionAcceleration.Name = "TxtMotionAcceleration"
        Me.TxtMotionAcceleration.Size = New System.Drawing.Size(80, 20)
        '
        'BtnAccMinus
        '
        Me.BtnAccMinus.Location = New System.Drawing.Point(228, 202)
        Me.BtnAccMinus.Name = "BtnAccMinus"
        Me.BtnAccMinus.Size = New System.Drawing.Size(30, 24)
        Me.BtnAccMinus.Text = "-"
        Me.BtnAccMinus.UseVisualStyleBackColor = True
        '
        'BtnAccPlus
        '
        Me.BtnAccPlus.Location = New System.Drawing.Point(262, 202)
        Me.BtnAccPlus.Name = "BtnAccPlus"
        Me.BtnAccPlus.Size = New System.Drawing.Size(30, 24)
        Me.BtnAccPlus.Text = "+"
        Me.BtnAccPlus.UseVisualStyleBackColor = True
        '
        'btnReadParams
        '
        Me.btnReadParams.Location = New System.Drawing.Point(10, 240)
        Me.btnReadParams.Name = "btnReadParams"
        Me.btnReadParams.Size = New System.Drawing.Size(110, 28)
        Me.btnReadParams.Text = "Read"
        Me.btnReadParams.UseVisualStyleBackColor = True
        '
        'btnWriteParams
        '
        Me.btnWriteParams.Location = New System.Drawing.Point(128, 240)
        Me.btnWriteParams.Name = "btnWriteParams"
        Me.btnWriteParams.Size = New System.Drawing.Size(110, 28)
        Me.btnWriteParams.Text = "Write"
        Me.btnWriteParams.UseVisualStyleBackColor = True
        '
        'btnResetDefaults
        '
        Me.btnResetDefaults.Location = New System.Drawing.Point(246, 240)
        Me.btnResetDefaults.Name = "btnResetDefaults"
        Me.btnResetDefaults.Size = New System.Drawing.Size(114, 28)
        Me.btnResetDefaults.Text = "Reset Defaults"
        Me.btnResetDefaults.UseVisualStyleBackColor = True
        '
        'grpStreamData
        '
        Me.grpStreamData.Controls.Add(Me.Label21)
        Me.grpStreamData.Controls.Add(Me.lblCurrentPosition)
        Me.grpStreamData.Controls.Add(Me.Label22)
        Me.grpStreamData.Controls.Add(Me.lblSpeed)
        Me.grpStreamData.Location = New System.Drawing.Point(395, 30)
        Me.grpStreamData.Name = "grpStreamData"
        Me.grpStreamData.Size = New System.Drawing.Size(380, 60)
        Me.grpStreamData.Text = "Drive Status"
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(10, 28)
        Me.Label21.Name = "Label21"
        Me.Label21.Text = "Position"
        Me.Label21.AutoSize = True
        '
        'lblCurrentPosition
        '
        Me.lblCurrentPosition.Location = New System.Drawing.Point(70, 28)
        Me.lblCurrentPosition.Name = "lblCurrentPosition"
        Me.lblCurrentPosition.Text = "0"
        Me.lblCurrentPosition.AutoSize = True
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(200, 28)
        Me.Label22.Name = "Label22"
        Me.Label22.Text = "Speed"
        Me.Label22.AutoSize = True
        '
        'lblSpeed
        '
        Me.lblSpeed.Location = New System.Drawing.Point(250, 28)
        Me.lblSpeed.Name = "lblSpeed"
        Me.lblSpeed.Text = "0"
        Me.lblSpeed.AutoSize = True
        '
        'grpModeSelection
        '
        Me.grpModeSelection.Controls.Add(Me.Label5)
        Me.grpModeSelection.Controls.Add(Me.cmbModeSelection)
        Me.grpModeSelection.Location = New System.Drawing.Point(395, 95)
        Me.grpModeSelection.Name = "grpModeSelection"
        Me.grpModeSelection.Size = New System.Drawing.Size(185, 55)
        Me.grpModeSelection.Text = "Mode Selection"
        Me.grpModeSelection.Enabled = False
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(10, 25)
        Me.Label5.Name = "Label5"
        Me.Label5.Text = "Mode"
        Me.Label5.AutoSize = True
        '
        'cmbModeSelection
        '
        Me.cmbModeSelection.Location = New System.Drawing.Point(55, 21)
        Me.cmbModeSelection.Name = "cmbModeSelection"
        Me.cmbModeSelection.Size = New System.Drawing.Size(120, 21)
        Me.cmbModeSelection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbModeSelection.FormattingEnabled = True
        Me.cmbModeSelection.Items.AddRange(New Object() {"Analog", "Speed", "Position"})
        '
        'btnEnableDisableMotor
        '
        Me.btnEnableDisableMotor.Location = New System.Drawing.Point(590, 103)
        Me.btnEnableDisableMotor.Name = "btnEnableDisableMotor"
        Me.btnEnableDisableMotor.Size = New System.Drawing.Size(90, 45)
        Me.btnEnableDisableMotor.Text = "Enable Motor"
        Me.btnEnableDisableMotor.UseVisualStyleBackColor = True
        Me.btnEnableDisableMotor.Visible = False
        '
        'btnRestartDrive
        '
        Me.btnRestartDrive.Location = New System.Drawing.Point(685, 103)
        Me.btnRestartDrive.Name = "btnRestartDrive"
        Me.btnRestartDrive.Size = New System.Drawing.Size(90, 45)
        Me.btnRestartDrive.Text = "Restart Drive"
        Me.btnRestartDrive.UseVisualStyleBackColor = True
        Me.btnRestartDrive.Visible = False
        '
        'GrpMotion
        '
        Me.GrpMotion.Controls.Add(Me.Label3)
        Me.GrpMotion.Controls.Add(Me.txtMSteps)
        Me.GrpMotion.Controls.Add(Me.btnMCommand)
        Me.GrpMotion.Controls.Add(Me.btnNegM)
        Me.GrpMotion.Controls.Add(Me.btnMN4000)
        Me.GrpMotion.Controls.Add(Me.btnMN1000)
        Me.GrpMotion.Controls.Add(Me.btnMN100)
        Me.GrpMotion.Controls.Add(Me.btnM100)
        Me.GrpMotion.Controls.Add(Me.btnM1000)
        Me.GrpMotion.Controls.Add(Me.btnM4000)
        Me.GrpMotion.Controls.Add(Me.Label4)
        Me.GrpMotion.Controls.Add(Me.TxtAbsolutePositionCommand)
        Me.GrpMotion.Controls.Add(Me.BtnGoToAbsolutePosition)
        Me.GrpMotion.Controls.Add(Me.btnGoHome)
        Me.GrpMotion.Controls.Add(Me.BtnSetHome)
        Me.GrpMotion.Controls.Add(Me.BtnJogMinus)
        Me.GrpMotion.Controls.Add(Me.BtnJogPlus)
        Me.GrpMotion.Controls.Add(Me.BtnStop)
        Me.GrpMotion.Controls.Add(Me.BtnEStop)
        Me.GrpMotion.Location = New System.Drawing.Point(395, 155)
        Me.GrpMotion.Name = "GrpMotion"
        Me.GrpMotion.Size = New System.Drawing.Size(380, 210)
        Me.GrpMotion.Text = "Position Control"
        Me.GrpMotion.Visible = False
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(10, 25)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "Relative Steps"
        Me.Label3.AutoSize = True
        '
        'txtMSteps
        '
        Me.txtMSteps.Location = New System.Drawing.Point(110, 21)
        Me.txtMSteps.Name = "txtMSteps"
        Me.txtMSteps.Size = New System.Drawing.Size(100, 20)
        '
        'btnMCommand
        '
        Me.btnMCommand.Location = New System.Drawing.Point(218, 19)
        Me.btnMCommand.Name = "btnMCommand"
        Me.btnMCommand.Size = New System.Drawing.Size(72, 25)
        Me.btnMCommand.Text = "Move +"
        Me.btnMCommand.UseVisualStyleBackColor = True
        '
        'btnNegM
        '
        Me.btnNegM.Location = New System.Drawing.Point(296, 19)
        Me.btnNegM.Name = "btnNegM"
        Me.btnNegM.Size = New System.Drawing.Size(72, 25)
        Me.btnNegM.Text = "Move -"
        Me.btnNegM.UseVisualStyleBackColor = True
        '
        'btnMN4000
        '
        Me.btnMN4000.Location = New System.Drawing.Point(10, 55)
        Me.btnMN4000.Name = "btnMN4000"
        Me.btnMN4000.Size = New System.Drawing.Size(55, 25)
        Me.btnMN4000.Text = "-4000"
        Me.btnMN4000.UseVisualStyleBackColor = True
        '
        'btnMN1000
        '
        Me.btnMN1000.Location = New System.Drawing.Point(70, 55)
        Me.btnMN1000.Name = "btnMN1000"
        Me.btnMN1000.Size = New System.Drawing.Size(55, 25)
        Me.btnMN1000.Text = "-1000"
        Me.btnMN1000.UseVisualStyleBackColor = True
        '
        'btnMN100
        '
        Me.btnMN100.Location = New System.Drawing.Point(130, 55)
        Me.btnMN100.Name = "btnMN100"
        Me.btnMN100.Size = New System.Drawing.Size(55, 25)
        Me.btnMN100.Text = "-100"
        Me.btnMN100.UseVisualStyleBackColor = True
        '
        'btnM100
        '
        Me.btnM100.Location = New System.Drawing.Point(190, 55)
        Me.btnM100.Name = "btnM100"
        Me.btnM100.Size = New System.Drawing.Size(55, 25)
        Me.btnM100.Text = "+100"
        Me.btnM100.UseVisualStyleBackColor = True
        '
        'btnM1000
        '
        Me.btnM1000.Location = New System.Drawing.Point(250, 55)
        Me.btnM1000.Name = "btnM1000"
        Me.btnM1000.Size = New System.Drawing.Size(55, 25)
        Me.btnM1000.Text = "+1000"
        Me.btnM1000.UseVisualStyleBackColor = True
        '
        'btnM4000
        '
        Me.btnM4000.Location = New System.Drawing.Point(310, 55)
        Me.btnM4000.Name = "btnM4000"
        Me.btnM4000.Size = New System.Drawing.Size(55, 25)
        Me.btnM4000.Text = "+4000"
        Me.btnM4000.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(10, 99)
        Me.Label4.Name = "Label4"
        Me.Label4.Text = "Absolute Position"
        Me.Label4.AutoSize = True
        '
        'TxtAbsolutePositionCommand
        '
        Me.TxtAbsolutePositionCommand.Location = New System.Drawing.Point(110, 95)
        Me.TxtAbsolutePositionCommand.Name = "TxtAbsolutePositionCommand"
        Me.TxtAbsolutePositionCommand.Size = New System.Drawing.Size(100, 20)
        '
        'BtnGoToAbsolutePosition
        '
        Me.BtnGoToAbsolutePosition.Location = New System.Drawing.Point(218, 93)
        Me.BtnGoToAbsolutePosition.Name = "BtnGoToAbsolutePosition"
        Me.BtnGoToAbsolutePosition.Size = New System.Drawing.Size(72, 25)
        Me.BtnGoToAbsolutePosition.Text = "Go To"
        Me.BtnGoToAbsolutePosition.UseVisualStyleBackColor = True
        '
        'btnGoHome
        '
        Me.btnGoHome.Location = New System.Drawing.Point(10, 130)
        Me.btnGoHome.Name = "btnGoHome"
        Me.btnGoHome.Size = New System.Drawing.Size(85, 28)
        Me.btnGoHome.Text = "Go Home"
        Me.btnGoHome.UseVisualStyleBackColor = True
        '
        'BtnSetHome
        '
        Me.BtnSetHome.Location = New System.Drawing.Point(100, 130)
        Me.BtnSetHome.Name = "BtnSetHome"
        Me.BtnSetHome.Size = New System.Drawing.Size(85, 28)
        Me.BtnSetHome.Text = "Set Home"
        Me.BtnSetHome.UseVisualStyleBackColor = True
        '
        'BtnJogMinus
        '
        Me.BtnJogMinus.Location = New System.Drawing.Point(190, 130)
        Me.BtnJogMinus.Name = "BtnJogMinus"
        Me.BtnJogMinus.Size = New System.Drawing.Size(85, 28)
        Me.BtnJogMinus.Text = "Jog -"
        Me.BtnJogMinus.UseVisualStyleBackColor = True
        '
        'BtnJogPlus
        '
        Me.BtnJogPlus.Location = New System.Drawing.Point(280, 130)
        Me.BtnJogPlus.Name = "BtnJogPlus"
        Me.BtnJogPlus.Size = New System.Drawing.Size(85, 28)
        Me.BtnJogPlus.Text = "Jog +"
        Me.BtnJogPlus.UseVisualStyleBackColor = True
        '
        'BtnStop
        '
        Me.BtnStop.Location = New System.Drawing.Point(10, 168)
        Me.BtnStop.Name = "BtnStop"
        Me.BtnStop.Size = New System.Drawing.Size(175, 30)
        Me.BtnStop.Text = "Stop"
        Me.BtnStop.UseVisualStyleBackColor = True
        '
        'BtnEStop
        '
        Me.BtnEStop.Location = New System.Drawing.Point(190, 168)
        Me.BtnEStop.Name = "BtnEStop"
        Me.BtnEStop.Size = New System.Drawing.Size(175, 30)
        Me.BtnEStop.Text = "E-Stop"
        Me.BtnEStop.UseVisualStyleBackColor = True
        Me.BtnEStop.ForeColor = System.Drawing.Color.Red
        '
        'grpSpeedControl
        '
        Me.grpSpeedControl.Controls.Add(Me.btnChangeDirection)
        Me.grpSpeedControl.Location = New System.Drawing.Point(395, 370)
        Me.grpSpeedControl.Name = "grpSpeedControl"
        Me.grpSpeedControl.Size = New System.Drawing.Size(380, 70)
        Me.grpSpeedControl.Text = "Speed Control"
        Me.grpSpeedControl.Visible = False
        '
        'btnChangeDirection
        '
        Me.btnChangeDirection.Location = New System.Drawing.Point(10, 25)
        Me.btnChangeDirection.Name = "btnChangeDirection"
        Me.btnChangeDirection.Size = New System.Drawing.Size(150, 30)
        Me.btnChangeDirection.Text = "Change Direction"
        Me.btnChangeDirection.UseVisualStyleBackColor = True
        '
        'lblAnalogMode
        '
        Me.lblAnalogMode.Location = New System.Drawing.Point(415, 205)
        Me.lblAnalogMode.Name = "lblAnalogMode"
        Me.lblAnalogMode.Text = "Analog mode: the drive follows its analog input."
        Me.lblAnalogMode.AutoSize = True
        Me.lblAnalogMode.Visible = False
        '
        'lblModbusError
        '
        Me.lblModbusError.Location = New System.Drawing.Point(395, 445)
        Me.lblModbusError.Name = "lblModbusError"
        Me.lblModbusError.Text = ""
        Me.lblModbusError.AutoSize = True
        Me.lblModbusError.ForeColor = System.Drawing.Color.Red
        Me.lblModbusError.Visible = False
        '
        'lblDBG
        '
        Me.lblDBG.Location = New System.Drawing.Point(395, 465)
        Me.lblDBG.Name = "lblDBG"
        Me.lblDBG.Size = New System.Drawing.Size(185, 70)
        Me.lblDBG.Text = ""
        Me.lblDBG.Visible = False
        '
        'lblInputControlByte
        '
        Me.lblInputControlByte.Location = New System.Drawing.Point(590, 465)
        Me.lblInputControlByte.Name = "lblInputControlByte"
        Me.lblInputControlByte.Text = ""
        Me.lblInputControlByte.AutoSize = True
        '
        'lblInputModeByte
        '
        Me.lblInputModeByte.Location = New System.Drawing.Point(590, 485)
        Me.lblInputModeByte.Name = "lblInputModeByte"
        Me.lblInputModeByte.Text = ""
        Me.lblInputModeByte.AutoSize = True
        '
        'PBoxRhinoMc
        '
        Me.PBoxRhinoMc.Location = New System.Drawing.Point(12, 495)
        Me.PBoxRhinoMc.Name = "PBoxRhinoMc"
        Me.PBoxRhinoMc.Size = New System.Drawing.Size(370, 45)
        Me.PBoxRhinoMc.TabStop = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ParametersToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(784, 24)
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenSettingsFileToolStripMenuItem, Me.SaveSettingsToFileToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'OpenSettingsFileToolStripMenuItem
        '
        Me.OpenSettingsFileToolStripMenuItem.Name = "OpenSettingsFileToolStripMenuItem"
        Me.OpenSettingsFileToolStripMenuItem.Text = "Open Settings File..."
        '
        'SaveSettingsToFileToolStripMenuItem
        '
        Me.SaveSettingsToFileToolStripMenuItem.Name = "SaveSettingsToFileToolStripMenuItem"
        Me.SaveSettingsToFileToolStripMenuItem.Text = "Save Settings To File..."
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Text = "E&xit"
        '
        'ParametersToolStripMenuItem
        '
        Me.ParametersToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ReadParametersFromDriveToolStripMenuItem, Me.WriteParametersToDriveToolStripMenuItem, Me.ResetParametersToDefaultToolStripMenuItem})
        Me.ParametersToolStripMenuItem.Name = "ParametersToolStripMenuItem"
        Me.ParametersToolStripMenuItem.Text = "&Parameters"
        '
        'ReadParametersFromDriveToolStripMenuItem
        '
        Me.ReadParametersFromDriveToolStripMenuItem.Name = "ReadParametersFromDriveToolStripMenuItem"
        Me.ReadParametersFromDriveToolStripMenuItem.Text = "Read Parameters From Drive"
        '
        'WriteParametersToDriveToolStripMenuItem
        '
        Me.WriteParametersToDriveToolStripMenuItem.Name = "WriteParametersToDriveToolStripMenuItem"
        Me.WriteParametersToDriveToolStripMenuItem.Text = "Write Parameters To Drive"
        '
        'ResetParametersToDefaultToolStripMenuItem
        '
        Me.ResetParametersToDefaultToolStripMenuItem.Name = "ResetParametersToDefaultToolStripMenuItem"
        Me.ResetParametersToDefaultToolStripMenuItem.Text = "Reset Parameters To Default"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EnableTooltipHelpToolStripMenuItem, Me.UserManualToolStripMenuItem, Me.UserMaualOnlineToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'EnableTooltipHelpToolStripMenuItem
        '
        Me.EnableTooltipHelpToolStripMenuItem.Name = "EnableTooltipHelpToolStripMenuItem"
        Me.EnableTooltipHelpToolStripMenuItem.Text = "Enable Tooltip Help"
        Me.EnableTooltipHelpToolStripMenuItem.CheckOnClick = True
        '
        'UserManualToolStripMenuItem
        '
        Me.UserManualToolStripMenuItem.Name = "UserManualToolStripMenuItem"
        Me.UserManualToolStripMenuItem.Text = "User Manual"
        '
        'UserMaualOnlineToolStripMenuItem
        '
        Me.UserMaualOnlineToolStripMenuItem.Name = "UserMaualOnlineToolStripMenuItem"
        Me.UserMaualOnlineToolStripMenuItem.Text = "User Manual Online"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusBar})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 548)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(784, 22)
        '
        'StatusBar
        '
        Me.StatusBar.Name = "StatusBar"
        Me.StatusBar.Size = New System.Drawing.Size(0, 17)
        '
        'ctxMnu1
        '
        Me.ctxMnu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmbSpeedScale, Me.cmbPositionErrScale, Me.cmbEncoderPosScale, Me.cmbCurrentScale, Me.cmbGraphScale, Me.ToolStripSeparator1, Me.mnuSaveGraph})
        Me.ctxMnu1.Name = "ctxMnu1"
        Me.ctxMnu1.Size = New System.Drawing.Size(182, 170)
        '
        'cmbSpeedScale
        '
        Me.cmbSpeedScale.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSpeedScale.Items.AddRange(New Object() {"x1", "x2", "x5", "x10"})
        Me.cmbSpeedScale.Name = "cmbSpeedScale"
        '
        'cmbPositionErrScale
        '
        Me.cmbPositionErrScale.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPositionErrScale.Items.AddRange(New Object() {"x1", "x2", "x5", "x10"})
        Me.cmbPositionErrScale.Name = "cmbPositionErrScale"
        '
        'cmbEncoderPosScale
        '
        Me.cmbEncoderPosScale.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbEncoderPosScale.Items.AddRange(New Object() {"x1", "x2", "x5", "x10"})
        Me.cmbEncoderPosScale.Name = "cmbEncoderPosScale"
        '
        'cmbCurrentScale
        '
        Me.cmbCurrentScale.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCurrentScale.Items.AddRange(New Object() {"x1", "x2", "x5", "x10"})
        Me.cmbCurrentScale.Name = "cmbCurrentScale"
        '
        'cmbGraphScale
        '
        Me.cmbGraphScale.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGraphScale.Items.AddRange(New Object() {"x1", "x2", "x5", "x10"})
        Me.cmbGraphScale.Name = "cmbGraphScale"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'mnuSaveGraph
        '
        Me.mnuSaveGraph.Name = "mnuSaveGraph"
        Me.mnuSaveGraph.Text = "Save Graph"
        '
        'tmrWriteEnd
        '
        Me.tmrWriteEnd.Interval = 1000
        '
        'tmrTemp
        '
        Me.tmrTemp.Interval = 100
        '
        'TmrMotionTest
        '
        Me.TmrMotionTest.Interval = 100
        '
        'TmrMsgOk
        '
        Me.TmrMsgOk.Interval = 2000
        '
        'SaveDlg
        '
        Me.SaveDlg.DefaultExt = "rma"
        '
        'OpenDlg
        '
        Me.OpenDlg.DefaultExt = "rma"
        '
        'ToolTip1
        '
        Me.ToolTip1.SetToolTip(Me.btnConnect, "Open or close the connection to the drive")
        Me.ToolTip1.SetToolTip(Me.BtnSearchAvailableSlaves, "Look for drives on slave IDs 1 to 247")
        Me.ToolTip1.SetToolTip(Me.btnReadParams, "Read the parameters from the drive")
        Me.ToolTip1.SetToolTip(Me.btnWriteParams, "Write the parameters to the drive")
        Me.ToolTip1.SetToolTip(Me.btnResetDefaults, "Reset the drive to its default parameters")
        Me.ToolTip1.SetToolTip(Me.btnGoHome, "Move to position 0")
        Me.ToolTip1.SetToolTip(Me.BtnSetHome, "Make the current position 0")
        Me.ToolTip1.SetToolTip(Me.BtnStop, "Stop the motor")
        Me.ToolTip1.SetToolTip(Me.BtnEStop, "Emergency stop")
        '
        'frmMain
        '
        Me.ClientSize = New System.Drawing.Size(784, 570)
        Me.Controls.Add(Me.BtnStopSearch)
        Me.Controls.Add(Me.lblSlaveSearchDisplay)
        Me.Controls.Add(Me.PBoxRhinoMc)
        Me.Controls.Add(Me.lblInputModeByte)
        Me.Controls.Add(Me.lblInputControlByte)
        Me.Controls.Add(Me.lblDBG)
        Me.Controls.Add(Me.lblModbusError)
        Me.Controls.Add(Me.lblAnalogMode)
        Me.Controls.Add(Me.grpSpeedControl)
        Me.Controls.Add(Me.GrpMotion)
        Me.Controls.Add(Me.btnRestartDrive)
        Me.Controls.Add(Me.btnEnableDisableMotor)
        Me.Controls.Add(Me.grpModeSelection)
        Me.Controls.Add(Me.grpStreamData)
        Me.Controls.Add(Me.grpParams)
        Me.Controls.Add(Me.GrpModbus)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.Text = "Hybrid Servo Assistant"
        Me.GrpModbus.ResumeLayout(False)
        Me.GrpModbus.PerformLayout()
        Me.grpParams.ResumeLayout(False)
        Me.grpParams.PerformLayout()
        Me.grpStreamData.ResumeLayout(False)
        Me.grpStreamData.PerformLayout()
        Me.grpModeSelection.ResumeLayout(False)
        Me.grpModeSelection.PerformLayout()
        Me.GrpMotion.ResumeLayout(False)
        Me.GrpMotion.PerformLayout()
        Me.grpSpeedControl.ResumeLayout(False)
        Me.grpSpeedControl.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ctxMnu1.ResumeLayout(False)
        CType(Me.PBoxRhinoMc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


    Friend WithEvents cmbComPorts As System.Windows.Forms.ComboBox
    Friend WithEvents btnConnect As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents grpParams As System.Windows.Forms.GroupBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents grpStreamData As System.Windows.Forms.GroupBox
    Friend WithEvents lblCurrentPosition As System.Windows.Forms.Label
    Friend WithEvents lblSpeed As System.Windows.Forms.Label
    Friend WithEvents btnReadParams As System.Windows.Forms.Button
    Friend WithEvents btnResetDefaults As System.Windows.Forms.Button
    Friend WithEvents btnWriteParams As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusBar As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents tmrWriteEnd As System.Windows.Forms.Timer
    Friend WithEvents btnMCommand As System.Windows.Forms.Button
    Friend WithEvents txtMSteps As System.Windows.Forms.TextBox
    Friend WithEvents btnNegM As System.Windows.Forms.Button
    Friend WithEvents btnM1000 As System.Windows.Forms.Button
    Friend WithEvents btnMN1000 As System.Windows.Forms.Button
    Friend WithEvents btnM4000 As System.Windows.Forms.Button
    Friend WithEvents btnMN4000 As System.Windows.Forms.Button
    Friend WithEvents btnMN100 As System.Windows.Forms.Button
    Friend WithEvents btnM100 As System.Windows.Forms.Button
    Friend WithEvents btnGoHome As System.Windows.Forms.Button
    Friend WithEvents BtnStop As System.Windows.Forms.Button
    Friend WithEvents GrpModbus As System.Windows.Forms.GroupBox
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenSettingsFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveSettingsToFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ParametersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReadParametersFromDriveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WriteParametersToDriveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResetParametersToDefaultToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveDlg As System.Windows.Forms.SaveFileDialog
    Friend WithEvents OpenDlg As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ctxMnu1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmbSpeedScale As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents cmbPositionErrScale As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents cmbEncoderPosScale As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents cmbCurrentScale As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents cmbGraphScale As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuSaveGraph As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblDBG As System.Windows.Forms.Label
    Friend WithEvents tmrTemp As System.Windows.Forms.Timer
    Friend WithEvents PBoxRhinoMc As System.Windows.Forms.PictureBox
    Friend WithEvents Label10 As System.Windows.Forms.Label

End Class
