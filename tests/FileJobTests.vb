Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>The file and helper jobs, through the program's own code.</summary>
Public Class FileJobTests
    <Fact>
    Public Sub ParameterFilesAreSavedAndOpenedThroughTheDialogs()
        ' A unique temporary name with the .rma extension the dialogs work with.
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".rma")
        WithForm(Sub(form)
                     Dim boxes As TextBox() = {form.TxtPP_Gain, form.TxtPFFGain, form.TxtPIGain, form.TxtSLVAddr, form.TxtEncPPR, form.TxtMotionSpeed, form.TxtMotionAcceleration}
                     Dim values As String() = {"40", "30", "12", "3", "2000", "1500", "800"}
                     For n As Integer = 0 To 6
                         boxes(n).Text = values(n)
                     Next
                     form.SaveDlg.FileName = file
                     ' The dialog's FileName is preset, so answering "Save" writes to this file.
                     Answering({"Save"}, Sub() form.SaveSettingsToFileToolStripMenuItem.PerformClick())
                     Assert.Equal("File Saved Successfully", form.StatusBar.Text)
                     ' The file is a run of letter, tab, value and "-" records, A to G, in the
                     ' order P gain, FF gain, PI gain, slave address, encoder count, speed,
                     ' acceleration.
                     Assert.Equal("A" & vbTab & "40-B" & vbTab & "30-C" & vbTab & "12-D" & vbTab & "3-E" & vbTab & "2000-F" & vbTab & "1500-G" & vbTab & "800-", IO.File.ReadAllText(file))

                     For Each box As TextBox In boxes
                         box.Text = "0"
                     Next
                     form.OpenDlg.FileName = file
                     Answering({"Open"}, Sub() form.OpenSettingsFileToolStripMenuItem.PerformClick())
                     Assert.Equal(values, boxes.Select(Function(b) b.Text).ToArray())

                     ' A file holding only record A changes only the P gain; the FF gain keeps the
                     ' 30 from the previous open.
                     IO.File.WriteAllText(file, "A" & vbTab & "7-")
                     Answering({"Open"}, Sub() form.OpenSettingsFileToolStripMenuItem.PerformClick())
                     Assert.Equal("7", form.TxtPP_Gain.Text)
                     Assert.Equal("30", form.TxtPFFGain.Text)
                 End Sub)
        IO.File.Delete(file)
    End Sub

    <Fact>
    Public Sub ProgramSettingsAreSavedAndShownAtTheNextStart()
        OnUi(Sub()
                 Dim form As frmMain = StartForm()
                 ' The tooltip toggle is written to the settings file straight away, not only on
                 ' exit.
                 form.EnableTooltipHelpToolStripMenuItem.PerformClick()
                 Assert.False(form.ToolTip1.Active)
                 Assert.Contains("EnableTooltip=0", File.ReadAllText(SettingsPath()))

                 ' Choosing slave 5 while disconnected raises one message, which is answered "OK".
                 Answering({"OK"}, Sub() form.CmbSlaveAddress.SelectedItem = "5")
                 form.CmbPollDelay.SelectedItem = "500"
                 form.TxtMotionSpeed.Text = "1200"
                 form.TxtMotionAcceleration.Text = "700"
                 form.chkHSMode.Checked = True
                 ' Exiting writes the remaining settings, the five lines checked below.
                 form.ExitToolStripMenuItem.PerformClick()
                 Assert.True(form.IsDisposed)
                 Dim settings As String = File.ReadAllText(SettingsPath())
                 For Each line As String In {"LastSlaveId=5", "PollDelay=500", "MotionSpeed=1200", "MotionAcc=700", "HS_Mode=True"}
                     Assert.Contains(line, settings)
                 Next

                 ' A second start that is not the first one reads the file written above back into
                 ' the controls.
                 form = StartForm(firstStart:=False)
                 Try
                     Assert.Equal({"5", "500", "1200", "700"}, {form.CmbSlaveAddress.Text, form.CmbPollDelay.Text, form.TxtMotionSpeed.Text, form.TxtMotionAcceleration.Text})
                     Assert.True(form.chkHSMode.Checked)
                     Assert.False(form.EnableTooltipHelpToolStripMenuItem.Checked)
                 Finally
                     form.Close()
                 End Try
             End Sub)
    End Sub

    <Fact>
    Public Sub BinaryHelpersReadAndWriteBinaryDigits()
        ' "101" gives 5 and an empty string gives 0; 6 gives "110", and 0 gives "0", not an empty
        ' string.
        Assert.Equal(5L, CLng(GlobalVars.GetBinDecNum("101")))
        Assert.Equal(0L, CLng(GlobalVars.GetBinDecNum("")))
        Assert.Equal("110", GlobalVars.GetDecBinStr(6))
        Assert.Equal("0", GlobalVars.GetDecBinStr(0))
    End Sub

    <Fact>
    Public Sub ControlBmpToFileWritesAJpegOfTheControl()
        Dim file As String = Path.GetTempFileName()
        WithForm(Sub(form)
                     ' The group box is saved as a JPEG with the same pixel size as the control.
                     form.ControlBmpToFile(form.grpParams, file)
                     Using picture As Image = Image.FromFile(file)
                         Assert.Equal(Imaging.ImageFormat.Jpeg, picture.RawFormat)
                         Assert.Equal(form.grpParams.Size, picture.Size)
                     End Using
                 End Sub)
        IO.File.Delete(file)
    End Sub
End Class
