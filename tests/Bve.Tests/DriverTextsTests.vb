Imports System.Text.RegularExpressions

''' <summary>
''' Each test runs in a child process, turns on development mode and drives a route through
''' MainFormRunner steps. The steps press keys and assert on the overlay text, either line by line
''' or with regular expressions. Number pulls a figure out of that text so that a step can compare
''' it with a threshold or with an earlier reading.
''' </summary>
Public Class DriverTextsTests
    ''' <summary>
    ''' Parses the first capture group with the invariant culture, so 12.50 reads as 12.5 in any
    ''' locale; a pattern that does not match makes the parse throw.
    ''' </summary>
    Private Shared Function Number(ByVal form As CMainForm, ByVal pattern As String) As Double
        Return Double.Parse(Regex.Match(MainFormRunner.Overlay(form), pattern).Groups(1).Value, Globalization.CultureInfo.InvariantCulture)
    End Function

    <Fact>
    Public Sub DrivingShowsNotchReverserAndSpeedAsTheyChange()
        If ChildProcess.Spawn() Then Return
        MainFormRunner.SetDevelopmentMode()
        ' Makes a step asserting that the last line of the overlay is exactly line.
        Dim shows As Func(Of String, Action(Of CMainForm)) = Function(line) Sub(f) Assert.EndsWith(line & vbLf, MainFormRunner.Overlay(f))
        ' The first overlay is an optional line, then the clock, fps, 0 km/h and F N B5. From B,
        ' two F presses bring the reverser back to F. From EB, one comma gives B7, seven more
        ' commas take the brake to N, and two Z presses give P2.
        Dim steps As New List(Of Action(Of CMainForm)) From {
            Sub(f) Assert.Matches("^(.*\n)?\d\d:\d\d:\d\d\n\d+ fps\n0 km/h\nF  N  B5\n$", MainFormRunner.Overlay(f)),
            Sub(f) MainFormRunner.PressKeys(f, Keys.N), shows("N  N  B5"),
            Sub(f) MainFormRunner.PressKeys(f, Keys.B), shows("B  N  B5"),
            Sub(f) MainFormRunner.PressKeys(f, Keys.F, Keys.F, Keys.OemQuestion), shows("F  N  EB"),
            Sub(f) MainFormRunner.PressKeys(f, Keys.Oemcomma), shows("F  N  B7"),
            Sub(f) MainFormRunner.PressKeys(f, Keys.Oemcomma, Keys.Oemcomma, Keys.Oemcomma, Keys.Oemcomma, Keys.Oemcomma, Keys.Oemcomma, Keys.Oemcomma, Keys.Z, Keys.Z, Keys.F8),
            shows("F  P2  N")}
        ' At P2 the train should start moving, so WaitFor waits for a speed above zero.
        steps.Add(MainFormRunner.WaitFor(Sub(f) Assert.True(Number(f, "(\d+) km/h") > 0)))
        steps.Add(Sub(f) MainFormRunner.PressKeys(f, Keys.I))
        steps.Add(Sub(f)
                      Assert.Matches("^(.*\n)?F  P2  N\n$", MainFormRunner.Overlay(f))
                      Assert.DoesNotContain("km/h", MainFormRunner.Overlay(f))
                      MainFormRunner.PressKeys(f, Keys.I)
                  End Sub)
        steps.Add(Sub(f)
                      Assert.DoesNotContain("P2", MainFormRunner.Overlay(f))
                      MainFormRunner.PressKeys(f, Keys.I)
                  End Sub)
        steps.Add(Sub(f) Assert.Contains("km/h" & vbLf & "F  P2  N" & vbLf, MainFormRunner.Overlay(f)))
        MainFormRunner.Run(MainFormRunner.Route("sample.csv"), steps.ToArray())
    End Sub

    <Fact>
    Public Sub AdviceShowsForItsTimeThenGoes()
        If ChildProcess.Spawn() Then Return
        MainFormRunner.SetDevelopmentMode()
        ' After Z then A this advice is expected at the top of the overlay, and after F8 WaitFor
        ' waits for it to go.
        Const ADVICE As String = "Power was applied with the doors open." & vbLf
        MainFormRunner.Run(MainFormRunner.Route("sample.csv"),
            Sub(f)
                Assert.DoesNotContain(ADVICE, MainFormRunner.Overlay(f))
                MainFormRunner.PressKeys(f, Keys.Z)
            End Sub,
            Sub(f) MainFormRunner.PressKeys(f, Keys.A),
            MainFormRunner.WaitFor(Sub(f) Assert.StartsWith(ADVICE, MainFormRunner.Overlay(f))),
            Sub(f) MainFormRunner.PressKeys(f, Keys.F8),
            MainFormRunner.WaitFor(Sub(f) Assert.DoesNotContain(ADVICE, MainFormRunner.Overlay(f))))
    End Sub

    <Fact>
    Public Sub StopShowsItsScore()
        If ChildProcess.Spawn() Then Return
        MainFormRunner.SetDevelopmentMode()
        Dim ats As Func(Of String()) = MainFormRunner.AtsTrace()
        ' Set inside the WaitFor step and checked against the full format once Run has returned.
        Dim score As String = ""
        MainFormRunner.Run(MainFormRunner.Route("stop.csv"),
            Sub(f) MainFormRunner.PressKeys(f, Keys.F6, Keys.F8),
            MainFormRunner.WaitFor(Sub(f) Assert.Equal("DoorClose", MainFormRunner.LastDoorLine(ats))),
            Sub(f) MainFormRunner.PressKeys(f, Keys.F8),
            Sub(f) MainFormRunner.PressKeys(f, Keys.Shift Or Keys.F7, Keys.Shift Or Keys.F7, Keys.OemQuestion),
            MainFormRunner.WaitFor(Sub(f)
                                       score = Regex.Match(MainFormRunner.Overlay(f), "Stop position.*").Value
                                       Assert.NotEqual("", score)
                                   End Sub))
        ' The stop position must lie between -199.99 and -190.00 m (for example -193.40), and the
        ' delay is a whole number of seconds, signed or not.
        Assert.Matches("^Stop position: -19\d\.\d\d m   Delay: [+-]?\d+ s$", score)
    End Sub

    <Fact>
    Public Sub ViewerMovesTheCameraAndShowsWhereItIs()
        If ChildProcess.Spawn() Then Return
        MainFormRunner.SetDevelopmentMode()
        Dim start As Double
        Dim steps As New List(Of Action(Of CMainForm)) From {
            Sub(f) f.mnuViewer.PerformClick(),
            Sub(f)
                Assert.Matches("^X: 0.00 m   Y: 0.00 m\nLocation: \d+\.\d\d m\n$", MainFormRunner.Overlay(f))
                start = Number(f, "Location: ([\d.]+)")
                ' Up, Right and F stay held until the next step releases them, so X, Y and
                ' Location should all grow in between.
                MainFormRunner.KeyDown(f, Keys.Up, Keys.Right, Keys.F)
            End Sub,
            Sub(f) MainFormRunner.KeyUp(f, Keys.Up, Keys.Right, Keys.F),
            Sub(f)
                Assert.True(Number(f, "X: ([-\d.]+)") > 0)
                Assert.True(Number(f, "Y: ([-\d.]+)") > 0)
                Assert.True(Number(f, "Location: ([-\d.]+)") > start)
                ' F3 cycles the viewer overlay: after the first press only the location shows,
                ' after the second nothing shows, and a third press follows before the viewer is
                ' left.
                MainFormRunner.PressKeys(f, Keys.F3)
                Assert.Matches("^Location: [\d.]+ m\n$", MainFormRunner.Overlay(f))
                MainFormRunner.PressKeys(f, Keys.F3)
                Assert.Equal("", MainFormRunner.Overlay(f))
                MainFormRunner.PressKeys(f, Keys.F3)
                f.mnuViewer.PerformClick()
            End Sub,
            Sub(f)
                ' Leaving the viewer brings back the driving overlay, and entering it again starts
                ' X and Y at 0.00.
                Assert.False(f.mnuViewer.Checked)
                Assert.EndsWith(" km/h" & vbLf & "F  N  B5" & vbLf, MainFormRunner.Overlay(f))
                f.mnuViewer.PerformClick()
            End Sub,
            Sub(f) Assert.StartsWith("X: 0.00 m   Y: 0.00 m" & vbLf, MainFormRunner.Overlay(f))}
        MainFormRunner.Run(MainFormRunner.Route("sample.csv"), steps.ToArray())
    End Sub
End Class
