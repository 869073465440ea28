Imports System.IO
Imports System.Reflection
Imports Xunit

Public Class StartTests
    <Fact>
    Public Sub FirstStartShowsTheMainWindowAndWritesDefaultSettings()
        OnUi(Sub()
                 ' With no settings file, the start counts as a first start and writes the
                 ' defaults.
                 If File.Exists(SettingsPath()) Then File.Delete(SettingsPath())
                 GlobalVars.StartupFinished = False
                 Dim application As New Global.Hybrid_Servo_Assistant.My.MyApplication
                 ' The non-public OnCreateMainForm is invoked and MainForm read back, so the form
                 ' is built as the application would build it at start, without running the
                 ' message loop.
                 Dim hidden As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
                 application.GetType().GetMethod("OnCreateMainForm", hidden).Invoke(application, Nothing)
                 Dim form As frmMain = Assert.IsType(Of frmMain)(application.GetType().GetProperty("MainForm", hidden).GetValue(application))
                 form.Show()
                 Try
                     Assert.Equal("No Connection", form.lblStatus.Text)
                     Assert.False(form.grpParams.Enabled)
                     Dim settings As String = File.ReadAllText(SettingsPath())
                     ' The defaults are tooltips on, slave 1, and the third entry of the poll
                     ' delay list.
                     Assert.Contains("EnableTooltip=1", settings)
                     Assert.Contains("LastSlaveId=1", settings)
                     Assert.Contains("PollDelay=" & form.CmbPollDelay.Items(2).ToString(), settings)
                 Finally
                     form.Close()
                 End Try
             End Sub)
    End Sub
End Class
