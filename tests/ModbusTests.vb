Imports Xunit

''' <summary>The Modbus control stand-in, through frmMain, against the drive stand-in.</summary>
Public Class ModbusTests
    <Fact>
    Public Sub ConnectShowsTheDriveAndPollsItDisconnectHidesTheDriveControls()
        OnUi(Sub()
                 Dim drive As Drive = StartDrive("1", "24=150")
                 Dim form As frmMain = StartForm()
                 Try
                     Connect(form)
                     Assert.Equal("Connected", form.lblStatus.Text)
                     Assert.Equal("Disconnect", form.btnConnect.Text)
                     Assert.True(form.grpParams.Enabled)
                     Assert.True(form.btnEnableDisableMotor.Visible)
                     Assert.Equal("150", form.lblSpeed.Text)
                     drive.Slaves(1)(24) = 75
                     WaitFor(Function() form.lblSpeed.Text = "75")

                     form.btnConnect.PerformClick()
                     Assert.Equal("No Connection", form.lblStatus.Text)
                     Assert.Equal("Connect", form.btnConnect.Text)
                     Assert.False(form.btnEnableDisableMotor.Visible)
                     Assert.False(form.grpModeSelection.Enabled)
                     Assert.False(form.Modbus.IsConnected())
                 Finally
                     form.Close()
                 End Try
             End Sub)
    End Sub

    <Fact>
    Public Sub APortThatCannotBeOpenedSaysSo()
        OnUi(Sub()
                 Environment.SetEnvironmentVariable("MBAXP_COM1", "/dev/no-such-port")
                 Dim form As frmMain = StartForm()
                 Try
                     form.btnConnect.PerformClick()
                     Assert.Equal("Open connection failed", form.lblStatus.Text)
                     Assert.Equal("Connect", form.btnConnect.Text)
                 Finally
                     form.Close()
                 End Try
             End Sub)
    End Sub

    <Fact>
    Public Sub PositionAndSpeedRegistersAppearSigned()
        OnUi(Sub()
                 Dim drive As Drive = StartDrive("1", "20=65535", "21=65535", "24=65526")
                 Dim form As frmMain = StartForm()
                 Try
                     Connect(form)
                     Assert.Equal("-1", form.lblCurrentPosition.Text)
                     Assert.Equal("-10", form.lblSpeed.Text)
                     drive.Slaves(1)(20) = &H86A0
                     drive.Slaves(1)(21) = 1
                     WaitFor(Function() form.lblCurrentPosition.Text = "100000")
                 Finally
                     form.Close()
                 End Try
             End Sub)
    End Sub

    <Fact>
    Public Sub ASlaveThatNeverAnswersGivesATimeout()
        OnUi(Sub()
                 StartDrive("5")
                 Dim form As frmMain = StartForm()
                 Try
                     form.btnConnect.PerformClick()
                     WaitFor(Function() form.lblModbusError.Visible)
                     Assert.Equal("Modbus Timeout error", form.lblModbusError.Text)
                 Finally
                     form.Close()
                 End Try
             End Sub)
    End Sub
End Class
