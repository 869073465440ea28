Imports Xunit

''' <summary>The Modbus control stand-in, through frmMain, against the drive stand-in.</summary>
Public Class ModbusTests
    <Fact>
    Public Sub ConnectShowsTheDriveAndPollsItDisconnectHidesTheDriveControls()
        ' Register 24 preset to 150 shows in lblSpeed as soon as the connection is up; changing it
        ' to 75 checks that polling continues.
        WithDrive({"1", "24=150"},
                  Sub(drive, form)
                      Assert.Equal("Connected", form.lblStatus.Text)
                      Assert.Equal("Disconnect", form.btnConnect.Text)
                      Assert.True(form.grpParams.Enabled)
                      Assert.True(form.btnEnableDisableMotor.Visible)
                      Assert.Equal("150", form.lblSpeed.Text)
                      drive.Slaves(1)(24) = 75
                      WaitFor(Function() form.lblSpeed.Text = "75")

                      ' A second click disconnects and hides or disables the drive controls.
                      form.btnConnect.PerformClick()
                      Assert.Equal("No Connection", form.lblStatus.Text)
                      Assert.Equal("Connect", form.btnConnect.Text)
                      Assert.False(form.btnEnableDisableMotor.Visible)
                      Assert.False(form.grpModeSelection.Enabled)
                      Assert.False(form.Modbus.IsConnected())
                  End Sub)
    End Sub

    <Fact>
    Public Sub APortThatCannotBeOpenedSaysSo()
        ' COM1 is pointed at a path with no device behind it, so opening the port fails.
        Environment.SetEnvironmentVariable("MBAXP_COM1", "/dev/no-such-port")
        WithForm(Sub(form)
                     form.btnConnect.PerformClick()
                     Assert.Equal("Open connection failed", form.lblStatus.Text)
                     Assert.Equal("Connect", form.btnConnect.Text)

                     form.cmbComPorts.SelectedIndex = -1
                     ' Clicking the port list with nothing selected selects its first entry, if
                     ' there is one.
                     Raise(form.cmbComPorts, "OnClick", EventArgs.Empty)
                     Assert.Equal(If(form.cmbComPorts.Items.Count > 0, 0, -1), form.cmbComPorts.SelectedIndex)
                     form.cmbComPorts.SelectedIndex = -1
                     form.lblStatus.Text = ""
                     ' With no port selected at all, connecting fails the same way.
                     form.btnConnect.PerformClick()
                     Assert.Equal("Open connection failed", form.lblStatus.Text)
                 End Sub)
    End Sub

    <Fact>
    Public Sub PositionAndSpeedRegistersAppearSigned()
        ' 65535 in both position words is -1 as a signed 32-bit value, and 65526 (0xFFF6) is -10
        ' as a signed 16-bit value.
        WithDrive({"1", "20=65535", "21=65535", "24=65526"},
                  Sub(drive, form)
                      Assert.Equal("-1", form.lblCurrentPosition.Text)
                      Assert.Equal("-10", form.lblSpeed.Text)
                      ' 0x0001 in the high word and 0x86A0 in the low word make 0x186A0, which is
                      ' 100000.
                      drive.Slaves(1)(20) = &H86A0
                      drive.Slaves(1)(21) = 1
                      WaitFor(Function() form.lblCurrentPosition.Text = "100000")
                  End Sub)
    End Sub

    <Fact>
    Public Sub ASlaveThatNeverAnswersGivesATimeout()
        StartDrive("5")
        WithForm(Sub(form)
                     form.btnConnect.PerformClick()
                     WaitFor(Function() form.lblModbusError.Visible)
                     Assert.Equal("Modbus Timeout error", form.lblModbusError.Text)
                 End Sub)
    End Sub
End Class
