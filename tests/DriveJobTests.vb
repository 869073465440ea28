Imports System.Windows.Forms
Imports Xunit

''' <summary>Each job frmMain offers on the drive, clicked or typed as a user does, against the drive stand-in.</summary>
Public Class DriveJobTests
    ''' <summary>
    ''' A single "OK" answer, for an action that raises exactly one message box.
    ''' </summary>
    Private Shared ReadOnly Ok As String() = {"OK"}

    <Fact>
    Public Sub ReadParametersFillsTheBoxesAndModeFromTheDrive()
        WithDrive({"1", "2=513", "4=40", "5=12", "8=30", "9=2000", "12=800", "13=1500"},
                  Sub(drive, form)
                      Assert.Equal({"40", "12", "30", "1", "2000", "800", "1500"},
                                   {form.TxtPP_Gain.Text, form.TxtPIGain.Text, form.TxtPFFGain.Text, form.TxtSLVAddr.Text, form.TxtEncPPR.Text, form.TxtMotionAcceleration.Text, form.TxtMotionSpeed.Text})
                      Assert.Equal(2, form.cmbModeSelection.SelectedIndex)
                      Assert.Contains("Mode : 2 (Position)", form.lblDBG.Text)
                      Assert.Contains("Motor Enabled", form.lblDBG.Text)
                      Assert.Equal("Disable Motor", form.btnEnableDisableMotor.Text)

                      drive.Slaves(1)(4) = 41
                      form.btnReadParams.PerformClick()
                      WaitFor(Function() form.TxtPP_Gain.Text = "41")
                      drive.Slaves(1)(4) = 42
                      form.ReadParametersFromDriveToolStripMenuItem.PerformClick()
                      WaitFor(Function() form.TxtPP_Gain.Text = "42")

                      ' The second click on btnConnect disconnects, and a read attempt then
                      ' reports "Not Connected".
                      form.btnConnect.PerformClick()
                      Assert.Equal({"Not Connected"}, Answering(Ok, Sub() form.btnReadParams.PerformClick()))
                  End Sub)
    End Sub

    <Fact>
    Public Sub WriteParametersWritesEveryBoxThenTheSlaveId()
        WithDrive({"1"},
                  Sub(drive, form)
                      form.TxtPP_Gain.Text = "300"
                      form.TxtPIGain.Text = "20"
                      form.TxtPFFGain.Text = "30"
                      form.TxtEncPPR.Text = "4000"
                      form.TxtMotionSpeed.Text = "1000"
                      form.TxtMotionAcceleration.Text = "500"
                      Assert.Equal({"Write Parameters Successful."}, Answering(Ok, Sub() form.btnWriteParams.PerformClick()))
                      Dim registers As Integer() = drive.Slaves(1)
                      Assert.Equal({255, 20, 30, 4000, 500, 1000}, {registers(4), registers(6), registers(8), registers(10), registers(12), registers(14)})
                      Assert.Equal(1, registers(1))
                      ' Register 0 ends at 511: slave ID 1 in the high byte and 255 in the low
                      ' byte.
                      Assert.Equal(1 * 256 + 255, registers(0))

                      ' Removing the slave under the same lock Answer takes makes every request
                      ' unanswered, so the first write, the P gain, fails.
                      SyncLock drive.Slaves
                          drive.Slaves.Remove(1)
                      End SyncLock
                      ' Once the status bar shows the failure, slave 1 gets its registers back, so
                      ' the rest of the click runs against a live slave again.
                      Using OnceTrue(Function() form.StatusBar.Text = "P Gain Write Fail",
                                     Sub()
                                         SyncLock drive.Slaves
                                             drive.Slaves(1) = registers
                                         End SyncLock
                                     End Sub)
                          Assert.Equal({"Write Failed, Please try again..."}, Answering(Ok, Sub() form.btnWriteParams.PerformClick()))
                      End Using
                  End Sub)
    End Sub

    <Fact>
    Public Sub EnterWritesOneParameterAndANewSlaveAddressIsFollowed()
        ' Register 24 is the one shown in lblSpeed; it is preset here so the later change to 8 can
        ' be told apart.
        WithDrive({"1", "24=7"},
                  Sub(drive, form)
                      form.TxtPFFGain.Text = "77"
                      ' Enter writes only this box, the FF gain, to register 8.
                      PressEnter(form.TxtPFFGain)
                      Assert.Equal(77, drive.Slaves(1)(8))
                      Assert.Equal("FF Gain Write Success", form.StatusBar.Text)

                      form.TxtSLVAddr.Text = "9"
                      PressEnter(form.TxtSLVAddr)
                      Assert.Equal("Slave ID Write Success", form.StatusBar.Text)
                      Assert.Equal({9}, drive.Slaves.Keys.ToArray())
                      Assert.Equal("9", form.CmbSlaveAddress.Text)
                      ' Only slave 9 exists now, so lblSpeed showing 8 proves that polling follows
                      ' the new address.
                      drive.Slaves(9)(24) = 8
                      WaitFor(Function() form.lblSpeed.Text = "8" AndAlso form.TxtSLVAddr.Text = "9")
                  End Sub)
    End Sub

    <Fact>
    Public Sub ResetToDefaultsWritesOnlyWhenConfirmed()
        ' Presets apply to every slave, so slaves 1 and 3 both start with register 4 at 40.
        WithDrive({"1", "3", "4=40"},
                  Sub(drive, form)
                      form.CmbSlaveAddress.SelectedItem = "3"
                      WaitFor(Function() form.TxtPP_Gain.Text = "40")
                      ' Answering "No" raises only the question, and registers 0 and 4 of slave 3
                      ' stay at 0 and 40.
                      Dim asked As List(Of String) = Answering({"No"}, Sub() form.btnResetDefaults.PerformClick())
                      Assert.Single(asked)
                      Assert.Equal({0, 40}, {drive.Slaves(3)(0), drive.Slaves(3)(4)})

                      ' After "Yes", register 0 becomes 3*256+255 = 1023 and register 4 returns to
                      ' 0.
                      asked = Answering({"Yes", "OK"}, Sub() form.btnResetDefaults.PerformClick())
                      Assert.StartsWith("Drive Reset Successful.", asked.Last())
                      Assert.Equal({3 * 256 + 255, 0}, {drive.Slaves(3)(0), drive.Slaves(3)(4)})
                  End Sub)
    End Sub

    <Fact>
    Public Sub SearchFindsBothSlavesAndPickingOneReadsIt()
        WithDrive({"1", "2"},
                  Sub(drive, form)
                      ' Only slave 2 gets 99, so the box can show it only after a read of slave 2.
                      drive.Slaves(2)(4) = 99
                      ' Stop is clicked as soon as both slaves are listed, so the search does not
                      ' go on through the remaining IDs.
                      Using OnceTrue(Function() form.cmbAvailableSlaves.Items.Count = 2, Sub() form.BtnStopSearch.PerformClick())
                          form.BtnSearchAvailableSlaves.PerformClick()
                      End Using
                      Assert.Equal("2 Devices Found", form.StatusBar.Text)
                      Assert.Equal({CByte(1), CByte(2)}, form.cmbAvailableSlaves.Items.Cast(Of Byte)().ToArray())

                      ' Index 1 is slave 2, and choosing it both switches the address and reads
                      ' from that slave.
                      form.cmbAvailableSlaves.SelectedIndex = 1
                      Assert.Equal("2", form.CmbSlaveAddress.Text)
                      WaitFor(Function() form.TxtPP_Gain.Text = "99")
                  End Sub)
    End Sub

    <Fact>
    Public Sub AnotherSlaveOrPollDelayIsTakenAtOnce()
        WithDrive({"1", "2", "4=40"},
                  Sub(drive, form)
                      ' Slave 2 is changed after the start, so the 60 must come from a fresh read.
                      drive.Slaves(2)(4) = 60
                      form.CmbSlaveAddress.SelectedItem = "2"
                      ' The box is cleared to "0" at once, before any new read has answered.
                      Assert.Equal("0", form.TxtPP_Gain.Text)
                      WaitFor(Function() form.TxtPP_Gain.Text = "60")

                      ' The new poll delay reaches GlobalVars.RefreshDelay at once, and polling
                      ' keeps running.
                      form.CmbPollDelay.SelectedItem = "50"
                      Assert.Equal(50, GlobalVars.RefreshDelay)
                      drive.Slaves(2)(24) = 12
                      WaitFor(Function() form.lblSpeed.Text = "12")
                  End Sub)
    End Sub

    <Fact>
    Public Sub ModeSelectionWritesTheModeAndShowsItsPanel()
        ' Register 16 is preset to 5 so the target copied into register 20 can be checked.
        WithDrive({"1", "16=5"},
                  Sub(drive, form)
                      form.cmbModeSelection.SelectedIndex = 1
                      ' Mode 1 writes 0x101 to register 2, and mode 0 writes 0x1.
                      Assert.Equal(&H101, drive.Slaves(1)(2))
                      WaitFor(Function() form.lblDBG.Text.StartsWith("Mode : 1") AndAlso form.grpSpeedControl.Visible)

                      form.cmbModeSelection.SelectedIndex = 0
                      Assert.Equal(&H1, drive.Slaves(1)(2))
                      WaitFor(Function() form.lblDBG.Text.StartsWith("Mode : 0") AndAlso form.lblAnalogMode.Visible)

                      form.cmbModeSelection.SelectedIndex = 2
                      Assert.Equal(5, drive.Slaves(1)(20))
                      Assert.Equal(&H701, drive.Slaves(1)(2))
                      WaitFor(Function() form.GrpMotion.Visible AndAlso Not form.lblAnalogMode.Visible)
                  End Sub)
    End Sub

    <Fact>
    Public Sub MotorEnableDirectionAndRestart()
        ' Register 2 preset to 256 (0x100) is shown as a disabled motor.
        WithDrive({"1", "2=256"},
                  Sub(drive, form)
                      Assert.Equal("Enable Motor", form.btnEnableDisableMotor.Text)
                      form.btnEnableDisableMotor.PerformClick()
                      Assert.Equal(&H101, drive.Slaves(1)(2))
                      WaitFor(Function() form.lblDBG.Text.EndsWith("Motor Enabled FWD") AndAlso form.btnEnableDisableMotor.Enabled)
                      Assert.Equal("Disable Motor", form.btnEnableDisableMotor.Text)

                      form.btnChangeDirection.PerformClick()
                      ' A change of direction turns 0x101 into 0x109; disabling afterwards gives
                      ' 0x108.
                      Assert.Equal(&H109, drive.Slaves(1)(2))
                      WaitFor(Function() form.lblDBG.Text.EndsWith("Motor Enabled REV"))

                      form.btnEnableDisableMotor.PerformClick()
                      Assert.Equal(&H108, drive.Slaves(1)(2))
                      WaitFor(Function() form.btnEnableDisableMotor.Text = "Enable Motor")

                      form.btnRestartDrive.PerformClick()
                      Assert.Equal(&H900, drive.Slaves(1)(2))
                  End Sub)
    End Sub

    <Fact>
    Public Sub AbsoluteMovesGoHomeAndSetHome()
        WithDrive({"1", "2=513"},
                  Sub(drive, form)
                      form.TxtAbsolutePositionCommand.Text = "100000"
                      form.BtnGoToAbsolutePosition.PerformClick()
                      ' 100000 is 0x186A0, so the low word 0x86A0 goes to register 16 and the high
                      ' word 1 to register 18.
                      Assert.Equal({&H86A0, &H1}, {drive.Slaves(1)(16), drive.Slaves(1)(18)})
                      WaitFor(Function() form.lblCurrentPosition.Text = "100000")

                      ' -5 travels as two's complement words and must read back signed.
                      form.TxtAbsolutePositionCommand.Text = "-5"
                      form.BtnGoToAbsolutePosition.PerformClick()
                      WaitFor(Function() form.lblCurrentPosition.Text = "-5")

                      form.btnGoHome.PerformClick()
                      WaitFor(Function() form.lblCurrentPosition.Text = "0")

                      ' Setting register 20 directly stands for a move made outside the program.
                      drive.Slaves(1)(20) = 300
                      WaitFor(Function() form.lblCurrentPosition.Text = "300")
                      form.BtnSetHome.PerformClick()
                      Assert.Equal(&H800, drive.Slaves(1)(2))
                      WaitFor(Function() form.lblCurrentPosition.Text = "0")
                  End Sub)
    End Sub

    <Fact>
    Public Sub RelativeMovesStartFromThePositionAndWaitForStandstill()
        ' Starting at 1000, a step of -100 gives 900, and a step of +4000 then gives 4900.
        WithDrive({"1", "2=513", "20=1000"},
                  Sub(drive, form)
                      form.btnMN100.PerformClick()
                      WaitFor(Function() form.lblCurrentPosition.Text = "900")
                      form.btnM4000.PerformClick()
                      WaitFor(Function() form.lblCurrentPosition.Text = "4900")

                      ' Register 25 at 0 means the motion is not done; each 0x201 move sets it
                      ' back to 4.
                      drive.Slaves(1)(25) = 0
                      WaitFor(Function() GlobalVars.MotionStatus = 0)
                      form.txtMSteps.Text = "50"
                      ' If the click blocked past ten seconds, the form would be closed and
                      ' disposed, and the assertion below would fail.
                      Dim deadline As Date = Date.Now.AddSeconds(10)
                      Using OnceTrue(Function() Date.Now > deadline, Sub() form.Close())
                          form.btnMCommand.PerformClick()
                      End Using
                      Assert.False(form.IsDisposed, "Move + waited until the form closed")
                      WaitFor(Function() form.lblCurrentPosition.Text = "4950")

                      ' A nonzero speed in register 24 makes relative moves refused, and the
                      ' position stays at 4950.
                      drive.Slaves(1)(24) = 5
                      WaitFor(Function() form.lblSpeed.Text = "5")
                      Assert.Equal({"Motor is still in motion. Relative commands will work only when motor is steady."},
                                   Answering(Ok, Sub() form.btnM100.PerformClick()))
                      Assert.Equal(4950, drive.Slaves(1)(20))
                  End Sub)
    End Sub

    <Fact>
    Public Sub JogMovesUntilReleasedAndStopsAreSent()
        WithDrive({"1", "2=513"},
                  Sub(drive, form)
                      Dim press As New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)
                      Raise(form.BtnJogPlus, "OnMouseDown", press)
                      ' The target is copied into registers 20 and 21 by the move: high word
                      ' 0x3FFF, low word 0xFFFF.
                      Assert.Equal(1073741823, (drive.Slaves(1)(21) << 16) Or drive.Slaves(1)(20))
                      Raise(form.BtnJogPlus, "OnMouseUp", press)
                      Assert.Equal(&H701, drive.Slaves(1)(2))
                      Raise(form.BtnJogMinus, "OnMouseDown", press)
                      WaitFor(Function() form.lblCurrentPosition.Text = "-1073741823")
                      Raise(form.BtnJogMinus, "OnMouseUp", press)
                      Assert.Equal(&H701, drive.Slaves(1)(2))

                      ' EStop writes 0x700, and Stop writes 0x701.
                      form.BtnEStop.PerformClick()
                      Assert.Equal(&H700, drive.Slaves(1)(2))
                      form.BtnStop.PerformClick()
                      Assert.Equal(&H701, drive.Slaves(1)(2))
                  End Sub)
    End Sub

    <Fact>
    Public Sub SpeedAndAccelerationStepsStayWithinARegister()
        WithDrive({"1"},
                  Sub(drive, form)
                      form.TxtMotionSpeed.Text = "1000"
                      form.BtnSpeedPlus.PerformClick()
                      ' +500 takes the speed from 1000 to 1500, while 300 minus 500 stops at 0
                      ' rather than going negative.
                      Assert.Equal(1500, drive.Slaves(1)(14))
                      form.TxtMotionSpeed.Text = "300"
                      form.BtnSpeedMinus.PerformClick()
                      Assert.Equal(0, drive.Slaves(1)(14))

                      form.TxtMotionAcceleration.Text = "65300"
                      form.BtnAccPlus.PerformClick()
                      ' 65300 plus 500 is capped at 65535, the largest 16-bit register value, and
                      ' minus 500 then gives 65035.
                      Assert.Equal(65535, drive.Slaves(1)(12))
                      ' Flag 7 of GlobalVars.SendOk is cleared, and the test waits until the
                      ' program sets it again before the next click.
                      GlobalVars.SendOk(7) = False
                      WaitFor(Function() GlobalVars.SendOk(7))
                      form.BtnAccMinus.PerformClick()
                      Assert.Equal(65035, drive.Slaves(1)(12))
                  End Sub)
    End Sub
End Class
