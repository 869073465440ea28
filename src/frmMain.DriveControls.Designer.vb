Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents EnableTooltipHelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Modbus As AxMBAXPLib.AxMbaxp
    Friend WithEvents TxtEncPPR As System.Windows.Forms.TextBox
    Friend WithEvents TxtSLVAddr As System.Windows.Forms.TextBox
    Friend WithEvents TxtPIGain As System.Windows.Forms.TextBox
    Friend WithEvents TxtPFFGain As System.Windows.Forms.TextBox
    Friend WithEvents TxtPP_Gain As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TmrMotionTest As System.Windows.Forms.Timer
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents CmbSlaveAddress As System.Windows.Forms.ComboBox
    Friend WithEvents BtnSearchAvailableSlaves As System.Windows.Forms.Button
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents TmrMsgOk As System.Windows.Forms.Timer
    Friend WithEvents cmbAvailableSlaves As System.Windows.Forms.ComboBox
    Friend WithEvents GrpMotion As System.Windows.Forms.GroupBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents CmbPollDelay As System.Windows.Forms.ComboBox
    Friend WithEvents UserManualToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LblHearBeat As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TxtMotionAcceleration As System.Windows.Forms.TextBox
    Friend WithEvents TxtMotionSpeed As System.Windows.Forms.TextBox
    Friend WithEvents BtnAccMinus As System.Windows.Forms.Button
    Friend WithEvents BtnAccPlus As System.Windows.Forms.Button
    Friend WithEvents BtnSpeedMinus As System.Windows.Forms.Button
    Friend WithEvents BtnSpeedPlus As System.Windows.Forms.Button
    Friend WithEvents BtnEStop As System.Windows.Forms.Button
    Friend WithEvents UserMaualOnlineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BtnGoToAbsolutePosition As System.Windows.Forms.Button
    Friend WithEvents TxtAbsolutePositionCommand As System.Windows.Forms.TextBox
    Friend WithEvents BtnSetHome As System.Windows.Forms.Button
    Friend WithEvents BtnStopSearch As System.Windows.Forms.Button
    Friend WithEvents lblSlaveSearchDisplay As System.Windows.Forms.Label
    Friend WithEvents BtnJogMinus As System.Windows.Forms.Button
    Friend WithEvents BtnJogPlus As System.Windows.Forms.Button
    Friend WithEvents grpSpeedControl As System.Windows.Forms.GroupBox
    Friend WithEvents lblModbusError As System.Windows.Forms.Label
    Friend WithEvents lblInputControlByte As System.Windows.Forms.Label
    Friend WithEvents lblInputModeByte As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
