Imports System.Reflection

Public Class Issue6TrainTests
    Private Shared Sub Press(ByVal form As CMainForm, ByVal key As Keys, Optional ByVal times As Integer = 1)
        For i As Integer = 1 To times
            GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, New Object() {New KeyEventArgs(key)})
            GetType(Control).GetMethod("OnKeyUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, New Object() {New KeyEventArgs(key)})
        Next
    End Sub

    Private Shared Function Field(ByVal form As CMainForm, ByVal name As String) As Object
        Dim fi As FieldInfo = GetType(CMainForm).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance)
        If fi Is Nothing Then Return GetType(CMainForm).GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
        Return fi.GetValue(form)
    End Function

    Private Shared Function Speed(ByVal form As CMainForm) As Integer
        Return CInt(Text.RegularExpressions.Regex.Match(MainFormRunner.Overlay(form), "(\d+) km/h").Groups(1).Value)
    End Function

    Private Shared Function AtsTrace() As Func(Of String())
        Dim path As String = IO.Path.Combine(Environment.GetEnvironmentVariable("HOME"), "ats.txt")
        Environment.SetEnvironmentVariable("BVE_ATS_TRACE", path)
        Return Function() IO.File.ReadAllLines(path)
    End Function

    Private Shared Sub DevelopmentMode()
        MainFormRunner.Start()
        StateInfo.OpenWritable()
        StateInfo.SetValue("DevelopmentMode", 1)
        StateInfo.Close()
    End Sub

    <Fact>
    Public Sub PowerDrivesBrakeStopsNeutralStays()
        If ChildProcess.Spawn() Then Return
        DevelopmentMode()
        Dim v As Integer
        MainFormRunner.Run(MainFormRunner.Route("sample.csv"),
            Sub(f) Press(f, Keys.F8),
            Sub(f) Press(f, Keys.Oemcomma, 9),
            Sub(f) Press(f, Keys.F),
            Sub(f) Press(f, Keys.Z, 4),
            Sub(f) Assert.Contains("F  P4  N", MainFormRunner.Overlay(f)),
            Sub(f) v = Speed(f),
            Sub(f) Assert.True(Speed(f) > v AndAlso v > 0, MainFormRunner.Overlay(f)),
            Sub(f) Press(f, Keys.A, 4),
            Sub(f) Press(f, Keys.OemPeriod, 7),
            Sub(f) Assert.Contains("F  N  B7", MainFormRunner.Overlay(f)),
            Sub(f) Assert.Equal(0, Speed(f)),
            Sub(f) Press(f, Keys.N),
            Sub(f) Press(f, Keys.Oemcomma, 8),
            Sub(f) Press(f, Keys.Z, 4),
            Sub(f) Assert.Contains("N  P4  N", MainFormRunner.Overlay(f)),
            Sub(f) Assert.Equal(0, Speed(f)))
    End Sub

    <Fact>
    Public Sub TrainFolderOpensAndItsMistakeIsLogged()
        If ChildProcess.Spawn() Then Return
        Dim ats As Func(Of String()) = AtsTrace()
        MainFormRunner.Run(MainFormRunner.Route("issue6.csv"),
            Sub(f)
                Dim log As CErrorForm = Application.OpenForms.OfType(Of CErrorForm)().Single()
                Assert.Contains("Syntax error: #BOGUS", log.txtLog.Text)
                Assert.DoesNotContain("panel", log.txtLog.Text)
                Assert.DoesNotContain("sound.cfg", log.txtLog.Text)
                Assert.DoesNotContain("ats1.dll", log.txtLog.Text)
                log.btnOk.PerformClick()
            End Sub,
            Sub(f) Assert.Contains("10:00:0", MainFormRunner.Overlay(f)),
            Sub(f) Assert.Contains("Load", ats()))
    End Sub

    <Fact>
    Public Sub AtsKeysHornsSignalsAndBeaconsReachThePlugin()
        If ChildProcess.Spawn() Then Return
        DevelopmentMode()
        Dim ats As Func(Of String()) = AtsTrace()
        Dim signals As Integer
        MainFormRunner.Run(MainFormRunner.Route("sample.csv"),
            Sub(f)
                Press(f, Keys.D3)
                Press(f, Keys.J)
            End Sub,
            Sub(f)
                Assert.Equal({"KeyDown 6", "KeyUp 6", "HornBlow 1"}, ats().Where(Function(l) l.StartsWith("Key") OrElse l.StartsWith("Horn")))
                Assert.DoesNotContain(ats(), Function(l) l.StartsWith("SetBeaconData"))
                signals = ats().Count(Function(l) l.StartsWith("SetSignal"))
                Press(f, Keys.F8)
                Press(f, Keys.Oemcomma, 9)
                Press(f, Keys.Z, 4)
            End Sub,
            Sub(f) Press(f, Keys.Oemcomma),
            Sub(f)
                Assert.Contains(ats(), Function(l) l.StartsWith("SetBeaconData 0 "))
                Assert.True(ats().Count(Function(l) l.StartsWith("SetSignal")) > signals)
            End Sub)
    End Sub

    <Fact>
    Public Sub StopInTheWindowOpensTheStationSideDoors()
        If ChildProcess.Spawn() Then Return
        DevelopmentMode()
        Dim ats As Func(Of String()) = AtsTrace()
        Dim doors As Func(Of String) = Function() ats().Last(Function(l) l.StartsWith("Door"))
        MainFormRunner.Run(MainFormRunner.Route("issue6.csv"),
            Sub(f) Application.OpenForms.OfType(Of CErrorForm)().Single().btnOk.PerformClick(),
            Sub(f) Press(f, Keys.F8),
            Sub(f) Return,
            Sub(f) Assert.Equal("DoorClose", doors()),
            Sub(f)
                Press(f, Keys.Oemcomma, 9)
                Press(f, Keys.F)
                Press(f, Keys.Z, 4)
            End Sub,
            Sub(f)
                Press(f, Keys.A, 4)
                Press(f, Keys.OemQuestion)
            End Sub,
            Sub(f) Assert.Equal(0, Speed(f)),
            Sub(f)
                Assert.Equal("DoorOpen", doors())
                Assert.NotEqual(0, CType(Field(f, "_doorsL"), CDoors).NumOfOpen)
                Assert.Equal(0, CType(Field(f, "_doorsR"), CDoors).NumOfOpen)
            End Sub)
    End Sub
End Class
