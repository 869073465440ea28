' Event handlers on the main form that clamp drive-setting text boxes, switch the active slave,
' scan the bus for slaves and send single-register commands to the drive over Modbus. Register
' writes share one call order on the Modbus object: PresetSingleRegister on index 8 with
' Current_Slave_ID and a register number, set_Register(8, 0, value), UpdateOnce(8), then
' WaitForSendOk(8), and many handlers wrap this between ModbusDisableReadHandles and
' ModbusEnableReadHandles. Register 2 receives the values from the mode, enable, direction, stop
' and restart handlers, and speed and acceleration go to registers 14 and 12. Form state links the
' handlers: SearchSlaveFlag mutes the slave combo boxes during a scan, Current_Slave_ID addresses
' each register write, and LastDirCommand carries the direction between the direction and enable
' buttons.
Option Explicit On
Imports System.IO.Ports
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Passes the text through ValidateTextbox, then clamps it to 1..247, the unicast slave address
    ''' range of Modbus. For example, "0" becomes 1 and "300" becomes 247. Other handlers call this
    ''' directly with Nothing arguments to force the clamp.
    ''' </summary>
    Private Sub TxtSLVAddr_Validated(sender As System.Object, e As System.EventArgs) Handles TxtSLVAddr.Validated
        TxtSLVAddr.Text = ValidateTextbox(TxtSLVAddr.Text)
        If Val(TxtSLVAddr.Text) <= 1 Then
            TxtSLVAddr.Text = 1
        ElseIf Val(TxtSLVAddr.Text) >= 247 Then
            TxtSLVAddr.Text = 247
        End If
    End Sub

    ''' <summary>
    ''' Clamps the encoder value to 0..32000 after ValidateTextbox, so a negative entry becomes 0
    ''' and 40000 becomes 32000.
    ''' </summary>
    Private Sub TxtEncPPR_Validated(sender As System.Object, e As System.EventArgs) Handles TxtEncPPR.Validated
        TxtEncPPR.Text = ValidateTextbox(TxtEncPPR.Text)
        If Val(TxtEncPPR.Text) <= 0 Then
            TxtEncPPR.Text = 0
        ElseIf Val(TxtEncPPR.Text) >= 32000 Then
            TxtEncPPR.Text = 32000
        End If
    End Sub
    ''' <summary>
    ''' Clamps to the signed 32-bit range. The Integer literal &amp;H80000000 is -2147483648, and
    ''' &amp;H7FFFFFFF&amp; is the Long 2147483647, so both bounds compare against Val's Double
    ''' result without overflow.
    ''' </summary>
    Private Sub txtMSteps_Validated(sender As System.Object, e As System.EventArgs) Handles txtMSteps.Validated
        txtMSteps.Text = ValidateTextbox(txtMSteps.Text)
        If Val(txtMSteps.Text) <= &H80000000 Then
            txtMSteps.Text = &H80000000
        ElseIf Val(txtMSteps.Text) >= &H7FFFFFFF& Then
            txtMSteps.Text = &H7FFFFFFF
        End If
    End Sub
    ''' <summary>
    ''' Uses the same signed 32-bit clamp as txtMSteps for the absolute position target.
    ''' </summary>
    Private Sub TxtAbsolutePositionCommand_Validated(sender As System.Object, e As System.EventArgs) Handles TxtAbsolutePositionCommand.Validated
        TxtAbsolutePositionCommand.Text = ValidateTextbox(TxtAbsolutePositionCommand.Text)
        If Val(TxtAbsolutePositionCommand.Text) <= &H80000000 Then
            TxtAbsolutePositionCommand.Text = &H80000000
        ElseIf Val(TxtAbsolutePositionCommand.Text) >= &H7FFFFFFF& Then
            TxtAbsolutePositionCommand.Text = &H7FFFFFFF
        End If
    End Sub

    ''' <summary>
    ''' Clamps speed to the unsigned 16-bit range 0..65535. BtnSpeedPlus and BtnSpeedMinus rely on
    ''' this to bound their 500-step changes before the value is written to register 14.
    ''' </summary>
    Private Sub TxtMotionSpeed_Validated(sender As System.Object, e As System.EventArgs) Handles TxtMotionSpeed.Validated
        TxtMotionSpeed.Text = ValidateTextbox(TxtMotionSpeed.Text)
        If Val(TxtMotionSpeed.Text) <= 0 Then
            TxtMotionSpeed.Text = 0
        ElseIf Val(TxtMotionSpeed.Text) >= 65535 Then
            TxtMotionSpeed.Text = 65535
        End If
    End Sub
    ''' <summary>
    ''' Clamps acceleration to 0..65535, the bound that BtnAccPlus and BtnAccMinus depend on before
    ''' they write register 12.
    ''' </summary>
    Private Sub TxtMotionAcceleration_Validated(sender As System.Object, e As System.EventArgs) Handles TxtMotionAcceleration.Validated
        TxtMotionAcceleration.Text = ValidateTextbox(TxtMotionAcceleration.Text)
        If Val(TxtMotionAcceleration.Text) <= 0 Then
            TxtMotionAcceleration.Text = 0
        ElseIf Val(TxtMotionAcceleration.Text) >= 65535 Then
            TxtMotionAcceleration.Text = 65535
        End If
    End Sub

    Private Sub TmrMotionTest_Tick(sender As System.Object, e As System.EventArgs) Handles TmrMotionTest.Tick

    End Sub
    ''' <summary>
    ''' The combo index is zero-based, so slave ID = index + 1, and index 10 selects slave 11.
    ''' </summary>
    Private Sub CmbSlaveAddress_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles CmbSlaveAddress.SelectedIndexChanged

        ' During a slave scan only the ID is tracked. The text box resets and parameter reload
        ' below are skipped, so the scan is not interleaved with other traffic.
        If SearchSlaveFlag = True Then
            Current_Slave_ID = CmbSlaveAddress.SelectedIndex + 1
            Exit Sub
        End If
        Current_Slave_ID = CmbSlaveAddress.SelectedIndex + 1
        LastSlaveId = Current_Slave_ID
        TxtPP_Gain.Text = "0"
        TxtPIGain.Text = "0"
        TxtPFFGain.Text = "0"

        ' Zeroes the fields and runs each validator, so every box holds its clamped minimum (the
        ' slave address box shows 1, not 0) until btnReadParams_Click runs.
        TxtSLVAddr.Text = "0"
        TxtEncPPR.Text = "0"

        TxtMotionSpeed.Text = "0"
        TxtMotionAcceleration.Text = "0"
        TxtPP_Gain_Validated(Nothing, Nothing)
        TxtPFFGain_Validated(Nothing, Nothing)
        TxtPIGain_Validated(Nothing, Nothing)
        TxtSLVAddr_Validated(Nothing, Nothing)
        TxtEncPPR_Validated(Nothing, Nothing)
        TxtMotionAcceleration_Validated(Nothing, Nothing)
        TxtMotionSpeed_Validated(Nothing, Nothing)
        btnReadParams_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Disables itself on its first tick, so each time the timer is enabled it raises MsgOkTimeout
    ''' once.
    ''' </summary>
    Private Sub TmrMsgOk_Tick(sender As System.Object, e As System.EventArgs) Handles TmrMsgOk.Tick
        MsgOkTimeout = True
        TmrMsgOk.Enabled = False
    End Sub

    ''' <summary>
    ''' Polls addresses 1 to 247 with a one-register holding read and fills cmbAvailableSlaves with
    ''' every address that answers. Each address gets one retry, and the scan uses a 100 ms Modbus
    ''' timeout. The rest of the UI is disabled while the scan runs, and it is re-enabled
    ''' afterwards.
    ''' </summary>
    Private Sub BtnSearchAvailableSlaves_Click(sender As System.Object, e As System.EventArgs) Handles BtnSearchAvailableSlaves.Click
        ' Saved so that the selected slave and the normal timeout can be restored after the scan.
        ' The short timeout otherwise applies only to the scan.
        Dim OrigSlaveIndex As Byte = CmbSlaveAddress.SelectedIndex
        Dim OrigTimeout As Integer = Modbus.Timeout

        Modbus.Timeout = 100
        If Modbus.IsConnected Then
            grpParams.Enabled = False
            grpStreamData.Enabled = False
            GrpModbus.Enabled = False
            GrpMotion.Enabled = False

            grpModeSelection.Enabled = False
            grpSpeedControl.Enabled = False

            btnEnableDisableMotor.Enabled = False
            btnRestartDrive.Enabled = False


            BtnStopSearch.Text = "Stop Search"
            BtnStopSearch.Visible = True
            lblSlaveSearchDisplay.Visible = True
            lblSlaveSearchDisplay.Text = "Query Slave Add. 1"

            ' Read handles and SearchSlaveFlag are switched for the whole loop and restored
            ' afterwards, so the combo box events and the periodic reads do not act on the
            ' addresses being probed.
            ModbusDisableReadHandles()
            cmbAvailableSlaves.Items.Clear()
            SearchSlaveFlag = True
            StatusBar.Text = ""
            ' A Byte counter is safe here. After 247 the loop variable becomes 248, which still
            ' fits in the 0..255 range of Byte.
            For slaveAddresses As Byte = 1 To 247 Step 1
                ' BtnStopSearch_Click sets this text, and the check runs before each address, so a
                ' stop request takes effect at the next address, not in the middle of a query.
                If BtnStopSearch.Text = "Stopping..." Then
                    BtnStopSearch.Visible = False
                    lblSlaveSearchDisplay.Visible = False

                    Exit For
                End If
                ' Appends to the previous result, so the bar reads for example "Slave Add. 4 not
                ' found,  Seaching for Slave Add. 5 ... Total 1 Devices Found." until this
                ' address's result replaces it.
                StatusBar.Text = StatusBar.Text + "  Seaching for Slave Add. " + CStr(slaveAddresses) + vbTab + _
                                ". Total " + CStr(cmbAvailableSlaves.Items.Count) + " Devices Found."
                ' The read targets slaveAddresses, not Current_Slave_ID. Index 3 is then triggered
                ' once and awaited.
                X = Modbus.ReadHoldingRegisters(3, slaveAddresses, 1, 1, 1)
                Modbus.UpdateOnce(3)

                lblSlaveSearchDisplay.Text = "Query Slave Add. " + CStr(slaveAddresses)

                If WaitForSendOk(3) Then
                    cmbAvailableSlaves.Items.Add(slaveAddresses)
                    StatusBar.Text = "Slave Add. " + CStr(slaveAddresses) + " Found,"
                Else
                    ' An address that fails the first wait is polled once more before it is
                    ' reported as not found. That is two attempts at the 100 ms timeout.
                    Modbus.UpdateOnce(3)
                    If WaitForSendOk(3) Then
                        cmbAvailableSlaves.Items.Add(slaveAddresses)
                        StatusBar.Text = "Slave Add. " + CStr(slaveAddresses) + " Found,"
                    Else
                        StatusBar.Text = "Slave Add. " + CStr(slaveAddresses) + " not found,"
                    End If

                End If
                ' Selecting index 0 raises cmbAvailableSlaves_SelectedIndexChanged, which ignores
                ' it while SearchSlaveFlag is True.
                If cmbAvailableSlaves.Items.Count > 0 Then
                    cmbAvailableSlaves.SelectedIndex = 0
                    cmbAvailableSlaves.Enabled = True
                Else
                    cmbAvailableSlaves.Enabled = False
                End If

            Next

            ModbusEnableReadHandles()
        End If
        Modbus.Timeout = OrigTimeout
        SearchSlaveFlag = False
        ' Restores the selection made before the scan. The flag is cleared first, so if the index
        ' differs, the change handler performs its full reset and parameter read.
        CmbSlaveAddress.SelectedIndex = OrigSlaveIndex
        BtnStopSearch.Visible = False
        lblSlaveSearchDisplay.Visible = False
        ' The CByte conversion holds, because the list can contain at most 247 addresses.
        Dim totalSlaves As Byte
        totalSlaves = CByte(cmbAvailableSlaves.Items.Count)
        If totalSlaves = 1 Then
            StatusBar.Text = "1 Device found"
        ElseIf totalSlaves > 1 Then
            StatusBar.Text = CStr(totalSlaves) + " Devices Found"
        Else
            StatusBar.Text = "No Slaves Found"
        End If

        grpParams.Enabled = True
        grpStreamData.Enabled = True
        GrpModbus.Enabled = True
        GrpMotion.Enabled = True

        grpModeSelection.Enabled = True
        grpSpeedControl.Enabled = True

        btnEnableDisableMotor.Enabled = True
        btnRestartDrive.Enabled = True


    End Sub

    ''' <summary>
    ''' Each item is a slave address, so index = address - 1. Picking 11 selects index 10, and the
    ''' CmbSlaveAddress handler then sets Current_Slave_ID back to 11. This is skipped during a
    ''' scan.
    ''' </summary>
    Private Sub cmbAvailableSlaves_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cmbAvailableSlaves.SelectedIndexChanged
        If SearchSlaveFlag = False Then
            CmbSlaveAddress.SelectedIndex = Val(cmbAvailableSlaves.SelectedItem.ToString) - 1
        End If
    End Sub

    ''' <summary>
    ''' StartupFinished stops the handler from reconfiguring Modbus while the combo box is filled
    ''' during startup. Afterwards, the selected item becomes RefreshDelay before ModbusConfigs is
    ''' called.
    ''' </summary>
    Private Sub CmbPollDelay_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles CmbPollDelay.SelectedIndexChanged
        If StartupFinished Then
            RefreshDelay = Val(CmbPollDelay.SelectedItem)
            ModbusConfigs()
        End If
    End Sub


    ''' <summary>
    ''' Opens the manual PDF from the application's startup folder with the system's default handler
    ''' for the file.
    ''' </summary>
    Private Sub UserManualToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles UserManualToolStripMenuItem.Click
        Process.Start(Application.StartupPath + "\RMCS-2303.pdf")
    End Sub

    ''' <summary>
    ''' Opens the online manual in the default browser through the shell.
    ''' </summary>
    Private Sub UserMaualOnlineToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles UserMaualOnlineToolStripMenuItem.Click
        Process.Start("https://vendor.example/downloads/RMCS-2303.pdf")
    End Sub

    ''' <summary>
    ''' Writes 0 to register 4, then writes a value built from the current slave ID to register 0.
    ''' The user must confirm first, and each write is separated by 500 ms pauses.
    ''' </summary>
    Private Sub btnResetDefaults_Click(sender As System.Object, e As System.EventArgs) Handles btnResetDefaults.Click

            ' Exits before ModbusDisableReadHandles, so the enable call at the end still pairs
            ' with the disable on every path that reaches it.
            If Not Modbus.IsConnected Then
                MsgBox("Not Connected", MsgBoxStyle.Critical)
                Exit Sub
            End If
            ModbusDisableReadHandles()
            If MsgBox("Pressing Yes will reset all parameters and program the software slave address to 11." + vbCrLf + vbCrLf + _
                      "Are you sure want to continue?", MsgBoxStyle.YesNo, "Rhino 2303 - Reset all parameters on all drives !!!") = MsgBoxResult.Yes Then
                ' switch off all indicators
                grpParams.Enabled = False
                grpStreamData.Enabled = False
                GrpModbus.Enabled = False
                GrpMotion.Enabled = False

                grpModeSelection.Enabled = False
                grpSpeedControl.Enabled = False

                btnEnableDisableMotor.Enabled = False
                btnRestartDrive.Enabled = False
                ' Thread.Sleep runs on the UI thread, so the form stops responding for each 500 ms
                ' pause.
                Dim ControlSleep As Short = 500   ' used by control to sleep after resetting a register
                System.Threading.Thread.Sleep(ControlSleep)
                Dim sendOk As Boolean = False
                If Modbus.IsConnected Then
                    X = Modbus.PresetSingleRegister(8, Current_Slave_ID, 4, 1)
                    Modbus.set_Register(8, 0, 0) ' reset parameters to default slaveid = 0B
                    Modbus.UpdateOnce(8)
                    If WaitForSendOk(8) Then
                        sendOk = True


                    Else
                        sendOk = False
                    End If
                    ' The write to register 0 happens only after register 4 is acknowledged. If
                    ' the first write fails, the GoTo skips both final messages, because the
                    ' failure was already reported.
                    If sendOk Then
                        System.Threading.Thread.Sleep(ControlSleep)
                        X = Modbus.PresetSingleRegister(8, Current_Slave_ID, 0, 1)
                        ' Hex of the slave ID followed by "FF" is parsed as hexadecimal. For slave
                        ' 5 the string passed to AddZerosToHexString is "5FF", and CUInt reads the
                        ' result with the &H prefix.
                        Modbus.set_Register(8, 0, CUInt("&H" & AddZerosToHexString(Hex(Current_Slave_ID) & "FF")))
                        Modbus.UpdateOnce(8)

                        If WaitForSendOk(8) Then
                            sendOk = True
                        Else
                            sendOk = False
                        End If
                    Else
                        MsgBox("Write Fail, please try again....", MsgBoxStyle.OkOnly, "Write Error...")
                        GoTo parameters_clear_up
                    End If
                End If

                If sendOk = True Then
                    MsgBox("Drive Reset Successful. Restart drive to apply default setttings." + vbCrLf + vbCrLf + _
                           "If no physical jumpers for Slave Id setting are installed, slave id will be 11.", MsgBoxStyle.OkOnly, "Rhino 2303 Drive Reset Successful")
                Else
                    MsgBox("Write Fail, please try again....", MsgBoxStyle.OkOnly, "Rhino 2303 Drive Write Error...")
                End If
parameters_clear_up:

                grpParams.Enabled = True
                grpStreamData.Enabled = True
                GrpModbus.Enabled = True
                GrpMotion.Enabled = True

                grpModeSelection.Enabled = True
                grpSpeedControl.Enabled = True
                btnEnableDisableMotor.Enabled = True
                btnRestartDrive.Enabled = True

        End If
        ' Runs on both the Yes and No paths, which balances the ModbusDisableReadHandles call made
        ' before the prompt.
        ModbusEnableReadHandles()
    End Sub

    ''' <summary>
    ''' Runs the same reset as the button. The Nothing arguments are unused by that handler.
    ''' </summary>
    Private Sub ResetParametersToDefaultToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ResetParametersToDefaultToolStripMenuItem.Click
        btnResetDefaults_Click(Nothing, Nothing)
    End Sub


    ''' <summary>
    ''' Adds 500, then the validator clamps the result. For example, 65200 becomes 65700, which is
    ''' clamped to 65535. The clamped text is written to register 14, and UpdateEnable(7) is then
    ''' called.
    ''' </summary>
    Private Sub BtnSpeedPlus_Click(sender As Object, e As EventArgs) Handles BtnSpeedPlus.Click
        Dim TempMotionSpeed As Integer = Val(TxtMotionSpeed.Text)
        TempMotionSpeed += 500
        TxtMotionSpeed.Text = TempMotionSpeed
        ValidateTextbox(TxtMotionSpeed.Text)
        TxtMotionSpeed_Validated(Nothing, Nothing)
        If (Modbus.IsConnected) Then
            X = Modbus.PresetSingleRegister(8, Current_Slave_ID, 14, 1)
            Modbus.set_Register(8, 0, Val(ValidateTextbox(TxtMotionSpeed.Text)))
            Modbus.UpdateOnce(8)
            WaitForSendOk(8)
            Modbus.UpdateEnable(7)
        End If
    End Sub

    ''' <summary>
    ''' Subtracts 500 and clamps the result, so 300 becomes -200 and then 0 before it is written to
    ''' register 14.
    ''' </summary>
    Private Sub BtnSpeedMinus_Click(sender As Object, e As EventArgs) Handles BtnSpeedMinus.Click
        Dim TempMotionSpeed As Integer = Val(TxtMotionSpeed.Text)
        TempMotionSpeed -= 500
        TxtMotionSpeed.Text = TempMotionSpeed
        ValidateTextbox(TxtMotionSpeed.Text)
        TxtMotionSpeed_Validated(Nothing, Nothing)

        If (Modbus.IsConnected) Then
            X = Modbus.PresetSingleRegister(8, Current_Slave_ID, 14, 1)
            Modbus.set_Register(8, 0, Val(ValidateTextbox(TxtMotionSpeed.Text)))
            Modbus.UpdateOnce(8)
            WaitForSendOk(8)

        End If
    End Sub

    ''' <summary>
    ''' Adds 500 to acceleration with the same clamp, writes it to register 12 and calls
    ''' UpdateEnable(7). SelectAll leaves the text highlighted, so typing replaces it.
    ''' </summary>
    Private Sub BtnAccPlus_Click(sender As Object, e As EventArgs) Handles BtnAccPlus.Click
        Dim TempMotionAcceleration As Integer = Val(TxtMotionAcceleration.Text)
        TempMotionAcceleration += 500
        TxtMotionAcceleration.Text = TempMotionAcceleration
        ValidateTextbox(TxtMotionAcceleration.Text)
        TxtMotionAcceleration_Validated(Nothing, Nothing)

        If (Modbus.IsConnected) Then
            X = Modbus.PresetSingleRegister(8, Current_Slave_ID, 12, 1)
            Modbus.set_Register(8, 0, Val(ValidateTextbox(TxtMotionAcceleration.Text)))
            Modbus.UpdateOnce(8)
            WaitForSendOk(8)
            Modbus.UpdateEnable(7)
        End If
        TxtMotionAcceleration.SelectAll()
    End Sub

    ''' <summary>
    ''' Subtracts 500, clamps at 0, writes the result to register 12 and calls UpdateEnable(7).
    ''' </summary>
    Private Sub BtnAccMinus_Click(sender As Object, e As EventArgs) Handles BtnAccMinus.Click
        Dim TempMotionAcceleration As Integer = Val(TxtMotionAcceleration.Text)
        TempMotionAcceleration -= 500
        TxtMotionAcceleration.Text = TempMotionAcceleration
        ValidateTextbox(TxtMotionAcceleration.Text)
        TxtMotionAcceleration_Validated(Nothing, Nothing)

        If (Modbus.IsConnected) Then
            X = Modbus.PresetSingleRegister(8, Current_Slave_ID, 12, 1)
            Modbus.set_Register(8, 0, Val(ValidateTextbox(TxtMotionAcceleration.Text)))
            Modbus.UpdateOnce(8)
            WaitForSendOk(8)
            Modbus.UpdateEnable(7)
        End If
        TxtMotionAcceleration.SelectAll()
    End Sub

    ''' <summary>
    ''' Writes &amp;H701 to register 2. The jog buttons reuse this on mouse-up, and mode 2 sends it
    ''' right after switching.
    ''' </summary>
    Private Sub BtnStop_Click(sender As Object, e As EventArgs) Handles BtnStop.Click
        If Modbus.IsConnected Then
            X = Modbus.PresetSingleRegister(8, Current_Slave_ID, 2, 1)
            Modbus.set_Register(8, 0, &H701)
            Modbus.UpdateOnce(8)
            WaitForSendOk(8)
        End If

    End Sub

    ''' <summary>
    ''' Writes &amp;H700 to register 2, which differs from BtnStop only in the low byte.
    ''' </summary>
    Private Sub BtnEStop_Click(sender As Object, e As EventArgs) Handles BtnEStop.Click
        If Modbus.IsConnected Then
            X = Modbus.PresetSingleRegister(8, Current_Slave_ID, 2, 1)
            Modbus.set_Register(8, 0, &H700)
            Modbus.UpdateOnce(8)
            WaitForSendOk(8)
        End If
    End Sub

    Private Sub ResetDrive()

    End Sub

    ''' <summary>
    ''' Only changes the button text. The search loop polls that text before each address and ends
    ''' when it reads "Stopping...".
    ''' </summary>
    Private Sub BtnStopSearch_Click(sender As Object, e As EventArgs) Handles BtnStopSearch.Click
        BtnStopSearch.Text = "Stopping..."
    End Sub

    ''' <summary>
    ''' Jogging is a relative move to a large target, 1073741823 (2^30 − 1). The move runs while the
    ''' button is held, and BtnJogPlus_MouseUp stops it through BtnStop_Click.
    ''' </summary>
    Private Sub BtnJogPlus_MouseDown(sender As Object, e As MouseEventArgs) Handles BtnJogPlus.MouseDown
        DoMotionAbsoluteFlag = False
        DoMotion("1073741823")
    End Sub

    Private Sub BtnJogPlus_MouseUp(sender As Object, e As MouseEventArgs) Handles BtnJogPlus.MouseUp
        BtnStop_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Mirrors BtnJogPlus with the negative target, and mouse-up stops the move the same way.
    ''' </summary>
    Private Sub BtnJogMinus_MouseDown(sender As Object, e As MouseEventArgs) Handles BtnJogMinus.MouseDown
        DoMotionAbsoluteFlag = False
        DoMotion("-1073741823")
    End Sub

    Private Sub BtnJogMinus_MouseUp(sender As Object, e As MouseEventArgs) Handles BtnJogMinus.MouseUp
        BtnStop_Click(Nothing, Nothing)
    End Sub


    ''' <summary>
    ''' Each index shows its own panel and, when ModeSelectioExecuteModbus is set and the bus is
    ''' connected, writes its value to register 2: index 0 writes &amp;H1, index 1 writes &amp;H101
    ''' and index 2 writes &amp;H201. The short-circuit-free And also evaluates IsConnected when the
    ''' flag is False.
    ''' </summary>
    Private Sub CmbModeSelection_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbModeSelection.SelectedIndexChanged
        If cmbModeSelection.SelectedIndex = 0 Then
            GrpMotion.Visible = False
            grpSpeedControl.Visible = False
            lblAnalogMode.Visible = True
            ' Places the label inside the hidden motion group's area, offset 20 to the right and
            ' 50 down.
            lblAnalogMode.Left = GrpMotion.Left + 20
            lblAnalogMode.Top = GrpMotion.Top + 50
            If (ModeSelectioExecuteModbus) And Modbus.IsConnected Then
                ModbusDisableReadHandles()
                X = Modbus.PresetSingleRegister(8, Current_Slave_ID, 2, 1)
                Modbus.set_Register(8, 0, &H1)
                Modbus.UpdateOnce(8)
                WaitForSendOk(8)
                ModbusEnableReadHandles()
            End If
        ElseIf cmbModeSelection.SelectedIndex = 1 Then

            GrpMotion.Visible = False
            lblAnalogMode.Visible = False
            ' Moves the speed panel into the position and width of the hidden motion group, so
            ' both modes share one screen area.
            grpSpeedControl.Top = GrpMotion.Top
            grpSpeedControl.Left = GrpMotion.Left
            grpSpeedControl.Width = GrpMotion.Width
            grpSpeedControl.Visible = True
            If (ModeSelectioExecuteModbus) And Modbus.IsConnected Then
                ModbusDisableReadHandles()
                X = Modbus.PresetSingleRegister(8, Current_Slave_ID, 2, 1)
                Modbus.set_Register(8, 0, &H101)
                Modbus.UpdateOnce(8)
                WaitForSendOk(8)
                ModbusEnableReadHandles()
            End If

        ElseIf cmbModeSelection.SelectedIndex = 2 Then
            GrpMotion.Visible = True
            grpSpeedControl.Visible = False
            lblAnalogMode.Visible = False
            If (ModeSelectioExecuteModbus) And Modbus.IsConnected Then
                ModbusDisableReadHandles()
                X = Modbus.PresetSingleRegister(8, Current_Slave_ID, 2, 1)
                Modbus.set_Register(8, 0, &H201)
                Modbus.UpdateOnce(8)
                WaitForSendOk(8)

                ' The stop value &H701 follows the mode write, so the read handles are re-enabled
                ' only after both writes.
                BtnStop_Click(Nothing, Nothing)
                ModbusEnableReadHandles()
            End If

        End If
        ' Runs on every index change, including when nothing was written because of the flag or
        ' the connection.
        Modbus.UpdateEnable(4)

    End Sub


    ''' <summary>
    ''' Builds a hex string of mode byte plus state byte and writes its numeric value to register 2.
    ''' For example, mode 1 with LastDirCommand &amp;H9 enables with "&amp;H0109" = 265 and disables
    ''' with "&amp;H0108" = 264. Mode 2 enables with "&amp;H0201" = 513.
    ''' </summary>
    Private Sub BtnEnableDisableMotor_Click(sender As Object, e As EventArgs) Handles btnEnableDisableMotor.Click
        Dim tempCommand As String = ""

        If cmbModeSelection.SelectedIndex = 0 Then
            tempCommand = "&H00"
        ElseIf cmbModeSelection.SelectedIndex = 1 Then
            tempCommand = "&H01"
        ElseIf cmbModeSelection.SelectedIndex = 2 Then
            tempCommand = "&H02"
        End If
        btnEnableDisableMotor.Enabled = False
        If btnEnableDisableMotor.Text = "Enable Motor" Then
            If Modbus.IsConnected Then

                ' Only mode 1 carries the direction bit. Other modes always use 01 to enable and
                ' 00 to disable.
                If cmbModeSelection.SelectedIndex = 1 Then
                    If LastDirCommand = &H9 Then
                        tempCommand += "09"
                    Else
                        tempCommand += "01"
                    End If
                Else
                    tempCommand += "01"
                End If
                ModbusDisableReadHandles()
                X = Modbus.PresetSingleRegister(8, Current_Slave_ID, 2, 1)
                ' CUInt parses the &H prefix, so the string becomes a number before it reaches
                ' set_Register.
                Modbus.set_Register(8, 0, CUInt(tempCommand))
                Modbus.UpdateOnce(8)
                WaitForSendOk(8)
                ModbusEnableReadHandles()

            End If
        Else
            If Modbus.IsConnected Then
                If cmbModeSelection.SelectedIndex = 1 Then
                    If LastDirCommand = &H9 Then
                        tempCommand += "08"
                    Else
                        tempCommand += "00"
                    End If
                Else
                    tempCommand += "00"
                End If
                ModbusDisableReadHandles()

                X = Modbus.PresetSingleRegister(8, Current_Slave_ID, 2, 1)
                Modbus.set_Register(8, 0, CUInt(tempCommand))
                Modbus.UpdateOnce(8)
                WaitForSendOk(8)
                ModbusEnableReadHandles()

            End If
        End If


    End Sub

    ''' <summary>
    ''' Sends &amp;H0109 or &amp;H0101 to register 2 and flips LastDirCommand to match. These values
    ''' equal the mode 1 enable commands for each direction.
    ''' </summary>
    Private Sub BtnChangeDirection_Click(sender As Object, e As EventArgs) Handles btnChangeDirection.Click
        If Modbus.IsConnected Then
            ModbusDisableReadHandles()
            X = Modbus.PresetSingleRegister(8, Current_Slave_ID, 2, 1)
            ' LastDirCommand only toggles between &H1 and &H9. BtnEnableDisableMotor_Click reads
            ' it, so the chosen direction survives a disable and re-enable.
            If LastDirCommand = &H1 Then
                LastDirCommand = &H9
                Modbus.set_Register(8, 0, "&H0109")
            Else
                LastDirCommand = &H1
                Modbus.set_Register(8, 0, "&H0101")
            End If
            Modbus.UpdateOnce(8)
            WaitForSendOk(8)
            ' Calls UpdateEnable(4) after the write, the same call the mode handler makes after
            ' its writes.
            Modbus.UpdateEnable(4)
            ModbusEnableReadHandles()
        End If
    End Sub

    ''' <summary>
    ''' Writes &amp;H900 to register 2 for the current slave. The reset-defaults message asks the
    ''' user to do this so the defaults take effect.
    ''' </summary>
    Private Sub BtnRestartDrive_Click(sender As Object, e As EventArgs) Handles btnRestartDrive.Click
        If Modbus.IsConnected Then
            X = Modbus.PresetSingleRegister(8, Current_Slave_ID, 2, 1)
            Modbus.set_Register(8, 0, &H900)

            Modbus.UpdateOnce(8)
            WaitForSendOk(8)
        End If
    End Sub

    ''' <summary>
    ''' Disposes the designer's component container when called from Dispose(). The base call sits
    ''' in Finally, so it runs even if disposing a component throws.
    ''' </summary>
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

End Class
