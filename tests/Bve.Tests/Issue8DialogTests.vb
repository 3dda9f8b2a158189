Imports System.Diagnostics
Imports System.IO
Imports System.Reflection

Public Class Issue8DialogTests
    Private Shared Function Open(Of T As Form)() As T
        For Each f As Form In Application.OpenForms
            If TypeOf f Is T Then Return CType(f, T)
        Next
        Throw New Exception(GetType(T).Name & " is not open")
    End Function

    ' A click that opens a modal dialog returns only when the dialog closes, so it is queued.
    Private Shared Sub Later(ByVal f As CMainForm, ByVal click As Action)
        f.BeginInvoke(click)
    End Sub

    Private Shared Function Find(ByVal parent As Control, ByVal text As String) As Control
        For Each c As Control In parent.Controls
            If c.Text = text Then Return c
        Next
        Return Nothing
    End Function

    Private Shared Sub Options(ByVal f As CMainForm, ByVal controller As Integer)
        Dim o As COption = Open(Of COption)()
        CType(Find(o, "Keyboard"), ComboBox).SelectedIndex = controller
        For Each c As Control In o.Controls
            If TypeOf c Is NumericUpDown AndAlso CType(c, NumericUpDown).Maximum = 16 Then CType(c, NumericUpDown).Value = 3
        Next
    End Sub

    <Fact>
    Public Sub AssignedKeyIsKeptAndDrivesTheTrain()
        If ChildProcess.Spawn() Then Return
        Dim route As String = MainFormRunner.Route("sample.csv")
        Dim profile As String = Path.Combine(Application.StartupPath, "key assignments", "issue8.cfg")
        MainFormRunner.Run(route,
            Sub(f) Later(f, Sub() f.mnuOption.PerformClick()),
            Sub(f) Later(f, Sub() CType(Find(Open(Of COption)(), "Keys..."), Button).PerformClick()),
            Sub(f) Later(f, Sub() Open(Of CKeyAssign)().btnPp.PerformClick()),
            Sub(f) GetType(InputForm).GetMethod("ProcessCmdKey", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Open(Of InputForm)(), New Object() {New Message(), Keys.W}),
            Sub(f) Later(f, Sub() Open(Of CKeyAssign)().btnExport.PerformClick()),
            Sub(f)
                Dim box As CInputBox = Open(Of CInputBox)()
                Find(box, "").Text = "issue8"
                CType(Find(box, "OK"), Button).PerformClick()
            End Sub,
            Sub(f)
                Dim ka As CKeyAssign = Open(Of CKeyAssign)()
                ka.cbProfile.SelectedItem = "(Default)"
                Assert.Equal("Z", ka.btnPp.Text)
                ka.cbProfile.SelectedItem = "issue8"
                Assert.Equal("W", ka.btnPp.Text)
                Later(f, Sub() ka.btnDelete.PerformClick())
            End Sub,
            Sub(f) CType(Find(Application.OpenForms(Application.OpenForms.Count - 1), "Yes"), Button).PerformClick(),
            Sub(f)
                Assert.False(File.Exists(profile))
                Open(Of CKeyAssign)().btnOk.PerformClick()
            End Sub,
            Sub(f) CType(Find(Open(Of COption)(), "OK"), Button).PerformClick())
        MainFormRunner.Run(route,
            Sub(f)
                For Each m As String In New String() {"OnKeyDown", "OnKeyUp"}
                    GetType(Control).GetMethod(m, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, New Object() {New KeyEventArgs(Keys.W)})
                Next
            End Sub,
            Sub(f) Assert.Contains("F  P1  B5", MainFormRunner.Overlay(f)))
    End Sub

    <Fact>
    Public Sub JoystickAxesMoveTheNotches()
        If ChildProcess.Spawn() Then Return
        Dim route As String = MainFormRunner.Route("sample.csv")
        Environment.SetEnvironmentVariable("BVE_JOYSTICK_AXES", "32767,32767,32767,0,32767,65535")
        MainFormRunner.Run(route,
            Sub(f) Later(f, Sub() f.mnuOption.PerformClick()),
            Sub(f)
                Options(f, 1)
                Later(f, Sub() CType(Find(Open(Of COption)(), "Joystick..."), Button).PerformClick())
            End Sub,
            Sub(f)
                Dim j As Joystick = Open(Of Joystick)()
                j.ListBox1.SelectedItem = "Joystick"
                j.radOne.Checked = True
                j.cbxOne.SelectedIndex = Joystick.Axises.Rz
                j.chkUseRev.Checked = True
                j.cbxRev.SelectedIndex = Joystick.Axises.Rx
                j.btnOk.PerformClick()
            End Sub,
            Sub(f) CType(Find(Open(Of COption)(), "OK"), Button).PerformClick(),
            Sub(f) Assert.Contains("F  P4  N", MainFormRunner.Overlay(f)))
        Environment.SetEnvironmentVariable("BVE_JOYSTICK_AXES", "32767,32767,32767,65535,32767,0")
        MainFormRunner.Run(route, Sub(f) Assert.Contains("B  N  EB", MainFormRunner.Overlay(f)))
    End Sub

    <Fact>
    Public Sub SerialDeskCodesMoveTheNotchAndReverser()
        If ChildProcess.Spawn() Then Return
        Dim route As String = MainFormRunner.Route("sample.csv")
        Dim desk As String = Path.Combine(Path.GetTempPath(), "bvedesk" & Guid.NewGuid().ToString("N"))
        Dim socat As Process = Process.Start("socat", "pty,raw,echo=0,link=" & desk & "A pty,raw,echo=0,link=" & desk & "B")
        Try
            While Not File.Exists(desk & "B")
                Threading.Thread.Sleep(50)
            End While
            Environment.SetEnvironmentVariable("BVE_COMM3", desk & "A")
            MainFormRunner.Run(route,
                Sub(f) Later(f, Sub() f.mnuOption.PerformClick()),
                Sub(f)
                    Options(f, 2)
                    CType(Find(Open(Of COption)(), "OK"), Button).PerformClick()
                End Sub,
                Sub(f) Open(Of TsNotchForm)().btnOk.PerformClick())
            Using desktop As New FileStream(desk & "B", FileMode.Open, FileAccess.Write)
                MainFormRunner.Run(route,
                    Sub(f)
                        Dim ts As TsNotchForm = Open(Of TsNotchForm)()
                        Assert.Equal("D type gear|4|7", ts.txtGear.Text & "|" & ts.txtPower.Text & "|" & ts.txtBrake.Text)
                        ts.btnOk.PerformClick()
                    End Sub,
                    Sub(f)
                        Dim b() As Byte = Text.Encoding.ASCII.GetBytes("TSA75" & vbCr & "TSG00" & vbCr)
                        desktop.Write(b, 0, b.Length)
                        desktop.Flush()
                    End Sub,
                    Sub(f) Assert.Contains("B  P3  N", MainFormRunner.Overlay(f)))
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
                Dim log As CErrorForm = Open(Of CErrorForm)()
                Assert.Contains("mistakes.csv(3) : Syntax error: Track.Bogus 1", log.txtLog.Text)
                Assert.Contains("mistakes.csv(6) : ", log.txtLog.Text)
                log.btnOk.PerformClick()
            End Sub,
            Sub(f) Assert.True(f.mnuFileColse.Enabled))
        MainFormRunner.Run(route,
            Sub(f) Open(Of CErrorForm)().btnCancel.PerformClick(),
            Sub(f) Assert.False(f.mnuFileColse.Enabled))
    End Sub
End Class
