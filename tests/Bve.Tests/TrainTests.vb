Imports System.IO
Imports System.Reflection

''' <summary>
''' Checks the train's handling: notches and speed driven by keys, the line breaker on its own,
''' errors logged while a train folder loads, and the calls the ATS plugin receives. Windowed tests
''' read the overlay's notch text and speed, the ATS trace file and, through reflection, the form's
''' private fields. Steps that depend on simulated motion use WaitFor, since the pace varies.
''' </summary>
Public Class TrainTests
    ''' <summary>
    ''' Tries a private instance field first, then a private instance property of the same name.
    ''' </summary>
    Private Shared Function Field(ByVal form As CMainForm, ByVal name As String) As Object
        Dim fi As FieldInfo = GetType(CMainForm).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance)
        If fi Is Nothing Then Return GetType(CMainForm).GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
        Return fi.GetValue(form)
    End Function

    ''' <summary>
    ''' Reads the first "N km/h" in the overlay; with none, CInt of the empty group throws, and
    ''' WaitFor turns that into NotYet.
    ''' </summary>
    Private Shared Function Speed(ByVal form As CMainForm) As Integer
        Return CInt(Text.RegularExpressions.Regex.Match(MainFormRunner.Overlay(form), "(\d+) km/h").Groups(1).Value)
    End Function

    ' F8 runs the simulation so fast (minutes of it between two steps) that this test and
    ' StopInTheWindowOpensTheStationSideDoors use it only while the train stands: for the doors closing
    ' at the departure time, and for the train held by its brake.
    <Fact>
    Public Sub PowerDrivesBrakeStopsNeutralStays()
        If ChildProcess.Spawn() Then Return
        MainFormRunner.SetDevelopmentMode()
        ' Set before Run so the plugin loaded with the route writes there; ats() reads the file
        ' afresh on each call.
        Dim ats As Func(Of String()) = MainFormRunner.AtsTrace()
        Dim v As Integer
        MainFormRunner.Run(MainFormRunner.Route("sample.csv"),
            Sub(f) MainFormRunner.PressKeys(f, Keys.F8),
            MainFormRunner.WaitFor(Sub(f) Assert.Equal("DoorClose", MainFormRunner.LastDoorLine(ats))),
            Sub(f) MainFormRunner.PressKeys(f, Keys.F8),
            Sub(f) MainFormRunner.PressKeyRepeatedly(f, Keys.Oemcomma, 9),
            Sub(f) MainFormRunner.PressKeys(f, Keys.F),
            Sub(f) MainFormRunner.PressKeyRepeatedly(f, Keys.Z, 4),
            Sub(f) Assert.Contains("F  P4  N", MainFormRunner.Overlay(f)),
            MainFormRunner.WaitFor(Sub(f)
                                       ' v is set on every try, so the next step compares against
                                       ' the speed from the try that passed and needs it to have
                                       ' risen.
                                       v = Speed(f)
                                       Assert.True(v > 0, MainFormRunner.Overlay(f))
                                   End Sub),
            MainFormRunner.WaitFor(Sub(f) Assert.True(Speed(f) > v, MainFormRunner.Overlay(f))),
            Sub(f) MainFormRunner.PressKeyRepeatedly(f, Keys.A, 4),
            Sub(f)
                MainFormRunner.PressKeyRepeatedly(f, Keys.OemPeriod, 7)
                MainFormRunner.PressKeys(f, Keys.F8)
            End Sub,
            Sub(f) Assert.Contains("F  N  B7", MainFormRunner.Overlay(f)),
            MainFormRunner.WaitFor(Sub(f) Assert.Equal(0, Speed(f))),
            Sub(f) MainFormRunner.PressKeys(f, Keys.N),
            Sub(f) MainFormRunner.PressKeyRepeatedly(f, Keys.Oemcomma, 8),
            Sub(f) MainFormRunner.PressKeyRepeatedly(f, Keys.Z, 4),
            Sub(f) Assert.Contains("N  P4  N", MainFormRunner.Overlay(f)),
            Sub(f) Assert.Equal(0, Speed(f)))
    End Sub

    ' The breaker's handler plays the breaker-off sound only when the circuit it left was closed.
    <Fact>
    Public Sub TheLineBreakerTellsTheCircuitItLeftAndCutsOffAfterItsHistory()
        ' Runs without a window: power notch 1 is applied through DirectCom before the breaker is
        ' built and initialized.
        Dim mascon As New CMascon
        mascon.MaxBrake = 8
        mascon.Initialize(1, 0)
        mascon.Power = 1
        mascon.DirectCom()
        Dim breaker As New CLineBreaker(mascon)
        Dim left As New List(Of CLineBreaker.ECircuit)
        AddHandler breaker.Change, Sub(bef) left.Add(bef)
        breaker.PowerHis.SetDelayC(2)
        breaker.PowerHis.SetDelayB(30)
        breaker.BrakeHis.SetDelayC(1)
        breaker.BrakeHis.SetDelayB(1)
        breaker.Initialize()
        breaker.Run(1)
        mascon.Power = 0
        mascon.DirectCom()
        ' After power is cut, the breaker stays in Power for one Run and is Open after the next;
        ' the handler records the circuit left at each change, Open and then Power.
        breaker.Run(1)
        Assert.Equal(CLineBreaker.ECircuit.Power, breaker.Circuit)
        breaker.Run(1)
        Assert.Equal(CLineBreaker.ECircuit.Open, breaker.Circuit)
        Assert.Equal(New CLineBreaker.ECircuit() {CLineBreaker.ECircuit.Open, CLineBreaker.ECircuit.Power}, left.ToArray())
    End Sub

    <Fact>
    Public Sub TrainFolderOpensAndItsMistakeIsLogged()
        If ChildProcess.Spawn() Then Return
        Dim ats As Func(Of String()) = MainFormRunner.AtsTrace()
        MainFormRunner.Run(MainFormRunner.Route("ats.csv"),
            Sub(f)
                Dim log As CErrorForm = MainFormRunner.OpenForm(Of CErrorForm)()
                ' ats.csv's train has a #BOGUS line that must be logged, while no entry may name
                ' its panel, sound.cfg or ats1.dll; after OK the trace must hold a line equal to
                ' Load.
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
    Public Sub AnEmptySoundListAndAPanelValueThatIsNoNumberAreLoggedAndTheTrainRuns()
        If ChildProcess.Spawn() Then Return
        Dim panel As String = File.ReadAllText(Path.Combine(MainFormRunner.DataDir, "train", "sample", "panel2.cfg"))
        ' TrainRoute builds a train with an empty sound.cfg and a panel2.cfg whose Resolution is
        ' abc; each must be logged with its file and line, and after OK the clock still shows.
        MainFormRunner.Run(MainFormRunner.TrainRoute("lists", "sound.cfg", "", "panel2.cfg", panel.Replace("Resolution = 640", "Resolution = abc")),
            Sub(f)
                Dim log As CErrorForm = MainFormRunner.OpenForm(Of CErrorForm)()
                Assert.Contains("sound.cfg(1) : Format is not supported", log.txtLog.Text)
                Assert.Contains("panel2.cfg(3) : ", log.txtLog.Text)
                log.btnOk.PerformClick()
            End Sub,
            Sub(f) Assert.Contains("10:00:0", MainFormRunner.Overlay(f)))
    End Sub

    <Fact>
    Public Sub AtsKeysHornsSignalsAndBeaconsReachThePlugin()
        If ChildProcess.Spawn() Then Return
        MainFormRunner.SetDevelopmentMode()
        Dim ats As Func(Of String()) = MainFormRunner.AtsTrace()
        Dim signals As Integer
        MainFormRunner.Run(MainFormRunner.Route("sample.csv"),
            Sub(f)
                MainFormRunner.PressKeys(f, Keys.D3)
                MainFormRunner.PressKeys(f, Keys.J)
            End Sub,
            Sub(f)
                ' Only the key and horn lines are compared, exactly and in order; no beacon has
                ' been sent yet, and the SetSignal count is kept for the wait at the end.
                Assert.Equal({"KeyDown 6", "KeyUp 6", "HornBlow 1"}, ats().Where(Function(l) l.StartsWith("Key") OrElse l.StartsWith("Horn")))
                Assert.DoesNotContain(ats(), Function(l) l.StartsWith("SetBeaconData"))
                signals = ats().Count(Function(l) l.StartsWith("SetSignal"))
                ' After these keys, and one more Oemcomma in the next step, the last step waits
                ' for a SetBeaconData 0 line and for more SetSignal lines than were counted.
                MainFormRunner.PressKeys(f, Keys.F8)
                MainFormRunner.PressKeyRepeatedly(f, Keys.Oemcomma, 9)
                MainFormRunner.PressKeyRepeatedly(f, Keys.Z, 4)
            End Sub,
            Sub(f) MainFormRunner.PressKeys(f, Keys.Oemcomma),
            MainFormRunner.WaitFor(Sub(f)
                                       Assert.Contains(ats(), Function(l) l.StartsWith("SetBeaconData 0 "))
                                       Assert.True(ats().Count(Function(l) l.StartsWith("SetSignal")) > signals)
                                   End Sub))
    End Sub

    <Fact>
    Public Sub StopInTheWindowOpensTheStationSideDoors()
        If ChildProcess.Spawn() Then Return
        MainFormRunner.SetDevelopmentMode()
        Dim ats As Func(Of String()) = MainFormRunner.AtsTrace()
        ' The window starts 20 m ahead: from 20 km/h the train stops past it.
        MainFormRunner.Run(MainFormRunner.Route("ats.csv"),
            Sub(f) MainFormRunner.OpenForm(Of CErrorForm)().btnOk.PerformClick(),
            Sub(f) MainFormRunner.PressKeys(f, Keys.F8),
            MainFormRunner.WaitFor(Sub(f) Assert.Equal("DoorClose", MainFormRunner.LastDoorLine(ats))),
            Sub(f)
                ' Same start as PowerDrivesBrakeStopsNeutralStays: the ats.csv log is closed, F8
                ' runs until the doors close, then F8 again and the key sequence that gave F P4 N
                ' there.
                MainFormRunner.PressKeys(f, Keys.F8)
                MainFormRunner.PressKeyRepeatedly(f, Keys.Oemcomma, 9)
                MainFormRunner.PressKeys(f, Keys.F)
                MainFormRunner.PressKeyRepeatedly(f, Keys.Z, 4)
            End Sub,
            MainFormRunner.WaitFor(Sub(f) Assert.True(Speed(f) >= 20, MainFormRunner.Overlay(f))),
            Sub(f)
                ' Once speed is 20 km/h or more, A is pressed four times and OemQuestion once.
                ' After the stop, the last door line must be DoorOpen, with only the left doors
                ' open.
                MainFormRunner.PressKeyRepeatedly(f, Keys.A, 4)
                MainFormRunner.PressKeys(f, Keys.OemQuestion)
            End Sub,
            MainFormRunner.WaitFor(Sub(f) Assert.Equal(0, Speed(f))),
            MainFormRunner.WaitFor(Sub(f)
                                       Assert.Equal("DoorOpen", MainFormRunner.LastDoorLine(ats))
                                       ' The door objects are private fields, read through Field.
                                       Assert.NotEqual(0, CType(Field(f, "_doorsL"), CDoors).NumOfOpen)
                                       Assert.Equal(0, CType(Field(f, "_doorsR"), CDoors).NumOfOpen)
                                   End Sub))
    End Sub
End Class
