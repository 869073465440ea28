' Handles the form's input side: relative-move buttons, menu commands, settings files and the
' parameter boxes that write values to the drive. Relative moves compute a target from
' CurrentPosition and pass it to DoMotion, and are accepted only while Speed is 0 or -1. On Enter,
' each parameter box filters and checks its text and then writes one value through the Modbus
' object in a fixed order: preset the request, load Register(8, 0), send once, wait with
' WaitForSendOk, then call UpdateEnable. Parameter sets go to a dash-separated file the user
' picks, while app preferences go to SettingsFile as key=value lines written by SaveSettings and
' read back by LoadSettings.
Imports System.Threading
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'RELATIVE COMMANDS
    Private Sub btnMCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMCommand.Click
        ' Each relative handler clears DoMotionAbsoluteFlag before it calls DoMotion, and each
        ' computes its target from CurrentPosition.
        DoMotionAbsoluteFlag = False

        ' A relative move is accepted only when Speed is 0 or -1; any other value shows the
        ' message, so no target is computed while the position is still changing.
        If Speed = 0 Or Speed = -1 Then
            ' The target is the typed step count added to CurrentPosition, so with CurrentPosition
            ' 500 and "-200" typed, the drive is sent to 300.
            DoMotion(ValidateTextbox(txtMSteps.Text) + CurrentPosition)
            On Error Resume Next
            If FormCLosingFlag = True Then Exit Sub
            Thread.Sleep(100)
            ' Unlike the fixed-step buttons, this handler blocks until the move ends. It pumps UI
            ' events so the form keeps updating, and it returns once MotionStatus reads 4. The
            ' FormCLosingFlag checks let a close during the wait leave the loop without waiting
            ' for the motion to finish.
            Do
                Application.DoEvents()
                If FormCLosingFlag = True Then Exit Sub
                If MotionStatus = 4 Then
                    Exit Sub
                End If
                Thread.Sleep(10)
            Loop

        Else
            MsgBox("Motor is still in motion. Relative commands will work only when motor is steady.")
        End If
    End Sub

    Private Sub btnNegM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNegM.Click
        DoMotionAbsoluteFlag = False

        If Speed = 0 Or Speed = -1 Then
            ' This is the negative counterpart of btnMCommand: it subtracts the typed steps and
            ' returns at once, without waiting for the move to finish.
            DoMotion(CurrentPosition - ValidateTextbox(txtMSteps.Text))
        Else
            MsgBox("Motor is still in motion. Relative commands will work only when motor is steady.")
        End If
    End Sub

    Private Sub btnM100_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnM100.Click
        DoMotionAbsoluteFlag = False

        If Speed = 0 Or Speed = -1 Then
            ' The fixed jogs of ±100, ±1000 and ±4000 all follow this pattern; for example,
            ' CurrentPosition 250 gives a target of 350 here.
            DoMotion(CurrentPosition + 100)
        Else
            MsgBox("Motor is still in motion. Relative commands will work only when motor is steady.")
        End If
    End Sub

    Private Sub btnMN100_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMN100.Click
        DoMotionAbsoluteFlag = False

        If Speed = 0 Or Speed = -1 Then
            DoMotion(CurrentPosition - 100)
        Else
            MsgBox("Motor is still in motion. Relative commands will work only when motor is steady.")
        End If
    End Sub

    Private Sub btnM1000_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnM1000.Click
        DoMotionAbsoluteFlag = False

        If Speed = 0 Or Speed = -1 Then
            DoMotion(CurrentPosition + 1000)
        Else
            MsgBox("Motor is still in motion. Relative commands will work only when motor is steady.")
        End If
    End Sub

    Private Sub btnMN1000_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMN1000.Click
        DoMotionAbsoluteFlag = False

        If Speed = 0 Or Speed = -1 Then
            DoMotion(CurrentPosition - 1000)
        Else
            MsgBox("Motor is still in motion. Relative commands will work only when motor is steady.")
        End If
    End Sub

    Private Sub btnM4000_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnM4000.Click
        DoMotionAbsoluteFlag = False

        If Speed = 0 Or Speed = -1 Then
            DoMotion(CurrentPosition + 4000)
        Else
            MsgBox("Motor is still in motion. Relative commands will work only when motor is steady.")
        End If
    End Sub

    Private Sub btnMN4000_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMN4000.Click
        DoMotionAbsoluteFlag = False

        If Speed = 0 Or Speed = -1 Then
            DoMotion(CurrentPosition - 4000)
        Else
            MsgBox("Motor is still in motion. Relative commands will work only when motor is steady.")
        End If
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub ReadParametersFromDriveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReadParametersFromDriveToolStripMenuItem.Click
        ' The menu entries reuse the button handlers with Nothing for sender and e, so those
        ' handlers must not rely on either argument.
        btnReadParams_Click(Nothing, Nothing)
    End Sub

    Private Sub WriteParametersToDriveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WriteParametersToDriveToolStripMenuItem.Click
        btnWriteParams_Click(Nothing, Nothing)
    End Sub

    Private Sub SaveSettingsToFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveSettingsToFileToolStripMenuItem.Click
        'File format is param, then a tab, then value and then "-"
        Dim Data As String = ""

        ' Each entry is a letter, a tab, the box text and a dash; with P gain 20 and FF gain 5,
        ' the data starts "A<tab>20-B<tab>5-". The open-file handler parses exactly this layout.
        Data = "A" & vbTab & TxtPP_Gain.Text & "-"
        Data = Data & "B" & vbTab & TxtPFFGain.Text & "-"
        Data = Data & "C" & vbTab & TxtPIGain.Text & "-"
        Data = Data & "D" & vbTab & TxtSLVAddr.Text & "-"
        Data = Data & "E" & vbTab & TxtEncPPR.Text & "-"
        Data = Data & "F" & vbTab & TxtMotionSpeed.Text & "-"
        Data = Data & "G" & vbTab & TxtMotionAcceleration.Text & "-"

        SaveDlg.Filter = "Rhino 2303 Files (*.rma)|*.rma"

        ' Nothing is written when the dialog is cancelled.
        If SaveDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' SaveTextToFile reports failure by returning False instead of throwing, so the status
            ' bar shows the outcome either way.
            If SaveTextToFile(Data, SaveDlg.FileName, "") Then
                StatusBar.Text = "File Saved Successfully"
            Else
                'Error in operation
                StatusBar.Text = "Error in saving file, check path for permissions."
            End If
        End If
    End Sub

    Private Sub OpenSettingsFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenSettingsFileToolStripMenuItem.Click

        OpenDlg.Filter = "Rhino 2303 Files (*.rma)|*.rma"

        If OpenDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            Dim objReader As IO.StreamReader
            Dim Data As String = ""
            Dim AData() As String

            ' The whole file is read into memory and the reader is closed before any parsing
            ' starts.
            objReader = New IO.StreamReader(OpenDlg.FileName)
            Data = objReader.ReadToEnd
            objReader.Close()

            ' Splitting on the dash gives one "letter<tab>value" piece per field, plus an empty
            ' piece after the last dash; that piece matches no letter and is ignored.
            AData = Data.Split("-")

            For Each J As String In AData

                ' IndexOf is zero-based while Mid is one-based, so adding 3 skips both the letter
                ' and the tab. For "A<tab>20", IndexOf gives 0 and Mid starts at character 3,
                ' returning "20". Letters are tested from A to G in order, and a field missing
                ' from the file leaves its text box unchanged.
                If J.Contains("A") Then
                    TxtPP_Gain.Text = Trim(Mid(J, J.IndexOf("A") + 3))
                    TxtPP_Gain.Refresh()
                ElseIf J.Contains("B") Then
                    TxtPFFGain.Text = Trim(Mid(J, J.IndexOf("B") + 3))
                    TxtPFFGain.Refresh()

                ElseIf J.Contains("C") Then
                    TxtPIGain.Text = Trim(Mid(J, J.IndexOf("C") + 3))
                    TxtPIGain.Refresh()

                ElseIf J.Contains("D") Then
                    TxtSLVAddr.Text = Trim(Mid(J, J.IndexOf("D") + 3))
                    TxtSLVAddr.Refresh()

                ElseIf J.Contains("E") Then
                    TxtEncPPR.Text = Trim(Mid(J, J.IndexOf("E") + 3))
                    TxtEncPPR.Refresh()

                ElseIf J.Contains("F") Then
                    TxtMotionSpeed.Text = Trim(Mid(J, J.IndexOf("F") + 3))
                    TxtMotionSpeed.Refresh()

                ElseIf J.Contains("G") Then
                    TxtMotionAcceleration.Text = Trim(Mid(J, J.IndexOf("G") + 3))
                    TxtMotionAcceleration.Refresh()

                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes strData to FullPath, replacing any existing file, and returns True only when the
    ''' write finishes; any exception makes it return False. The Using block closes the writer even
    ''' when Write throws.
    ''' </summary>
    Public Function SaveTextToFile(ByVal strData As String, ByVal FullPath As String, Optional ByVal ErrInfo As String = "") As Boolean
        Dim bAns As Boolean = False
        Try
            Using objWriter As New System.IO.StreamWriter(FullPath)
                objWriter.Write(strData)
            End Using
            bAns = True
        Catch Ex As Exception
            bAns = False
            ErrInfo = Ex.Message
        End Try
        Return bAns
    End Function

    Private Sub cmbComPorts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbComPorts.Click
        ' This keeps the current choice across the port refresh. If that port is gone, the first
        ' listed port is chosen, when there is one.
        Dim TempCom As String = cmbComPorts.Text
        RefreshPorts()
        If cmbComPorts.Items.Contains(TempCom) Then
            cmbComPorts.SelectedItem = TempCom
        ElseIf cmbComPorts.Items.Count > 0 Then
            cmbComPorts.SelectedIndex = 0
        End If
    End Sub

    Private Sub PBoxVelneVex_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PBoxRhinoMc.Click
        ' Process.Start passes the address to the system's default handler.
        Process.Start("http://www.motion-drives.example")
    End Sub

    Private Sub EnableTooltipHelpToolStripMenuItem_CheckStateChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EnableTooltipHelpToolStripMenuItem.CheckStateChanged
        If EnableTooltipHelpToolStripMenuItem.Checked Then
            ToolTip1.Active = True
        Else
            ToolTip1.Active = False
        End If
        ' Every change of the check state is saved through SaveSettings, which writes nothing
        ' unless StartupFinished is True.
        SaveSettings()
    End Sub

    ''' <summary>
    ''' LoadSettings sets EnableTooltipHelpToolStripMenuItem.Checked, which raises CheckStateChanged
    ''' and calls back into this method. The StartupFinished guard keeps those calls from rewriting
    ''' the file while that flag is not set.
    ''' </summary>
    Private Sub SaveSettings()
        Dim Data As String
        'For App settings
        If StartupFinished = True Then
            Data = "EnableTooltip="
            If EnableTooltipHelpToolStripMenuItem.Checked Then
                Data = Data & "1" & vbCrLf
            Else
                Data = Data & "0" & vbCrLf
            End If
            Data = Data & "LastComPort=" & LastComPort & vbCrLf
            Data = Data & "LastSlaveId=" & LastSlaveId & vbCrLf
            Data = Data & "PollDelay=" & CmbPollDelay.SelectedItem & vbCrLf
            Data = Data & "MotionSpeed=" & TxtMotionSpeed.Text & vbCrLf
            Data = Data & "MotionAcc=" & TxtMotionAcceleration.Text & vbCrLf
            ' Concatenating a Boolean writes "True" or "False", which is the exact text
            ' LoadSettings compares against.
            Data = Data & "HS_Mode=" & chkHSMode.Checked & vbCrLf

            ' Each save rewrites the whole file with all seven keys, and the result is not
            ' checked.
            SaveTextToFile(Data, SettingsFile, "")
        End If

    End Sub

    Private Sub LoadSettings()
        'For App settings
        Dim objReader As IO.StreamReader
        Dim Data As String = ""
        Dim AData() As String

        On Error Resume Next

        objReader = New IO.StreamReader(SettingsFile)
        Data = objReader.ReadToEnd
        objReader.Close()

        ' Splitting on CR alone leaves the LF of each CRLF at the start of the next piece; the
        ' check below strips that one leading character.
        AData = Data.Split(vbCr)
        For Each J As String In AData
            If Mid(J, 1, 1) = vbCr Or Mid(J, 1, 1) = vbLf Then
                J = Mid(J, 2)

            End If
            Dim TempStr As String = ""

            If J.Contains("EnableTooltip") Then
                ' IndexOf is zero-based and Mid is one-based, so adding 2 starts just after the
                ' "=". For "EnableTooltip=1", IndexOf gives 13 and Mid from 15 returns "1". The
                ' same offset is used for every key below.
                TempStr = Trim(Mid(J, J.IndexOf("=") + 2))
                ' Val reads only the leading number, so tooltips turn on only when that number is
                ' 1; missing or non-numeric text gives 0 and turns them off.
                If Val(TempStr) = 1 Then
                    EnableTooltipHelpToolStripMenuItem.Checked = True
                Else
                    EnableTooltipHelpToolStripMenuItem.Checked = False
                End If
            ElseIf J.Contains("LastComPort") Then
                TempStr = Trim(Mid(J, J.IndexOf("=") + 2))
                ' A missing or non-numeric value makes Val return 0.
                LastComPort = Val(TempStr)
            ElseIf J.Contains("LastSlaveId") Then
                TempStr = Trim(Mid(J, J.IndexOf("=") + 2))
                LastSlaveId = Val(TempStr)
                ' The combo index is the ID minus one, so ID 3 selects index 2; the list is
                ' expected to hold IDs from 1 upward in order.
                CmbSlaveAddress.SelectedIndex = LastSlaveId - 1
            ElseIf J.Contains("PollDelay") Then
                TempStr = Trim(Mid(J, J.IndexOf("=") + 2))
                ' A poll delay that is not in the combo list is skipped, which leaves the current
                ' selection as it is.
                If CmbPollDelay.Items.Contains(TempStr) Then
                    CmbPollDelay.SelectedItem = TempStr
                End If
            ElseIf J.Contains("MotionSpeed") Then
                TempStr = Trim(Mid(J, J.IndexOf("=") + 2))
                ' The speed and acceleration text is copied into the boxes as it stands, without
                ' validation.
                TxtMotionSpeed.Text = TempStr
            ElseIf J.Contains("MotionAcc") Then
                TempStr = Trim(Mid(J, J.IndexOf("=") + 2))
                TxtMotionAcceleration.Text = TempStr
            ElseIf J.Contains("HS_Mode") Then
                TempStr = Trim(Mid(J, J.IndexOf("=") + 2))
                ' Only the exact text "True" checks the box; any other text clears it.
                If TempStr = "True" Then
                    chkHSMode.Checked = True
                Else
                    chkHSMode.Checked = False
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Clicking a parameter box selects all of its text, so a newly typed value replaces the old
    ''' one.
    ''' </summary>
    Private Sub TxtPP_Gain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtPP_Gain.Click
        TxtPP_Gain.SelectAll()
    End Sub

    Private Sub TxtPFFGain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtPFFGain.Click
        TxtPFFGain.SelectAll()
    End Sub

    Private Sub TxtPIGain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtPIGain.Click
        TxtPIGain.SelectAll()
    End Sub

    Private Sub TxtSLVAddr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtSLVAddr.Click
        TxtSLVAddr.SelectAll()
    End Sub

    Private Sub TxtEncPPR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtEncPPR.Click
        TxtEncPPR.SelectAll()
    End Sub

    Private Sub TxtMotionSpeed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtMotionSpeed.Click
        TxtMotionSpeed.SelectAll()
    End Sub

    Private Sub TxtMotionAcceleration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtMotionAcceleration.Click
        TxtMotionAcceleration.SelectAll()
    End Sub

    Private Sub txtMSteps_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMSteps.Click

    End Sub

    Private Sub TxtAbsolutePositionCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtAbsolutePositionCommand.Click

    End Sub

    Private Sub TxtPP_Gain_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtPP_Gain.KeyPress
        ' Keystrokes other than digits, control keys, '-' and '.' are replaced with NullChar,
        ' which cancels the key. Enter is a control key, so it passes through; a cancelled key has
        ' code 0 and never reaches the Enter branch below.
        If Not Char.IsNumber(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) AndAlso e.KeyChar <> "-" AndAlso e.KeyChar <> "." Then
            e.KeyChar = ControlChars.NullChar
        End If
        ' On Enter, the box is first clamped by its Validated handler, so typing 300 sends 255 and
        ' typing -4 sends 0.
        If Asc(e.KeyChar) = 13 Then
            'hit enter
            TxtPP_Gain_Validated(Nothing, Nothing)
            'Write data to controller
            If Modbus.IsConnected = True Then
                ' Writes follow a fixed order: set up the request with PresetSingleRegister, put
                ' the value in Register(8, 0), send it once with UpdateOnce, and wait on
                ' WaitForSendOk(8) before reporting the result.
                X = -Modbus.PresetSingleRegister(8, Current_Slave_ID, 4, 1) 'no interrupt

                Modbus.Register(8, 0) = Val(ValidateTextbox(TxtPP_Gain.Text))
                Modbus.UpdateOnce(8)

                If WaitForSendOk(8) = True Then
                    StatusBar.Text = "P Gain Write Success"
                Else
                    StatusBar.Text = "P Gain Write Fail"
                End If
                ' UpdateEnable runs whether the write succeeded or failed; the number passed to it
                ' differs between parameter boxes.
                Modbus.UpdateEnable(5)
            End If
        End If
    End Sub

    Private Sub TxtPFFGain_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtPFFGain.KeyPress
        If Not Char.IsNumber(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) AndAlso e.KeyChar <> "-" AndAlso e.KeyChar <> "." Then
            e.KeyChar = ControlChars.NullChar
        End If
        If Asc(e.KeyChar) = 13 Then
            'hit enter
            TxtPFFGain_Validated(Nothing, Nothing)
            'Write data to controller
            If Modbus.IsConnected = True Then
                ' This uses the same write sequence as P gain, with different arguments to
                ' PresetSingleRegister and UpdateEnable.
                X = -Modbus.PresetSingleRegister(8, Current_Slave_ID, 8, 1) 'no interrupt

                Modbus.Register(8, 0) = Val(ValidateTextbox(TxtPFFGain.Text))
                Modbus.UpdateOnce(8)

                If WaitForSendOk(8) = True Then
                    StatusBar.Text = "FF Gain Write Success"
                Else
                    StatusBar.Text = "FF Gain Write Fail"
                End If
                Modbus.UpdateEnable(6)
            End If
        End If
    End Sub

    Private Sub TxtPIGain_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtPIGain.KeyPress
        If Not Char.IsNumber(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) AndAlso e.KeyChar <> "-" AndAlso e.KeyChar <> "." Then
            e.KeyChar = ControlChars.NullChar
        End If
        If Asc(e.KeyChar) = 13 Then
            'hit enter
            TxtPIGain_Validated(Nothing, Nothing)
            'Write data to controller
            If Modbus.IsConnected = True Then
                X = -Modbus.PresetSingleRegister(8, Current_Slave_ID, 6, 1) 'no interrupt

                Modbus.Register(8, 0) = Val(ValidateTextbox(TxtPIGain.Text))
                Modbus.UpdateOnce(8)

                If WaitForSendOk(8) = True Then
                    StatusBar.Text = "I Gain Write Success"
                Else
                    StatusBar.Text = "I Gain Write Fail"
                End If
                Modbus.UpdateEnable(5)
            End If
        End If
    End Sub

    Private Sub TxtSLVAddr_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtSLVAddr.KeyPress
        If Not Char.IsNumber(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) AndAlso e.KeyChar <> "-" AndAlso e.KeyChar <> "." Then
            e.KeyChar = ControlChars.NullChar
        End If
        If Asc(e.KeyChar) = 13 Then
            'hit enter
            TxtSLVAddr_Validated(Nothing, Nothing)
            'Write data to controller
            If Modbus.IsConnected = True Then
                ' The write is addressed to Current_Slave_ID, which still holds the drive's
                ' address from before the change.
                X = -Modbus.PresetSingleRegister(8, Current_Slave_ID, 1, 1) 'no interrupt

                Modbus.Register(8, 0) = Val(ValidateTextbox(TxtSLVAddr.Text))
                Modbus.UpdateOnce(8)

                If WaitForSendOk(8) = True Then
                    StatusBar.Text = "Slave ID Write Success"
                    ' Only a confirmed write switches the program to the new ID, so later requests
                    ' reach the drive at its new address. LastSlaveId is also updated, so the next
                    ' SaveSettings stores it. A failed write keeps the old ID.
                    Current_Slave_ID = Val(ValidateTextbox(TxtSLVAddr.Text))
                    CmbSlaveAddress.SelectedItem = Current_Slave_ID.ToString
                    LastSlaveId = Current_Slave_ID

                Else
                    StatusBar.Text = "Slave ID Write Fail" & vbCrLf
                End If
                Modbus.UpdateEnable(3)
            End If
        End If
    End Sub

    Private Sub TxtEncPPR_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtEncPPR.KeyPress
        If Not Char.IsNumber(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) AndAlso e.KeyChar <> "-" AndAlso e.KeyChar <> "." Then
            e.KeyChar = ControlChars.NullChar
        End If
        If Asc(e.KeyChar) = 13 Then
            'hit enter
            TxtEncPPR_Validated(Nothing, Nothing)
            'Write data to controller
            If Modbus.IsConnected = True Then
                X = -Modbus.PresetSingleRegister(8, Current_Slave_ID, 10, 1) 'no interrupt

                Modbus.Register(8, 0) = Val(ValidateTextbox(TxtEncPPR.Text))
                Modbus.UpdateOnce(8)

                If WaitForSendOk(8) = True Then
                    StatusBar.Text = "LPR Write Success"
                Else
                    StatusBar.Text = "LPR Write Fail"
                End If
                Modbus.UpdateEnable(6)
            End If
        End If
    End Sub

    Private Sub txtMSteps_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMSteps.KeyPress
        If Not Char.IsNumber(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) AndAlso e.KeyChar <> "-" AndAlso e.KeyChar <> "." Then
            e.KeyChar = ControlChars.NullChar
        End If
        ' Enter runs the relative move, which waits for the motion to finish, and only then
        ' selects the text for the next entry.
        If Asc(e.KeyChar) = 13 Then
            'hit enter
            btnMCommand_Click(Nothing, Nothing)
            txtMSteps.SelectAll()
        End If
    End Sub

    Private Sub TxtAbsolutePositionCommand_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtAbsolutePositionCommand.KeyPress
        If Not Char.IsNumber(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) AndAlso e.KeyChar <> "-" AndAlso e.KeyChar <> "." Then
            e.KeyChar = ControlChars.NullChar
        End If
        ' Enter triggers the absolute-move button handler and then selects the text, so the next
        ' value typed replaces it.
        If Asc(e.KeyChar) = 13 Then
            'hit enter
            BtnGoToAbsolutePosition_Click(Nothing, Nothing)
            TxtAbsolutePositionCommand.SelectAll()
        End If
    End Sub

    Private Sub TxtMotionSpeed_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMotionSpeed.KeyPress
        If Not Char.IsNumber(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) AndAlso e.KeyChar <> "-" AndAlso e.KeyChar <> "." Then
            e.KeyChar = ControlChars.NullChar
        End If
        If Asc(e.KeyChar) = 13 Then
            'hit enter
            ValidateTextbox(TxtMotionSpeed.Text)
            TxtMotionSpeed_Validated(Nothing, Nothing)
            'Write data to controller
            If Modbus.IsConnected = True Then
                X = -Modbus.PresetSingleRegister(8, Current_Slave_ID, 14, 1) 'no interrupt

                Modbus.Register(8, 0) = Val(ValidateTextbox(TxtMotionSpeed.Text))
                Modbus.UpdateOnce(8)

                If WaitForSendOk(8) = True Then
                    StatusBar.Text = "Speed Write Success"
                Else
                    StatusBar.Text = "Speed Write Fail"
                End If
                Modbus.UpdateEnable(7)
            End If
            ' Selecting the text afterwards lets the next typed value replace it.
            TxtMotionSpeed.SelectAll()
        End If
    End Sub

    Private Sub TxtMotionAcceleration_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtMotionAcceleration.KeyPress
        If Not Char.IsNumber(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) AndAlso e.KeyChar <> "-" AndAlso e.KeyChar <> "." Then
            e.KeyChar = ControlChars.NullChar
        End If
        If Asc(e.KeyChar) = 13 Then
            'hit enter
            TxtMotionAcceleration_Validated(Nothing, Nothing)
            'Write data to controller
            If Modbus.IsConnected = True Then
                X = -Modbus.PresetSingleRegister(8, Current_Slave_ID, 12, 1) 'no interrupt

                Modbus.Register(8, 0) = Val(ValidateTextbox(TxtMotionAcceleration.Text))
                Modbus.UpdateOnce(8)

                If WaitForSendOk(8) = True Then
                    StatusBar.Text = "Acceleration Write Success"
                Else
                    StatusBar.Text = "Acceleration Write Fail"
                End If
                Modbus.UpdateEnable(7)
            End If
            TxtMotionAcceleration.SelectAll()
        End If
    End Sub

    Private Sub TxtPP_Gain_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtPP_Gain.Validated
        TxtPP_Gain.Text = ValidateTextbox(TxtPP_Gain.Text)
        ' Values at or below 0 become 0, and values at or above 255 become 255; for example, "-5"
        ' gives "0", "12.5" stays as it is, and "400" gives "255". Val reads only the leading
        ' number, so text with no leading number counts as 0.
        If Val(TxtPP_Gain.Text) <= 0 Then
            TxtPP_Gain.Text = 0
        ElseIf Val(TxtPP_Gain.Text) >= 255 Then
            TxtPP_Gain.Text = 255
        End If
    End Sub

    Private Sub TxtPFFGain_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtPFFGain.Validated
        TxtPFFGain.Text = ValidateTextbox(TxtPFFGain.Text)
        ' This is the same 0 to 255 clamp used for P gain, and the Enter handler applies it before
        ' the write.
        If Val(TxtPFFGain.Text) <= 0 Then
            TxtPFFGain.Text = 0
        ElseIf Val(TxtPFFGain.Text) >= 255 Then
            TxtPFFGain.Text = 255
        End If
    End Sub

    Private Sub TxtPIGain_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtPIGain.Validated
        TxtPIGain.Text = ValidateTextbox(TxtPIGain.Text)
        If Val(TxtPIGain.Text) <= 0 Then
            TxtPIGain.Text = 0
        ElseIf Val(TxtPIGain.Text) >= 255 Then
            TxtPIGain.Text = 255
        End If
    End Sub

End Class
