Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents grpModeSelection As System.Windows.Forms.GroupBox
    Friend WithEvents cmbModeSelection As System.Windows.Forms.ComboBox
    Friend WithEvents lblAnalogMode As System.Windows.Forms.Label
    Friend WithEvents btnEnableDisableMotor As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnChangeDirection As System.Windows.Forms.Button
    Friend WithEvents btnRestartDrive As System.Windows.Forms.Button
    Friend WithEvents chkHSMode As System.Windows.Forms.CheckBox
End Class
