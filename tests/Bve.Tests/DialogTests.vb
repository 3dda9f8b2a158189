Imports System.Diagnostics
Imports System.IO
Imports System.Reflection

''' <summary>
''' Each test calls ChildProcess.Spawn first, so its body runs in a child process, and then drives
''' the program through MainFormRunner.Run with a route and a list of steps. Each step acts on the
''' main form or on the dialog opened by the step before it. A setting made in one Run is checked in
''' a later Run of the same test, so these tests depend on settings being kept between runs in one
''' child. Devices are fed through environment variables and a socat pseudo-terminal pair.
''' </summary>
Public Class DialogTests
    ''' <summary>
    ''' Called while the options dialog is open: it picks entry controller of the Keyboard combo box
    ''' (the callers pass 1 before the joystick steps and 2 before the serial desk steps) and sets
    ''' every up-down whose Maximum is 16 to 3.
    ''' </summary>
    Private Shared Sub Options(ByVal f As CMainForm, ByVal controller As Integer)
        Dim o As COption = MainFormRunner.OpenForm(Of COption)()
        CType(MainFormRunner.FindControl(o, "Keyboard"), ComboBox).SelectedIndex = controller
        For Each c As Control In o.Controls
            If TypeOf c Is NumericUpDown AndAlso CType(c, NumericUpDown).Maximum = 16 Then CType(c, NumericUpDown).Value = 3
        Next
    End Sub

    <Fact>
    Public Sub AssignedKeyIsKeptAndDrivesTheTrain()
        ' In the test process Spawn returns True only after the child has passed, so the body
        ' below runs only in the child.
        If ChildProcess.Spawn() Then Return
        Dim route As String = MainFormRunner.Route("sample.csv")
        Dim profile As String = Path.Combine(Application.StartupPath, "key assignments", "saved.cfg")
        MainFormRunner.Run(route,
            Sub(f) MainFormRunner.ClickMenuLater(f, f.mnuOption),
            Sub(f) MainFormRunner.ClickButtonLater(f, MainFormRunner.OpenForm(Of COption)(), "Keys..."),
            Sub(f) MainFormRunner.ClickLater(f, MainFormRunner.OpenForm(Of CKeyAssign)().btnPp),
            Sub(f) GetType(InputForm).GetMethod("ProcessCmdKey", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(MainFormRunner.OpenForm(Of InputForm)(), New Object() {New Message(), Keys.W}),
            Sub(f) MainFormRunner.ClickLater(f, MainFormRunner.OpenForm(Of CKeyAssign)().btnExport),
            Sub(f)
                Dim box As CInputBox = MainFormRunner.OpenForm(Of CInputBox)()
                MainFormRunner.FindControl(box, "").Text = "saved"
                MainFormRunner.ClickButton(box, "OK")
            End Sub,
            Sub(f)
                Dim ka As CKeyAssign = MainFormRunner.OpenForm(Of CKeyAssign)()
                ' Switching profiles shows the default binding Z and then the exported binding W,
                ' which proves that the export kept the key.
                ka.cbProfile.SelectedItem = "(Default)"
                Assert.Equal("Z", ka.btnPp.Text)
                ka.cbProfile.SelectedItem = "saved"
                Assert.Equal("W", ka.btnPp.Text)
                ' ClickLater is used because this click opens a Delete confirmation, and the next
                ' step answers it with Yes.
                MainFormRunner.ClickLater(f, ka.btnDelete)
            End Sub,
            Sub(f) MainFormRunner.ClickButton(MainFormRunner.FindDialog("Delete"), "Yes"),
            Sub(f)
                ' Yes must remove the saved.cfg that the export wrote under key assignments.
                Assert.False(File.Exists(profile))
                MainFormRunner.OpenForm(Of CKeyAssign)().btnOk.PerformClick()
            End Sub,
            Sub(f) MainFormRunner.ClickButton(MainFormRunner.OpenForm(Of COption)(), "OK"))
        ' A fresh run with no dialogs checks that W, assigned in the first run and confirmed with
        ' OK, moves the power notch to P1 while the reverser stays at F and the brake at B5.
        MainFormRunner.Run(route,
            Sub(f) MainFormRunner.PressKeys(f, Keys.W),
            Sub(f) Assert.Contains("F  P1  B5", MainFormRunner.Overlay(f)))
    End Sub

    <Fact>
    Public Sub JoystickAxesMoveTheNotches()
        If ChildProcess.Spawn() Then Return
        Dim route As String = MainFormRunner.Route("sample.csv")
        ' Of the six values, only the fourth and sixth change between the two runs (0 and 65535
        ' here, 65535 and 0 later), and the expected overlay changes from F P4 N to B N EB.
        Environment.SetEnvironmentVariable("BVE_JOYSTICK_AXES", "32767,32767,32767,0,32767,65535")
        MainFormRunner.Run(route,
            Sub(f) MainFormRunner.ClickMenuLater(f, f.mnuOption),
            Sub(f)
                Options(f, 1)
                MainFormRunner.ClickButtonLater(f, MainFormRunner.OpenForm(Of COption)(), "Joystick...")
            End Sub,
            Sub(f)
                Dim j As Joystick = MainFormRunner.OpenForm(Of Joystick)()
                j.ListBox1.SelectedItem = "Joystick"
                j.radOne.Checked = True
                j.cbxOne.SelectedIndex = Joystick.Axises.Rz
                j.chkUseRev.Checked = True
                j.cbxRev.SelectedIndex = Joystick.Axises.Rx
                j.btnOk.PerformClick()
            End Sub,
            Sub(f) MainFormRunner.ClickButton(MainFormRunner.OpenForm(Of COption)(), "OK"),
            MainFormRunner.WaitFor(Sub(f) Assert.Contains("F  P4  N", MainFormRunner.Overlay(f))))
        Environment.SetEnvironmentVariable("BVE_JOYSTICK_AXES", "32767,32767,32767,65535,32767,0")
        ' This run opens no dialogs, so it also checks that the axis choices made above were kept.
        MainFormRunner.Run(route, MainFormRunner.WaitFor(Sub(f) Assert.Contains("B  N  EB", MainFormRunner.Overlay(f))))
    End Sub

    <Fact>
    Public Sub SerialDeskCodesMoveTheNotchAndReverser()
        If ChildProcess.Spawn() Then Return
        Dim route As String = MainFormRunner.Route("sample.csv")
        Dim desk As String = Path.Combine(Path.GetTempPath(), "bvedesk" & Guid.NewGuid().ToString("N"))
        ' socat links two raw pseudo-terminals at desk plus A and desk plus B; the program is
        ' given end A through BVE_COMM3, and the test writes to end B.
        Dim socat As Process = Process.Start("socat", "pty,raw,echo=0,link=" & desk & "A pty,raw,echo=0,link=" & desk & "B")
        Try
            While Not File.Exists(desk & "B")
                Threading.Thread.Sleep(50)
            End While
            Environment.SetEnvironmentVariable("BVE_COMM3", desk & "A")
            MainFormRunner.Run(route,
                Sub(f) MainFormRunner.ClickMenuLater(f, f.mnuOption),
                Sub(f)
                    Options(f, 2)
                    MainFormRunner.ClickButton(MainFormRunner.OpenForm(Of COption)(), "OK")
                End Sub,
                Sub(f) MainFormRunner.OpenForm(Of TsNotchForm)().btnOk.PerformClick())
            Using desktop As New FileStream(desk & "B", FileMode.Open, FileAccess.Write)
                MainFormRunner.Run(route,
                    Sub(f)
                        Dim ts As TsNotchForm = MainFormRunner.OpenForm(Of TsNotchForm)()
                        ' The notch form must again show D type gear, 4 and 7, the values
                        ' confirmed in the first run.
                        Assert.Equal("D type gear|4|7", ts.txtGear.Text & "|" & ts.txtPower.Text & "|" & ts.txtBrake.Text)
                        ts.btnOk.PerformClick()
                    End Sub,
                    Sub(f)
                        ' Two CR-terminated codes are written to the desk end, after which the
                        ' overlay should reach B P3 N.
                        Dim b() As Byte = Text.Encoding.ASCII.GetBytes("TSA75" & vbCr & "TSG00" & vbCr)
                        desktop.Write(b, 0, b.Length)
                        desktop.Flush()
                    End Sub,
                    MainFormRunner.WaitFor(Sub(f) Assert.Contains("B  P3  N", MainFormRunner.Overlay(f))))
            End Using
        Finally
            socat.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub ErrorLogListsMistakesAndContinuesOrAborts()
        If ChildProcess.Spawn() Then Return
        Dim route As String = MainFormRunner.Route("mistakes.csv")
        MainFormRunner.Run(route,
            Sub(f)
                Dim log As CErrorForm = MainFormRunner.OpenForm(Of CErrorForm)()
                ' Each log line gives the file name, the line number in parentheses and the
                ' message.
                Assert.Contains("mistakes.csv(3) : Syntax error: Track.Bogus 1", log.txtLog.Text)
                Assert.Contains("mistakes.csv(6) : ", log.txtLog.Text)
                ' OK lets loading go on despite the mistakes, so the close menu is enabled; Cancel
                ' in the second run leaves it disabled.
                log.btnOk.PerformClick()
            End Sub,
            Sub(f) Assert.True(f.mnuFileColse.Enabled))
        MainFormRunner.Run(route,
            Sub(f) MainFormRunner.OpenForm(Of CErrorForm)().btnCancel.PerformClick(),
            Sub(f) Assert.False(f.mnuFileColse.Enabled))
    End Sub
End Class
