' Drives a Modbus device from the main form through the ActiveX Modbus control. ModbusConfigs
' binds seven read handles to holding-register ranges, and each completed transaction raises
' Modbus_ResultOk, which decodes that handle's registers into GlobalVars and the form's controls.
' Handles 1 and 2 are set up with the poll delay RefreshDelay. Handles 3–7 are set up with 1 and
' disable themselves after their first result. Every write reuses handle 8: the caller retargets
' it with PresetSingleRegister, fills Register(8,0) and calls UpdateOnce. WaitForSendOk then
' blocks until ResultOk sets SendOk(8), ResultError(8) turns True, MsgOkTimeout is raised or the
' form starts closing.
Imports System.IO

Partial Public Class frmMain
    Inherits Form

    ''' <summary>
    ''' Runs after every successful transaction on any handle, and e.handle picks which register
    ''' pair to decode. The handle numbers tested here must match the handle-to-address bindings
    ''' made in ModbusConfigs, and handle 8 has no decoding branch.
    ''' </summary>
    Private Sub Modbus_ResultOk(sender As Object, e As AxMBAXPLib._DMbaxpEvents_ResultOkEvent) Handles Modbus.ResultOk
        lblModbusError.Visible = False
        btnEnableDisableMotor.Visible = True
        btnRestartDrive.Visible = True
        '  handle 1 : PositionGap
        '  handle 2 : Speed
        '  handle 3 : Signature - Slave ID
        '  handle 4 : Mode Selection
        '  handle 5 : Gains : PP + PI
        '  handle 6 : Gains : PFF + NotUsed (+ LinePerRotation)
        '  handle 7 : Motion Params - Accel + Speed
        '  handle 8 : Write Read Holding Registers

        GlobalVars.HeartBeatCount = GlobalVars.HeartBeatCount + 1
        ' HeartBeatCount is reset every second result, so the label switches between its two
        ' greens once per two successful transactions.
        If GlobalVars.HeartBeatCount = 2 Then
            GlobalVars.HeartBeatCount = 0
            If Me.LblHearBeat.BackColor = Color.Green Then
                Me.LblHearBeat.BackColor = Color.GreenYellow
            Else
                Me.LblHearBeat.BackColor = Color.Green
            End If
        End If

        ' Set before any decoding, because WaitForSendOk spins on SendOk(handle) and needs this to
        ' see write handle 8 complete.
        GlobalVars.SendOk(e.handle) = True

        If e.handle = 1 Then
            ' Builds one 32-bit value from registers 20 (low word, Register(1,0)) and 21 (high
            ' word, Register(1,1)). The low word is masked to 16 bits before the Or. Example: high
            ' 1 and low 5 give (1 << 16) Or 5 = 65541.
            GlobalVars.CurrentPosition = (Val(Modbus.Register(1, 1)) << 16) Or (Val(Modbus.Register(1, 0)) And 65535&)

            ' Reads values above the signed 32-bit maximum as two's complement negatives. Example:
            ' high 65535 and low 65535 combine to 4294967295, which becomes -1.
            If GlobalVars.CurrentPosition > 2147483647 Then
                GlobalVars.CurrentPosition = GlobalVars.CurrentPosition - 4294967296
            End If
            lblCurrentPosition.Text = GlobalVars.CurrentPosition

        End If
        If e.handle = 2 Then
            ' Register 24 holds the speed shown on the form.
            GlobalVars.Speed = Modbus.Register(2, 0)
            lblSpeed.Text = GlobalVars.Speed
            ' Register 25 is the motion status; only its low byte is kept.
            GlobalVars.MotionStatus = Modbus.Register(2, 1) And "&HFF"

            ' A speed reading of exactly -1 re-registers all read handles through ModbusConfigs.
            If GlobalVars.Speed = -1 Then
                ModbusConfigs()
            End If

            '  If it was modified randomly restore to correct order
        End If
        If e.handle = 3 Then
            ' Read once: the handle disables itself, so only the first reply after ModbusConfigs
            ' updates TxtSLVAddr. The string "&HFF" converts to 255, so only the low byte of
            ' register 1 is shown.
            Modbus.UpdateDisable(3)
            TxtSLVAddr.Text = Modbus.Register(3, 0) And "&HFF"
        End If
        If e.handle = 4 Then
            ' ModeSelectioExecuteModbus is False while the combo box and panels below are changed
            ' from the read, and it is set True again at the end of this block.
            GlobalVars.ModeSelectioExecuteModbus = False
            Modbus.UpdateDisable(4)
            ' Register 2 becomes a hex string, and the code below treats the first two characters
            ' as the mode byte and the rest as the control byte. Example: 257 gives Hex "101",
            ' which padded to four digits is "0101": mode "01", control "01".
            Dim tmpMode As String = AddZerosToHexString(Hex(Modbus.Register(4, 0)))

            grpModeSelection.Enabled = True


            ' Remembers direction from the mode word: "0109" sets 9 and "0101" sets 1. Any other
            ' value leaves LastDirCommand unchanged.
            If tmpMode.Contains("0109") Then
                GlobalVars.LastDirCommand = 9
            ElseIf tmpMode.Contains("0101") Then
                GlobalVars.LastDirCommand = 1
            End If


            ' Mode byte "00", "01" or "02" selects combo index 0, 1 or 2 and the matching panel.
            ' Any other mode byte leaves the combo and panels as they were.
            If tmpMode.Substring(0, 2) = "00" Then
                '  Analog Mode

                cmbModeSelection.SelectedIndex = 0


                GrpMotion.Visible = False
                grpSpeedControl.Visible = False
                lblAnalogMode.Visible = True
                ' The analog label is placed over the area of the now hidden motion panel.
                lblAnalogMode.Left = GrpMotion.Left + 20
                lblAnalogMode.Top = GrpMotion.Top + 50
                lblDBG.Text = "Mode : 0 (Analog)" + vbCrLf + "Control : " + tmpMode.Substring(2)

            ElseIf tmpMode.Substring(0, 2) = "01" Then
                '  Speed Mode

                cmbModeSelection.SelectedIndex = 1

                GrpMotion.Visible = False
                lblAnalogMode.Visible = False
                ' The speed panel takes the hidden motion panel's position and width, so it
                ' appears in the same place.
                grpSpeedControl.Top = GrpMotion.Top
                grpSpeedControl.Left = GrpMotion.Left
                grpSpeedControl.Width = GrpMotion.Width
                grpSpeedControl.Visible = True
                lblDBG.Text = "Mode : 1 (Speed)" + vbCrLf + "Control : " + tmpMode.Substring(2)


            ElseIf tmpMode.Substring(0, 2) = "02" Then
                '  Position Mode

                cmbModeSelection.SelectedIndex = 2
                GrpMotion.Visible = True
                grpSpeedControl.Visible = False
                lblAnalogMode.Visible = False
                lblDBG.Text = "Mode : 2 (Position)" + vbCrLf + "Control : " + tmpMode.Substring(2)
            End If


            ' If button is disabled but motor is enabled change buttton text on state
            If Not (tmpMode.Substring(2) = "00" Or tmpMode.Substring(2) = "08") Then
                ' Any control byte other than "00" or "08" counts as enabled. "0101" is labelled
                ' forward and "0109" reverse, and control "01" under other modes is labelled plain
                ' enabled. Other enabled control bytes change the button text but add no status
                ' line.
                btnEnableDisableMotor.Text = "Disable Motor"
                If tmpMode = "0101" Then
                    lblDBG.Text = lblDBG.Text + vbCrLf + "Motor Enabled FWD"
                ElseIf tmpMode = "0109" Then
                    lblDBG.Text = lblDBG.Text + vbCrLf + "Motor Enabled REV"
                ElseIf tmpMode.Substring(2) = "01" Then
                    lblDBG.Text = lblDBG.Text + vbCrLf + "Motor Enabled"
                End If
            Else
                ' Control bytes "00" and "08" both count as disabled.
                btnEnableDisableMotor.Text = "Enable Motor"
                lblDBG.Text = lblDBG.Text + vbCrLf + "Motor Disabled"
            End If

            btnEnableDisableMotor.Enabled = True

            ' Shows the raw mode and control bytes exactly as split from the padded hex string.
            lblInputModeByte.Text = "Input Mode Byte : " + tmpMode.Substring(0, 2)
            lblInputControlByte.Text = "Input Control Byte : " + tmpMode.Substring(2)

            GlobalVars.ModeSelectioExecuteModbus = True
        End If
        If e.handle = 5 Then
            Modbus.UpdateDisable(5)
            ' Only the low byte of each register is kept. Example: 4660 (0x1234) And 255 gives 52
            ' (0x34).
            GlobalVars.PP_Gain = Modbus.Register(5, 0) And "&HFF"
            TxtPP_Gain.Text = GlobalVars.PP_Gain
            GlobalVars.PI_Gain = Modbus.Register(5, 1) And "&HFF"
            TxtPIGain.Text = GlobalVars.PI_Gain
        End If
        If e.handle = 6 Then
            Modbus.UpdateDisable(6)
            GlobalVars.PFF_Gain = Modbus.Register(6, 0) And "&HFF"
            TxtPFFGain.Text = GlobalVars.PFF_Gain
            ' The encoder value keeps the whole register, unlike the gains, which are masked to
            ' one byte.
            GlobalVars.ENC_PPR = Modbus.Register(6, 1)
            TxtEncPPR.Text = GlobalVars.ENC_PPR
        End If
        If e.handle = 7 Then
            Modbus.UpdateDisable(7)
            ' Masked to unsigned 16 bits, so a register reported as -1 is shown as 65535.
            TxtMotionAcceleration.Text = Modbus.Register(7, 0) And 65535&
            TxtMotionSpeed.Text = Modbus.Register(7, 1) And 65535&
        End If

    End Sub

    ''' <summary>
    ''' Renders the control into a bitmap of the control's own size and saves it as JPEG at the
    ''' given path. The Using block disposes the bitmap even if Save throws.
    ''' </summary>
    Sub ControlBmpToFile(control As Control, file As String)
        Using img As New Bitmap(control.Width, control.Height)
            control.DrawToBitmap(img, control.DisplayRectangle)
            img.Save(file, System.Drawing.Imaging.ImageFormat.Jpeg)
        End Using
    End Sub

    Private Sub RefreshPorts()
        Dim strCom As String

        cmbComPorts.Items.Clear()
        Dim ComPorts() As String = System.IO.Ports.SerialPort.GetPortNames()
        For Each strCom In ComPorts
            ' Drops a trailing lowercase "c" from a port name before listing it, e.g. "COM3c"
            ' becomes "COM3". Other names are added unchanged.
            If Mid(strCom, Len(strCom), 1) = "c" Then strCom = Mid(strCom, 1, Len(strCom) - 1)
            cmbComPorts.Items.Add(strCom)
        Next strCom

    End Sub


    Private Sub btnReadParams_Click(sender As Object, e As EventArgs) Handles btnReadParams.Click


        ReadParameters()

    End Sub

    ''' <summary>
    ''' Re-registers all read handles when connected. The "Not Connected" box only appears once
    ''' StartupFinished is True, so a call made during Load fails silently.
    ''' </summary>
    Private Sub ReadParameters()

        If Modbus.IsConnected() Then

            ModbusConfigs()

        Else
            If GlobalVars.StartupFinished Then MsgBox("Not Connected", MsgBoxStyle.Critical)
        End If
    End Sub

    Private Sub frmMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Set first so that a WaitForSendOk loop still spinning exits on its next pass, before the
        ' connection is closed and settings are saved.
        GlobalVars.FormCLosingFlag = True
        If Modbus.IsConnected() Then
            Modbus.CloseConnection()
        End If

        SaveSettings()

    End Sub

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Builds the settings path one folder at a time under the user's local AppData, creating
        ' each level if it is missing, and then appends Settings.ini.
        GlobalVars.SettingsFile = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) + "\AppData\Local\Rhino\2303"
        If Not Directory.Exists(GlobalVars.SettingsFile) Then Directory.CreateDirectory(GlobalVars.SettingsFile)
        GlobalVars.SettingsFile = GlobalVars.SettingsFile + "\RhinoTuner2303Modbus"
        If Not Directory.Exists(GlobalVars.SettingsFile) Then Directory.CreateDirectory(GlobalVars.SettingsFile)
        GlobalVars.SettingsFile = GlobalVars.SettingsFile + "\Settings.ini"

        Me.Width = 800
        CenterToScreen()

        GlobalVars.LastDirCommand = 1

        CmbPollDelay.SelectedIndex = 0

        ' All scale multipliers start at 1, and LoadSettings runs after this and can change them.
        GlobalVars.PosErrorMul = 1
        GlobalVars.CurrentPositionMul = 1
        GlobalVars.SpeedMul = 1
        GlobalVars.EncoderMul = 1
        GlobalVars.CurrentMul = 1
        GlobalVars.EncoderCountsMul = 1
        GlobalVars.StreamAvoidCounts = 0

        GlobalVars.ModeSelectioExecuteModbus = False

        ' With a saved file, LoadSettings restores state. Otherwise defaults are chosen and
        ' SaveSettings writes them, with StartupFinished True only around that call and False
        ' again until the end of Load.
        If File.Exists(GlobalVars.SettingsFile) Then
            LoadSettings()
            GlobalVars.StartupFinished = False
        Else
            cmbSpeedScale.SelectedIndex = 0
            cmbCurrentScale.SelectedIndex = 0
            cmbPositionErrScale.SelectedIndex = 0
            cmbGraphScale.SelectedIndex = 1
            cmbEncoderPosScale.SelectedIndex = 0
            EnableTooltipHelpToolStripMenuItem.Checked = True
            GlobalVars.LastComPort = 0
            GlobalVars.LastSlaveId = 1
            CmbSlaveAddress.SelectedIndex = 0
            ' This default poll delay replaces the index 0 chosen above for first runs.
            CmbPollDelay.SelectedIndex = 2

            GlobalVars.StartupFinished = True
            SaveSettings()
            GlobalVars.StartupFinished = False
        End If

        GlobalVars.FormCLosingFlag = False

        RefreshPorts()

        GlobalVars.StreamDataCount = 0

        If cmbComPorts.Items.Count() > 0 Then cmbComPorts.SelectedIndex = 0
        GlobalVars.I = 2000
        GlobalVars.WriteFlag = False
        ' Calls the Validated handlers directly with Nothing for sender and event args, so the
        ' current text box contents are applied at startup.
        TxtPP_Gain_Validated(Nothing, Nothing)
        TxtPFFGain_Validated(Nothing, Nothing)
        TxtPIGain_Validated(Nothing, Nothing)
        TxtSLVAddr_Validated(Nothing, Nothing)
        TxtEncPPR_Validated(Nothing, Nothing)
        GlobalVars.RefreshDelay = 100

        ' Reselects the saved port only if it is still listed, e.g. LastComPort 3 selects "COM3".
        ' Otherwise the first port selected above stays, and 0 means no saved port.
        If GlobalVars.LastComPort > 0 Then
            If cmbComPorts.Items.Contains("COM" & GlobalVars.LastComPort) Then
                cmbComPorts.SelectedItem = "COM" & GlobalVars.LastComPort
            End If
        End If

        ' A saved slave ID of 0 or less leaves Current_Slave_ID as it was.
        If GlobalVars.LastSlaveId > 0 Then
            GlobalVars.Current_Slave_ID = GlobalVars.LastSlaveId
        End If

        ' The poll delay becomes the numeric value of the selected combo item, replacing the 100
        ' set above. It must be set before ModbusConfigs, which passes it to handles 1 and 2.
        GlobalVars.RefreshDelay = Val(CmbPollDelay.SelectedItem)
        ModbusConfigs()

        btnConnect.Select()

        GlobalVars.StartupFinished = True
    End Sub

    ''' <summary>
    ''' Stops updates on read handles 1–7 and leaves write handle 8 alone.
    ''' </summary>
    Private Sub ModbusDisableReadHandles()
        Modbus.UpdateDisable(1)
        Modbus.UpdateDisable(2)
        Modbus.UpdateDisable(3)
        Modbus.UpdateDisable(4)
        Modbus.UpdateDisable(5)
        Modbus.UpdateDisable(6)
        Modbus.UpdateDisable(7)
    End Sub

    ''' <summary>
    ''' Re-enables the read handles, with handles 3–7 enabled before the polling handles 1 and 2.
    ''' </summary>
    Private Sub ModbusEnableReadHandles()
        Modbus.UpdateEnable(3)
        Modbus.UpdateEnable(4)
        Modbus.UpdateEnable(5)
        Modbus.UpdateEnable(6)
        Modbus.UpdateEnable(7)
        Modbus.UpdateEnable(1)
        Modbus.UpdateEnable(2)
    End Sub

    ''' <summary>
    ''' Binds each read handle to a start address and register count: 1→20–21, 2→24–25, 3→1, 4→2–3,
    ''' 5→4–5, 6→8–9, 7→12–13. Handles are disabled while they are rebound and then re-enabled,
    ''' which starts the reads whose results reach Modbus_ResultOk.
    ''' </summary>
    Private Sub ModbusConfigs()
        ModbusDisableReadHandles()
        GlobalVars.X = Modbus.ReadHoldingRegisters(1, GlobalVars.Current_Slave_ID, 20, 2, GlobalVars.RefreshDelay)
        GlobalVars.X = Modbus.ReadHoldingRegisters(2, GlobalVars.Current_Slave_ID, 24, 2, GlobalVars.RefreshDelay)
        GlobalVars.X = Modbus.ReadHoldingRegisters(3, GlobalVars.Current_Slave_ID, 1, 1, 1)
        GlobalVars.X = Modbus.ReadHoldingRegisters(4, GlobalVars.Current_Slave_ID, 2, 2, 1)
        GlobalVars.X = Modbus.ReadHoldingRegisters(5, GlobalVars.Current_Slave_ID, 4, 2, 1)
        GlobalVars.X = Modbus.ReadHoldingRegisters(6, GlobalVars.Current_Slave_ID, 8, 2, 1)
        GlobalVars.X = Modbus.ReadHoldingRegisters(7, GlobalVars.Current_Slave_ID, 12, 2, 1)
        ModbusEnableReadHandles()
    End Sub


    ''' <summary>
    ''' Zeroes the five parameter boxes and runs their Validated handlers, then sets slave ID 3 and
    ''' a poll delay of 10.
    ''' </summary>
    Private Sub ResetTextBoxesAndVariables()
        TxtPP_Gain.Text = "0"
        TxtPFFGain.Text = "0"
        TxtPIGain.Text = "0"
        TxtSLVAddr.Text = "0"
        TxtEncPPR.Text = "0"

        TxtPP_Gain_Validated(Nothing, Nothing)
        TxtPFFGain_Validated(Nothing, Nothing)
        TxtPIGain_Validated(Nothing, Nothing)
        TxtSLVAddr_Validated(Nothing, Nothing)
        TxtEncPPR_Validated(Nothing, Nothing)


        GlobalVars.Current_Slave_ID = 3
        GlobalVars.RefreshDelay = 10

    End Sub
    ''' <summary>
    ''' Keeps only digits, "-" and ".", then Val parses the leading number and Int rounds it down.
    ''' Example: "12.7 rpm" gives "12.7" and then 12, and "-3.2" gives -4. Text with no digits gives
    ''' 0, and "1-2" gives 1 because Val stops at the second sign.
    ''' </summary>
    Private Function ValidateTextbox(TextData As String) As Object

        Dim Chars() As Char = TextData.ToCharArray
        TextData = ""
        For Each c As Char In Chars
            If (Asc(c) >= Asc("0") AndAlso Asc(c) <= Asc("9")) Or (c = "-") Or (c = ".") Then
                TextData = TextData + c
            End If
        Next

        If Val(TextData) = 0 Then
            Return Int(0)
        End If
        Return Int(Val(TextData))

    End Function

    Private Sub btnWriteParams_Click(sender As Object, e As EventArgs) Handles btnWriteParams.Click
        If Modbus.IsConnected() Then

            ModbusDisableReadHandles()
            grpParams.Enabled = False
            grpStreamData.Enabled = False
            GrpModbus.Enabled = False
            GrpMotion.Enabled = False
            grpModeSelection.Enabled = False
            grpSpeedControl.Enabled = False
            btnEnableDisableMotor.Enabled = False
            btnRestartDrive.Enabled = False

            Dim WriteSleep As Short = 100
            ' Each write is separated by a 100 ms sleep on the UI thread, so the form responds
            ' only through the DoEvents calls inside WaitForSendOk.
            System.Threading.Thread.Sleep(WriteSleep)

            ' Each write overwrites this flag, so the register 0 write below also checks
            ' WriteSummary, where every failed write is listed.
            Dim WriteSuccessFlag As Boolean = False
            Dim WriteSummary = ""

            If Modbus.IsConnected Then

                TxtPP_Gain_Validated(Nothing, Nothing)

                ' Every write follows the same steps. PresetSingleRegister points handle 8 at one
                ' address (4 here), Register(8,0) gets the cleaned integer, and UpdateOnce sends
                ' it. WaitForSendOk's result then goes into WriteSummary and the status bar.
                GlobalVars.X = Modbus.PresetSingleRegister(8, GlobalVars.Current_Slave_ID, 4, 1)
                Modbus.Register(8, 0) = Val(ValidateTextbox(TxtPP_Gain.Text))
                Modbus.UpdateOnce(8)
                If (WaitForSendOk(8)) Then
                    WriteSuccessFlag = True
                    WriteSummary = WriteSummary & "P Gain Write Success" & vbCrLf
                    StatusBar.Text = "P Gain Write Success"
                Else
                    WriteSuccessFlag = False
                    WriteSummary = WriteSummary & "P Gain Write Fail" & vbCrLf
                    StatusBar.Text = "P Gain Write Fail"
                End If

                System.Threading.Thread.Sleep(WriteSleep)

                TxtPFFGain_Validated(Nothing, Nothing)

                GlobalVars.X = Modbus.PresetSingleRegister(8, GlobalVars.Current_Slave_ID, 8, 1)
                Modbus.Register(8, 0) = Val(ValidateTextbox(TxtPFFGain.Text))
                Modbus.UpdateOnce(8)
                If (WaitForSendOk(8)) Then
                    WriteSuccessFlag = True
                    WriteSummary = WriteSummary & "FF Gain Write Success" & vbCrLf
                    StatusBar.Text = "FF Gain Write Success"
                Else
                    WriteSuccessFlag = False
                    WriteSummary = WriteSummary & "FF Gain Write Fail" & vbCrLf
                    StatusBar.Text = "FF Gain Write Fail"
                End If

                System.Threading.Thread.Sleep(WriteSleep)

                TxtPIGain_Validated(Nothing, Nothing)

                GlobalVars.X = Modbus.PresetSingleRegister(8, GlobalVars.Current_Slave_ID, 6, 1)
                Modbus.Register(8, 0) = Val(ValidateTextbox(TxtPIGain.Text))
                Modbus.UpdateOnce(8)
                If (WaitForSendOk(8)) Then
                    WriteSuccessFlag = True
                    WriteSummary = WriteSummary & "I Gain Write Success" & vbCrLf
                    StatusBar.Text = "I Gain Write Success"
                Else
                    WriteSuccessFlag = False
                    WriteSummary = WriteSummary & "I Gain Write Fail" & vbCrLf
                    StatusBar.Text = "I Gain Write Fail"
                End If

                System.Threading.Thread.Sleep(WriteSleep)

                TxtEncPPR_Validated(Nothing, Nothing)

                GlobalVars.X = Modbus.PresetSingleRegister(8, GlobalVars.Current_Slave_ID, 10, 1)
                Modbus.Register(8, 0) = Val(ValidateTextbox(TxtEncPPR.Text))
                Modbus.UpdateOnce(8)
                If (WaitForSendOk(8)) Then
                    WriteSuccessFlag = True
                    WriteSummary = WriteSummary & "Lines Per Rotation Write Success" & vbCrLf
                    StatusBar.Text = "Lines Per Rotation Write Success"
                Else
                    WriteSuccessFlag = False
                    WriteSummary = WriteSummary & "Lines Per Rotation Write Fail" & vbCrLf
                    StatusBar.Text = "Lines Per Rotation Write Fail"
                End If

                System.Threading.Thread.Sleep(WriteSleep)

                ValidateTextbox(TxtMotionSpeed.Text)
                TxtMotionSpeed_Validated(Nothing, Nothing)

                GlobalVars.X = Modbus.PresetSingleRegister(8, GlobalVars.Current_Slave_ID, 14, 1)
                Modbus.Register(8, 0) = Val(ValidateTextbox(TxtMotionSpeed.Text))
                Modbus.UpdateOnce(8)
                If (WaitForSendOk(8)) Then
                    WriteSuccessFlag = True
                    WriteSummary = WriteSummary & "Speed Write Success" & vbCrLf
                    StatusBar.Text = "Speed Write Success"
                Else
                    WriteSuccessFlag = False
                    WriteSummary = WriteSummary & "Speed Write Fail" & vbCrLf
                    StatusBar.Text = "Speed Write Fail"
                End If

                System.Threading.Thread.Sleep(WriteSleep)

                TxtMotionAcceleration_Validated(Nothing, Nothing)

                GlobalVars.X = Modbus.PresetSingleRegister(8, GlobalVars.Current_Slave_ID, 12, 1)
                Modbus.Register(8, 0) = Val(ValidateTextbox(TxtMotionAcceleration.Text))
                Modbus.UpdateOnce(8)
                If (WaitForSendOk(8)) Then
                    WriteSuccessFlag = True
                    WriteSummary = WriteSummary & "Acceleration Write Success" & vbCrLf
                    StatusBar.Text = "Acceleration Write Success"
                Else
                    WriteSuccessFlag = False
                    WriteSummary = WriteSummary & "Acceleration Write Fail" & vbCrLf
                    StatusBar.Text = "Acceleration Write Fail"
                End If

                System.Threading.Thread.Sleep(WriteSleep)

                TxtSLVAddr_Validated(Nothing, Nothing)

                GlobalVars.X = Modbus.PresetSingleRegister(8, GlobalVars.Current_Slave_ID, 1, 1)
                Modbus.Register(8, 0) = Val(ValidateTextbox(TxtSLVAddr.Text))
                Modbus.UpdateOnce(8)
                If (WaitForSendOk(8)) Then
                    WriteSuccessFlag = True
                    WriteSummary = WriteSummary & "Slave ID Write Success" & vbCrLf
                    StatusBar.Text = "Slave ID Write Success"
                    ' The form switches to the new slave address only after its write succeeds, so
                    ' the register 0 write below goes to the new ID. On failure the old ID is
                    ' kept.
                    GlobalVars.Current_Slave_ID = Val(ValidateTextbox(TxtSLVAddr.Text))
                    CmbSlaveAddress.SelectedItem = GlobalVars.Current_Slave_ID.ToString
                    GlobalVars.LastSlaveId = GlobalVars.Current_Slave_ID
                Else
                    WriteSuccessFlag = False
                    WriteSummary = WriteSummary & "Slave ID Write Fail" & vbCrLf
                    StatusBar.Text = "Slave ID Write Fail"
                End If

                System.Threading.Thread.Sleep(WriteSleep)

                If WriteSuccessFlag And Not WriteSummary.Contains("Fail") Then
                    GlobalVars.X = Modbus.PresetSingleRegister(8, GlobalVars.Current_Slave_ID, 0, 1)
                    ' The value is the slave ID in hex followed by "FF", parsed as hex through the
                    ' "&H" prefix. Example: ID 3 gives "3FF", which padded is "03FF", i.e. 1023.
                    Modbus.Register(8, 0) = "&H" + AddZerosToHexString((Hex(GlobalVars.Current_Slave_ID)) + "FF")
                    Modbus.UpdateOnce(8)
                    If (WaitForSendOk(8)) Then
                        MsgBox("Write Parameters Successful.", , "Rhino 2303 Drive")
                    Else
                        MsgBox("Write Failed, Please try again..." + vbCrLf + vbCrLf + "Summary -" + vbCrLf + WriteSummary, , "Rhino 2303 Drive")
                    End If
                Else
                    ' Reached when any earlier write failed, and no register 0 write is attempted.
                    MsgBox("Write Failed, Please try again...", , "Rhino 2303 Drive")
                End If


            End If
            ' Runs after both success and failure, restoring polling and the controls disabled at
            ' the start.
            ModbusEnableReadHandles()
            grpParams.Enabled = True
            grpStreamData.Enabled = True
            GrpModbus.Enabled = True
            GrpMotion.Enabled = True
            grpModeSelection.Enabled = True
            grpSpeedControl.Enabled = True
            btnEnableDisableMotor.Enabled = True
            btnRestartDrive.Enabled = True


        Else
            MsgBox("Not Connected", MsgBoxStyle.Critical)
        End If


    End Sub

    ''' <summary>
    ''' One-shot timer: it disables itself on its first tick, sets WriteFlag, re-reads the
    ''' parameters and re-enables the parameter and stream groups.
    ''' </summary>
    Private Sub tmrWriteEnd_Tick(sender As Object, e As EventArgs) Handles tmrWriteEnd.Tick
        tmrWriteEnd.Enabled = False
        GlobalVars.WriteFlag = True
        ReadParameters()
        grpParams.Enabled = True
        grpStreamData.Enabled = True
    End Sub

    ''' <summary>
    ''' Turns step text into a 32-bit two's complement value and writes its low word to register 16
    ''' and its high word to register 18. It then writes 513 to register 2 and triggers one read of
    ''' handle 4.
    ''' </summary>
    Private Sub DoMotion(ByVal Steps As String)
        Dim StepCount As Long
        Dim SendCommand As UInteger
        Dim SendLowWord As UInt16
        Dim SendHighWord As UInt16

        StepCount = Val(Steps)
        ' A negative count in the signed range becomes 2^32 + StepCount, e.g. -1 gives 4294967295.
        ' Values outside the signed 32-bit range are clamped to 2147483648 if negative and to
        ' 2147483647 if positive. Non-numeric text gives 0.
        If (StepCount < 0 And StepCount >= -2147483648) Then
            SendCommand = 4294967296 - (StepCount * -1)
        ElseIf (StepCount >= 0 And StepCount <= 2147483647) Then
            SendCommand = StepCount
        ElseIf StepCount < 0 Then
            SendCommand = 2147483648
        Else
            SendCommand = 2147483647
        End If

        ' On a little-endian machine, bytes 1 and 0 form the low word and bytes 3 and 2 the high
        ' word, each as four hex digits. Example: 100000 = 0x000186A0 gives low "86A0" and high
        ' "0001".
        Dim bytes As Byte() = BitConverter.GetBytes(SendCommand)
        Dim low As String = getHexStringFromByte(bytes(1)) + getHexStringFromByte(bytes(0))
        Dim high As String = getHexStringFromByte(bytes(3)) + getHexStringFromByte(bytes(2))
        ' The "&H" prefix makes the string convert as hex, e.g. "86A0" becomes 34464.
        SendLowWord = "&H" + low
        SendHighWord = "&H" + high
        StatusBar.Text = "M " + SendCommand.ToString + " : " + SendLowWord.ToString + "," + SendHighWord.ToString + " - " + low + "," + high

        'Run Motion Program
        GlobalVars.X = Modbus.PresetSingleRegister(8, GlobalVars.Current_Slave_ID, 16, 1)
        Modbus.Register(8, 0) = SendLowWord
        Modbus.UpdateOnce(8)
        ' The wait results in this sequence are not checked, so each later write is sent even if
        ' an earlier one failed or timed out.
        WaitForSendOk(8)
        GlobalVars.X = Modbus.PresetSingleRegister(8, GlobalVars.Current_Slave_ID, 18, 10)
        Modbus.Register(8, 0) = SendHighWord
        Modbus.UpdateOnce(8)
        WaitForSendOk(8)
        GlobalVars.X = Modbus.PresetSingleRegister(8, GlobalVars.Current_Slave_ID, 2, 10)
        Modbus.Register(8, 0) = "513"
        Modbus.UpdateOnce(8)
        WaitForSendOk(8)


        ' One extra read of handle 4 runs the mode branch of ResultOk, which refreshes the mode
        ' and motor-state display.
        Modbus.UpdateOnce(4)


    End Sub

    ''' <summary>
    ''' Pads a byte's hex form to two digits, e.g. 10 gives "0A" and 255 gives "FF".
    ''' </summary>
    Private Function getHexStringFromByte(ByVal SouceByte As Byte) As String
        If Hex(SouceByte).Length = 1 Then
            Return "0" + Hex(SouceByte)
        End If
        Return Hex(SouceByte)
    End Function

    ''' <summary>
    ''' Clears the handle's SendOk and ResultError flags and then spins, with DoEvents and 1 ms
    ''' sleeps, so that ResultOk and the timer can run on the UI thread. It returns False on
    ''' ResultError or MsgOkTimeout and True otherwise, including when the loop ended only because
    ''' the form is closing.
    ''' </summary>
    Private Function WaitForSendOk(ByVal Handle As Byte) As Boolean

        GlobalVars.MsgOkTimeout = False
        ' Turning Enabled off and then on restarts the timeout timer's interval from this point.
        Me.TmrMsgOk.Enabled = False
        Me.TmrMsgOk.Enabled = True
        GlobalVars.SendOk(Handle) = False
        GlobalVars.ResultError(Handle) = False


        Do
            If GlobalVars.SendOk(Handle) Then
                Exit Do
            Else
                ' DoEvents also handles pending user input, so clicks can run other handlers while
                ' a write is waiting.
                Application.DoEvents()
                If (GlobalVars.ResultError(Handle)) Then
                    Exit Do
                Else
                    Threading.Thread.Sleep(1)
                End If
            End If
        Loop While (GlobalVars.MsgOkTimeout = False And GlobalVars.FormCLosingFlag = False)

        If GlobalVars.ResultError(Handle) Then
            Me.TmrMsgOk.Enabled = False
            Return False

        ElseIf GlobalVars.MsgOkTimeout Then

            Return False
        Else
            Me.TmrMsgOk.Enabled = False
            Return True
        End If

    End Function

    ''' <summary>
    ''' Writes the fixed value &amp;H800 to register 2 through handle 8. Nothing is sent when
    ''' disconnected, and the wait result is ignored.
    ''' </summary>
    Private Sub BtnSetHome_Click(sender As Object, e As EventArgs) Handles BtnSetHome.Click
        If Modbus.IsConnected() Then
            GlobalVars.X = Modbus.PresetSingleRegister(8, GlobalVars.Current_Slave_ID, 2, 1)
            Modbus.Register(8, 0) = "&H800"
            Modbus.UpdateOnce(8)
            WaitForSendOk(8)
        End If
    End Sub

    Private Sub BtnGoToAbsolutePosition_Click(sender As Object, e As EventArgs) Handles BtnGoToAbsolutePosition.Click
        ' The absolute flag is set before DoMotion, and the integer from ValidateTextbox is
        ' converted to the string Steps parameter.
        GlobalVars.DoMotionAbsoluteFlag = True
        DoMotion(ValidateTextbox(TxtAbsolutePositionCommand.Text))
    End Sub

    Private Sub btnGoHome_Click(sender As Object, e As EventArgs) Handles btnGoHome.Click
        GlobalVars.DoMotionAbsoluteFlag = True
        ' Going home means an absolute move to 0: the integer 0 becomes "0" for Steps and is sent
        ' as two zero words.
        DoMotion(0)
    End Sub

End Class
