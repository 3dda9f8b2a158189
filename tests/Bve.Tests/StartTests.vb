Imports System.Diagnostics
Imports System.IO

''' <summary>
''' Starts the program as a user would: through CMainForm.Main with its display dialog, through
''' MainFormRunner.Run with an empty route, and as two separate mono processes. The Main test drives
''' its own timer and step queue. The Run tests first cancel the Open dialog that an empty route
''' brings, then check the home menu and that option and display choices last into the next start.
''' The last test finds windows by title in xwininfo output.
''' </summary>
Public Class StartTests
    ''' <summary>
    ''' The argument is unused; it only lets this sub serve as a Run step.
    ''' </summary>
    Private Shared Sub CancelOpen(ByVal f As CMainForm)
        MainFormRunner.ClickButton(MainFormRunner.FindDialog("Open"), "Cancel")
    End Sub

    <Fact>
    Public Sub StartShowsTheDisplayDialogThenTheMainWindow()
        If ChildProcess.Spawn() Then Return
        ' Each step waits for its window: OpenForm and FindDialog throw NotYet while it is not open.
        Dim steps As New Queue(Of Action)
        ' The display dialog comes first with Fullscreen checked; the Window choice made here is
        ' read back as Fullscreen False from a fresh CDisplayConfig once Main returns.
        steps.Enqueue(Sub()
                          Dim dc As CDisplayConfig = MainFormRunner.OpenForm(Of CDisplayConfig)()
                          Assert.True(dc.radFullscreen.Checked)
                          dc.radWindow.Checked = True
                          dc.btnOk.PerformClick()
                      End Sub)
        steps.Enqueue(Sub() CancelOpen(Nothing))
        steps.Enqueue(Sub()
                          Dim f As CMainForm = MainFormRunner.OpenForm(Of CMainForm)()
                          ' The main window can show before the Open dialog is gone, so this step
                          ' retries until it is; the overlay must then be a single empty line.
                          ' Exit is queued through ClickMenuLater, as other menu clicks are.
                          If MainFormRunner.IsOpen("Open") Then Throw New MainFormRunner.NotYet("Open is still open")
                          Assert.Equal(vbLf, MainFormRunner.Overlay(f))
                          MainFormRunner.ClickMenuLater(f, f.mnuExit)
                      End Sub)
        Dim deadline As Date = Date.Now.AddSeconds(MainFormRunner.WAIT_SECONDS)
        Dim timer As New Timer
        timer.Interval = 300
        Dim failure As Exception = Nothing
        ' The front step is dequeued only after it returns, so a NotYet keeps it for the next tick
        ' until WAIT_SECONDS pass, and each success renews the deadline. Any other error, or a
        ' NotYet past the deadline, is kept; it also empties the queue and closes every form,
        ' working from a copy of Application.OpenForms because closing changes that collection.
        AddHandler timer.Tick, Sub()
                                   Try
                                       If steps.Count > 0 Then
                                           steps.Peek()()
                                           steps.Dequeue()
                                           deadline = Date.Now.AddSeconds(MainFormRunner.WAIT_SECONDS)
                                       End If
                                   Catch ex As MainFormRunner.NotYet When Date.Now < deadline
                                   Catch ex As Exception
                                       failure = ex
                                       steps.Clear()
                                       For Each f As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
                                           f.Close()
                                       Next
                                   End Try
                               End Sub
        timer.Start()
        ' Main runs on this thread until the program ends, and the timer ticks inside its message
        ' loop.
        CMainForm.Main(New String() {})
        timer.Dispose()
        If failure IsNot Nothing Then Throw New Exception("a step failed", failure)
        ' An empty queue shows that all three steps ran.
        Assert.Equal(0, steps.Count)
        Assert.False(New CDisplayConfig().Fullscreen)
    End Sub

    <Fact>
    Public Sub WithoutARouteTheWindowWaitsWithTheHomeScreenAndItsMenu()
        If ChildProcess.Spawn() Then Return
        MainFormRunner.Run("",
            AddressOf CancelOpen,
            Sub(f)
                Assert.False(MainFormRunner.IsOpen("Open"))
                Assert.True(f.Visible)
                Assert.Equal(vbLf, MainFormRunner.Overlay(f))
                ' Only visible items are listed, with disabled ones marked (off), so mnuViewer is
                ' absent here because it is hidden without development mode.
                Dim shown As New List(Of String)
                For Each m As MenuItem In f.ContextMenu.MenuItems
                    If m.Visible Then shown.Add(m.Text & If(m.Enabled, "", " (off)"))
                Next
                Assert.Equal(New String() {"&Open...", "&Jump to Station (off)", "&Restart (off)", "&Close Train (off)", "-",
                                           "O&ptions...", "&Display Settings...", "-", "&About...", "-", "E&xit"}, shown.ToArray())
            End Sub)
    End Sub

    <Fact>
    Public Sub OptionsChoiceIsKeptAtTheNextStart()
        If ChildProcess.Spawn() Then Return
        MainFormRunner.Run("",
            AddressOf CancelOpen,
            Sub(f)
                Assert.False(f.mnuViewer.Visible)
                ' Each sub-dialog is opened through ClickButtonLater because it is modal, then
                ' closed in the next step; the option choice shows at once as mnuViewer becoming
                ' visible.
                MainFormRunner.ClickMenuLater(f, f.mnuOption)
            End Sub,
            Sub(f) MainFormRunner.ClickButtonLater(f, MainFormRunner.OpenForm(Of COption)(), "Keys..."),
            Sub(f) MainFormRunner.OpenForm(Of CKeyAssign)().Close(),
            Sub(f) MainFormRunner.ClickButtonLater(f, MainFormRunner.OpenForm(Of COption)(), "Joystick..."),
            Sub(f) MainFormRunner.OpenForm(Of Joystick)().Close(),
            Sub(f)
                Dim opt As COption = MainFormRunner.OpenForm(Of COption)()
                CType(MainFormRunner.FindControl(opt, "Development mode"), CheckBox).Checked = True
                CType(MainFormRunner.FindControl(opt, "Fog"), CheckBox).Checked = False
                MainFormRunner.ClickButton(opt, "OK")
            End Sub,
            Sub(f) Assert.True(f.mnuViewer.Visible))
        ' A second Run is a new start: Development mode and the unchecked Fog must come back from
        ' the stored settings, and Cancel leaves them unchanged.
        MainFormRunner.Run("",
            AddressOf CancelOpen,
            Sub(f)
                Assert.True(f.mnuViewer.Visible)
                MainFormRunner.ClickMenuLater(f, f.mnuOption)
            End Sub,
            Sub(f)
                Dim opt As COption = MainFormRunner.OpenForm(Of COption)()
                Assert.False(CType(MainFormRunner.FindControl(opt, "Fog"), CheckBox).Checked)
                MainFormRunner.ClickButton(opt, "Cancel")
            End Sub)
    End Sub

    <Fact>
    Public Sub DisplaySettingsChoiceAsksForARestartAndIsKept()
        If ChildProcess.Spawn() Then Return
        MainFormRunner.Run("",
            AddressOf CancelOpen,
            Sub(f) MainFormRunner.ClickMenuLater(f, f.mnuConfigDisplay),
            Sub(f)
                ' With chkConfirm cleared, OK brings a message box titled APPTITLE; after it,
                ' ShowWhenStart reads False from a fresh CDisplayConfig.
                Dim dc As CDisplayConfig = MainFormRunner.OpenForm(Of CDisplayConfig)()
                dc.chkConfirm.Checked = False
                dc.btnOk.PerformClick()
            End Sub,
            Sub(f) MainFormRunner.ClickButton(MainFormRunner.FindDialog(CMainForm.APPTITLE), "OK"))
        Assert.False(New CDisplayConfig().ShowWhenStart)
    End Sub

    <Fact>
    Public Sub AboutOpensAndExitAsksWhileATrainIsOpen()
        If ChildProcess.Spawn() Then Return
        MainFormRunner.Run(MainFormRunner.Route("sample.csv"),
            Sub(f) MainFormRunner.ClickMenuLater(f, f.mnuAbout),
            Sub(f) MainFormRunner.ClickButton(MainFormRunner.OpenForm(Of CAboutForm)(), "OK"),
            Sub(f)
                ' The About box must be gone after OK. Exit with a train open asks first: No keeps
                ' the window, and the second Exit, answered Yes, ends Run after its last step.
                Assert.False(MainFormRunner.IsOpen("About " & Application.ProductName))
                MainFormRunner.ClickMenuLater(f, f.mnuExit)
            End Sub,
            Sub(f) MainFormRunner.ClickButton(MainFormRunner.FindDialog(CMainForm.APPTITLE), "No"),
            Sub(f)
                Assert.True(f.Visible)
                MainFormRunner.ClickMenuLater(f, f.mnuExit)
            End Sub,
            Sub(f) MainFormRunner.ClickButton(MainFormRunner.FindDialog(CMainForm.APPTITLE), "Yes"))
    End Sub

    <Fact>
    Public Sub ASecondStartSaysItHasAlreadyStarted()
        ChildProcess.KeepDisplayOpen()
        Dim dir As String = Path.GetDirectoryName(GetType(CMainForm).Assembly.Location)
        ' A fresh temporary folder is HOME for both processes, so they share it and read nothing
        ' from the test's own home.
        Dim home As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "bvetest" & Guid.NewGuid().ToString("N"))).FullName
        Dim first As Process = Start(dir, home)
        Dim second As Process = Nothing
        Try
            ' The first process must show Display Settings before the second is started; a window
            ' titled APPTITLE must then appear. Both processes are killed whatever the outcome.
            Assert.True(WaitForWindow("Display Settings"))
            second = Start(dir, home)
            Assert.True(WaitForWindow(CMainForm.APPTITLE))
        Finally
            first.Kill()
            If second IsNot Nothing AndAlso Not second.HasExited Then second.Kill()
        End Try
    End Sub

    Private Shared Function Start(ByVal dir As String, ByVal home As String) As Process
        Dim info As New ProcessStartInfo("mono", "Bve.exe")
        info.UseShellExecute = False
        info.WorkingDirectory = dir
        info.EnvironmentVariables("HOME") = home
        ' MONO_IOMAP=all makes Mono accept backslashes and wrong letter case in file paths.
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        Return Process.Start(info)
    End Function

    Private Shared Function WaitForWindow(ByVal title As String) As Boolean
        ' Polls up to 60 times, 500 ms apart, for about 30 s. xwininfo lists each window's name in
        ' quotes followed by ": (", so only an exact title matches.
        For i As Integer = 1 To 60
            Dim info As New ProcessStartInfo("xwininfo", "-root -tree")
            info.UseShellExecute = False
            info.RedirectStandardOutput = True
            Using p As Process = Process.Start(info)
                If p.StandardOutput.ReadToEnd().Contains("""" & title & """: (") Then Return True
            End Using
            Threading.Thread.Sleep(500)
        Next
        Return False
    End Function
End Class
