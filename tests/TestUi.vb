Imports System.Collections.Concurrent
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Mono's Windows Forms wants one UI thread, so every test body runs on this one thread.
''' </summary>
Public Module TestUi
    Private ReadOnly Work As New BlockingCollection(Of Action)
    Private ReadOnly UiThread As Thread = StartUiThread()

    Private Function StartUiThread() As Thread
        Dim ui As New Thread(Sub()
                                 For Each job As Action In Work.GetConsumingEnumerable()
                                     job()
                                 Next
                             End Sub) With {.IsBackground = True}
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        Return ui
    End Function

    Public Sub OnUi(body As Action)
        Dim failure As Exception = Nothing
        Using done As New ManualResetEventSlim
            Work.Add(Sub()
                         Try
                             body()
                         Catch ex As Exception
                             failure = ex
                         Finally
                             done.Set()
                         End Try
                     End Sub)
            done.Wait()
        End Using
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ''' <summary>Runs the message loop until condition holds; fails after the given seconds.</summary>
    Public Sub WaitFor(condition As Func(Of Boolean), Optional seconds As Double = 10)
        Dim deadline As Date = Date.Now.AddSeconds(seconds)
        Do Until condition()
            Assert.True(Date.Now < deadline, "timed out waiting")
            Application.DoEvents()
            Thread.Sleep(5)
        Loop
    End Sub

    Public Function SettingsPath() As String
        Return Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) + "\AppData\Local\Rhino\2303\RhinoTuner2303Modbus\Settings.ini"
    End Function

    ''' <summary>Shows a new frmMain as the program starts it: by default a first start, with no Settings.ini yet.</summary>
    Public Function StartForm(Optional firstStart As Boolean = True) As frmMain
        If firstStart AndAlso File.Exists(SettingsPath()) Then File.Delete(SettingsPath())
        GlobalVars.StartupFinished = False
        Dim form As New frmMain
        form.Show()
        Return form
    End Function

    ''' <summary>Starts a drive stand-in on a free port with these slave IDs and presets, and points COM1 at it.</summary>
    Public Function StartDrive(ParamArray args As String()) As Drive
        Dim drive As New Drive({"0"}.Concat(args).ToArray())
        Environment.SetEnvironmentVariable("MBAXP_COM1", "127.0.0.1:" & drive.Port)
        Return drive
    End Function

    ''' <summary>Clicks Connect and waits until every read handle has answered once.</summary>
    Public Sub Connect(form As frmMain)
        Array.Clear(GlobalVars.SendOk, 0, GlobalVars.SendOk.Length)
        form.btnConnect.PerformClick()
        WaitFor(Function() Enumerable.Range(1, 7).All(Function(h) GlobalVars.SendOk(h)))
    End Sub

    ''' <summary>Runs body on a newly started frmMain, and closes it.</summary>
    Public Sub WithForm(body As Action(Of frmMain))
        OnUi(Sub()
                 Dim form As frmMain = StartForm()
                 Try
                     body(form)
                 Finally
                     form.Close()
                 End Try
             End Sub)
    End Sub

    ''' <summary>Runs body on a connected frmMain, against a drive stand-in with these slave IDs and presets.</summary>
    Public Sub WithDrive(args As String(), body As Action(Of Drive, frmMain))
        Dim drive As Drive = StartDrive(args)
        WithForm(Sub(form)
                     Connect(form)
                     body(drive, form)
                 End Sub)
    End Sub

    ''' <summary>Raises a control's protected event method, such as OnKeyPress or OnMouseDown.</summary>
    Public Sub Raise(control As Control, method As String, e As EventArgs)
        GetType(Control).GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(control, {e})
    End Sub

    Public Sub PressEnter(box As TextBox)
        Raise(box, "OnKeyPress", New KeyPressEventArgs(ChrW(13)))
    End Sub

    ''' <summary>Does action once, from the message loop, as soon as condition holds; dispose to stop.</summary>
    Public Function OnceTrue(condition As Func(Of Boolean), action As Action) As IDisposable
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 20}
        AddHandler timer.Tick, Sub()
                                   If condition() Then
                                       timer.Stop()
                                       action()
                                   End If
                               End Sub
        timer.Start()
        Return timer
    End Function

    ''' <summary>
    ''' Answers every message box and file dialog shown while body runs by clicking its first button
    ''' captioned one of answers, and returns the message boxes' texts.
    ''' </summary>
    Public Function Answering(answers As String(), body As Action) As List(Of String)
        Dim texts As New List(Of String)
        Dim answered As New HashSet(Of Form)
        Using timer As New System.Windows.Forms.Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) {"MessageBoxForm", "DialogForm"}.Contains(f.GetType().Name)).ToList()
                                           If answered.Add(box) Then
                                               Dim text As FieldInfo = box.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                                               If text IsNot Nothing Then texts.Add(CStr(text.GetValue(box)))
                                               box.Controls.OfType(Of Button)().First(Function(b) answers.Contains(b.Text)).PerformClick()
                                           End If
                                       Next
                                   End Sub
            timer.Start()
            body()
        End Using
        Return texts
    End Function
End Module
