' Windows form that opens and closes a Modbus link through the MBAXPLib ActiveX control, chosen by
' the COM port name in a drop-down. The connect button toggles on the status label's text, so that
' text is the only record of whether the link is open. On connect it records the port, reads
' parameters through the params button handler and enables update slots 1 and 2. The ResultError
' event flags the failing handle in the ResultError array and shows the error code, and a helper
' left-pads hex strings to four digits.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Builds the designer-declared controls so the handlers below can touch them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Connection, BaudRate and Timeout are assigned before the connect/disconnect branch, so they
    ''' are rewritten even when the click only closes the link.
    ''' </summary>
    Private Sub btnConnect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnConnect.Click

        ' The port number is the text from the fourth character on, so "COM7" gives 7. Val gives 0
        ' for non-numeric or empty text (no port selected) and CByte throws above 255. Numbers
        ' outside 1 to 32 match no case and leave the previous Connection value in place.
        Select Case CByte(Val(Mid(cmbComPorts.Text, 4)))
            Case 1
                Modbus.Connection = MBAXPLib.enumConnection.PC_COM1
            Case 2
                Modbus.Connection = MBAXPLib.enumConnection.PC_COM2
            Case 3
                Modbus.Connection = MBAXPLib.enumConnection.PC_COM3
            Case 4
                Modbus.Connection = MBAXPLib.enumConnection.PC_COM4
            Case 5
                Modbus.Connection = MBAXPLib.enumConnection.PC_COM5
            Case 6
                Modbus.Connection = MBAXPLib.enumConnection.PC_COM6
            Case 7
                Modbus.Connection = MBAXPLib.enumConnection.PC_COM7
            Case 8
                Modbus.Connection = MBAXPLib.enumConnection.PC_COM8
            Case 9
                Modbus.Connection = MBAXPLib.enumConnection.PC_COM9
            Case 10
                Modbus.Connection = MBAXPLib.enumConnection.PC_COM10
            Case 11
                Modbus.Connection = MBAXPLib.enumConnection.PC_COM11
            Case 12
                Modbus.Connection = MBAXPLib.enumConnection.PC_COM12
            Case 13
                Modbus.Connection = MBAXPLib.enumConnection.PC_COM13
            Case 14
                Modbus.Connection = MBAXPLib.enumConnection.PC_COM14
            Case 15
                Modbus.Connection = MBAXPLib.enumConnection.PC_COM15
            Case 16
                Modbus.Connection = MBAXPLib.enumConnection.PC_COM16
            Case 17
                Modbus.Connection = MBAXPLib.enumConnection.PC_COM17
            Case 18
                Modbus.Connection = MBAXPLib.enumConnection.PC_COM18
            Case 19
                Modbus.Connection = MBAXPLib.enumConnection.PC_COM19
            Case 20
                Modbus.Connection = MBAXPLib.enumConnection.PC_COM20
            Case 21
                Modbus.Connection = MBAXPLib.enumConnection.PC_COM21
            Case 22
                Modbus.Connection = MBAXPLib.enumConnection.PC_COM22
            Case 23
                Modbus.Connection = MBAXPLib.enumConnection.PC_COM23
            Case 24
                Modbus.Connection = MBAXPLib.enumConnection.PC_COM24
            Case 25
                Modbus.Connection = MBAXPLib.enumConnection.PC_COM25
            Case 26
                Modbus.Connection = MBAXPLib.enumConnection.PC_COM26
            Case 27
                Modbus.Connection = MBAXPLib.enumConnection.PC_COM27
            Case 28
                Modbus.Connection = MBAXPLib.enumConnection.PC_COM28
            Case 29
                Modbus.Connection = MBAXPLib.enumConnection.PC_COM29
            Case 30
                Modbus.Connection = MBAXPLib.enumConnection.PC_COM30
            Case 31
                Modbus.Connection = MBAXPLib.enumConnection.PC_COM31
            Case 32
                Modbus.Connection = MBAXPLib.enumConnection.PC_COM32
        End Select


        ' The checkbox picks between two integer codes cast to the library's baud enum, and the
        ' chosen code takes effect on the next OpenConnection.
        If chkHSMode.Checked = True Then
            Modbus.BaudRate = CType(11, MBAXPLib.enumBaud)
        Else
            Modbus.BaudRate = CType(5, MBAXPLib.enumBaud)
        End If


        Modbus.Timeout = 1000

        ' This must match the exact text set after a successful open; any other status text,
        ' including the failure message, sends the click to the open path.
        If lblStatus.Text = "Connected" Then
            Modbus.CloseConnection()

            btnConnect.Text = "Connect"
            lblStatus.Text = "No Connection"
            ' Disconnecting hides the motion, speed and drive controls and locks mode selection,
            ' so nothing can be sent while the link is closed.
            LblHearBeat.BackColor = Color.Red
            btnEnableDisableMotor.Visible = False
            btnRestartDrive.Visible = False
            grpModeSelection.Enabled = False
            GrpMotion.Visible = False
            grpSpeedControl.Visible = False
            lblAnalogMode.Visible = False
        Else
            Modbus.OpenConnection()
            ' On an open failure it leaves before any UI change, so the button still reads
            ' "Connect" and another click retries the open.
            If Modbus.GetLastError <> 0 Then
                lblStatus.Text = "Open connection failed"
                Exit Sub
            End If
            btnConnect.Text = "Disconnect"
            lblStatus.Text = "Connected"
            grpParams.Enabled = True
            ' Parsed again the same way as the Select Case, so "COM7" stores 7, and it is only
            ' stored once the open has succeeded.
            LastComPort = CByte(Val(Mid(cmbComPorts.Text, 4)))
            lblDBG.Visible = True

            'read the parameters for the speed command drop down
            btnReadParams_Click(Nothing, Nothing)

            'enable the heartbeat signal
            Modbus.UpdateEnable(1)
            'enable motion
            Modbus.UpdateEnable(2)

        End If

    End Sub

    ''' <summary>
    ''' Raised by the control when a request fails, and e.handle identifies which request.
    ''' </summary>
    Private Sub Modbus_ResultError(ByVal sender As Object, ByVal e As AxMBAXPLib._DMbaxpEvents_ResultErrorEvent) Handles Modbus.ResultError

        ' Sets the array entry for that handle so code waiting on the request can see it failed;
        ' nothing here clears it again.
        ResultError(e.handle) = True

        ' Error code 10 is compared as text and reported as a timeout; any other code is shown by
        ' its number.
        If e.error.ToString = "10" Then
            lblModbusError.Text = "Modbus Timeout error"
        Else
            lblModbusError.Text = "Modbus error " & e.error.ToString
        End If
        lblModbusError.Visible = True
    End Sub

    ''' <summary>
    ''' Pads a hex string with leading zeros to four characters, so "A" gives "000A" and "1F3" gives
    ''' "01F3". An empty string or one of four or more characters is returned unchanged, so "" stays
    ''' "" and "1FFFF" stays five digits.
    ''' </summary>
    Private Function AddZerosToHexString(ByVal HexString As String) As String
        If HexString.Length = 1 Then
            AddZerosToHexString = "000" & HexString
        ElseIf HexString.Length = 2 Then
            AddZerosToHexString = "00" & HexString
        ElseIf HexString.Length = 3 Then
            AddZerosToHexString = "0" & HexString
        Else
            AddZerosToHexString = HexString
        End If
    End Function

End Class
