Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions

''' <summary>
''' Drives the main window through opening, closing, jumping, restarting and reloading a route: each
''' windowed test gives MainFormRunner.Run a route path and steps that run in turn inside the form's
''' loop. OpenForm and FindDialog throw NotYet until their window shows, so steps that use them are
''' retried. Location checks come in pairs: ShowLocation clicks mnuViewer, and AssertLocation reads
''' the value and then clicks it again.
''' </summary>
Public Class OpenRouteTests
    ''' <summary>
    ''' Stations of sample.csv in Jump menu order; tests compare whole arrays, so order and count
    ''' both count.
    ''' </summary>
    Private Shared ReadOnly Names As String() = {"First", "Second", "Third", "Last"}

    ''' <summary>
    ''' An empty result means no route is loaded.
    ''' </summary>
    Private Shared Function Jumps(ByVal f As CMainForm) As String()
        Return f.mnuJump.MenuItems.Cast(Of MenuItem).Select(Function(m) m.Text).ToArray()
    End Function

    ''' <summary>
    ''' Fails with the item's text when it is disabled, rather than clicking it anyway.
    ''' </summary>
    Private Shared Sub Click(ByVal item As MenuItem)
        Assert.True(item.Enabled, item.Text)
        item.PerformClick()
    End Sub

    ' In viewer mode the overlay shows the train's location; the next step reads it.
    Private Shared Function ShowLocation() As Action(Of CMainForm)
        Return Sub(f) Click(f.mnuViewer)
    End Function

    ''' <summary>
    ''' Parses the first "Location: N m" in the overlay; AssertLocation(10, 1) passes for 9 to 11.
    ''' It must directly follow ShowLocation, because its own last click on mnuViewer pairs with
    ''' that one.
    ''' </summary>
    Private Shared Function AssertLocation(ByVal expected As Double, ByVal tolerance As Double) As Action(Of CMainForm)
        Return Sub(f)
                   Dim m As Match = Regex.Match(MainFormRunner.Overlay(f), "Location: ([0-9.]+) m")
                   Assert.True(m.Success, MainFormRunner.Overlay(f))
                   Assert.InRange(Double.Parse(m.Groups(1).Value), expected - tolerance, expected + tolerance)
                   Click(f.mnuViewer)
               End Sub
    End Function

    ''' <summary>
    ''' While no log is visible this throws NotYet, so the calling step is retried.
    ''' </summary>
    Private Shared Function Log() As CErrorForm
        Return MainFormRunner.OpenForm(Of CErrorForm)()
    End Function

    Private Shared Sub AssertNoRouteIsOpen(ByVal f As CMainForm)
        Assert.Empty(Jumps(f))
        Assert.False(f.mnuFileColse.Enabled)
    End Sub

    ''' <summary>
    ''' Found by the application title; pressing OK closes it so the next step sees the main form
    ''' again.
    ''' </summary>
    Private Shared Sub SaysTheTrainCouldNotBeFound(ByVal f As CMainForm)
        Dim box As Form = MainFormRunner.FindDialog(CMainForm.APPTITLE)
        Assert.Equal("The train could not be found.", MainFormRunner.MessageText(box))
        MainFormRunner.ClickButton(box, "OK")
    End Sub

    ''' <summary>
    ''' One event args object is shared by OnDragEnter and OnDragDrop; the form must choose Copy
    ''' from the offered Copy or Move before the drop is delivered.
    ''' </summary>
    Private Shared Sub Drop(ByVal f As CMainForm, ByVal path As String)
        Dim e As New DragEventArgs(New DataObject(DataFormats.FileDrop, New String() {path}), 0, 0, 0, DragDropEffects.Copy Or DragDropEffects.Move, DragDropEffects.None)
        GetType(Control).GetMethod("OnDragEnter", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, New Object() {e})
        Assert.Equal(DragDropEffects.Copy, e.Effect)
        GetType(Control).GetMethod("OnDragDrop", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, New Object() {e})
    End Sub

    <Fact>
    Public Sub OpeningByArgumentPutsTheTrainAtStation1AtItsArrival()
        If ChildProcess.Spawn() Then Return
        ' Without DevelopmentMode mnuViewer is hidden, as OptionsChoiceIsKeptAtTheNextStart shows,
        ' and ShowLocation needs that item.
        MainFormRunner.SetDevelopmentMode()
        MainFormRunner.Run(MainFormRunner.Route("sample.csv"),
            Sub(f)
                ' A clock beginning 10:00:0 covers 10:00:00 to 10:00:09, which is the arrival at
                ' station 1.
                Assert.Equal(Names, Jumps(f))
                Assert.StartsWith("10:00:0", MainFormRunner.Overlay(f))
                Assert.True(f.mnuFileColse.Enabled)
            End Sub,
            ShowLocation(), AssertLocation(10, 1))
    End Sub

    <Fact>
    Public Sub OpeningFromTheMenuLoadsTheChosenFile()
        If ChildProcess.Spawn() Then Return
        MainFormRunner.Run(MainFormRunner.Route("sample.csv"),
            Sub(f) MainFormRunner.RunLater(f, Sub() Click(f.mnuFileOpen)),
            Sub(f)
                ' The Open click was queued by RunLater because the modal dialog would hold the
                ' tick. The path goes into the one plain ComboBox whose text is empty.
                Dim d As Form = MainFormRunner.FindDialog("Open")
                d.Controls.OfType(Of ComboBox).First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.Text = "").Text = Path.Combine(MainFormRunner.DataDir, "railway/route/overrun.csv")
                MainFormRunner.ClickButton(d, "Open")
            End Sub,
            Sub(f)
                ' overrun.csv has two stations, so this shows it replaced sample.csv.
                Assert.Equal({"First", "Last"}, Jumps(f))
                Assert.StartsWith("10:00:0", MainFormRunner.Overlay(f))
            End Sub)
    End Sub

    <Fact>
    Public Sub DroppingARouteGivesWhatTheArgumentGives()
        If ChildProcess.Spawn() Then Return
        MainFormRunner.SetDevelopmentMode()
        Dim byArgument As String = Nothing
        MainFormRunner.Run(MainFormRunner.Route("sample.csv"),
            Sub(f)
                ' Saves the stations and the clock's first seven characters, then jumps to the
                ' third station. The drop must bring the train back to give an equal string.
                byArgument = String.Join("|", Jumps(f)) & MainFormRunner.Overlay(f).Substring(0, 7)
                Click(f.mnuJump.MenuItems(2))
            End Sub,
            Sub(f) Drop(f, MainFormRunner.Route("sample.csv")),
            Sub(f) Assert.Equal(byArgument, String.Join("|", Jumps(f)) & MainFormRunner.Overlay(f).Substring(0, 7)),
            ShowLocation(), AssertLocation(10, 1))
    End Sub

    <Fact>
    Public Sub CloseEmptiesTheDocument()
        If ChildProcess.Spawn() Then Return
        MainFormRunner.Run(MainFormRunner.Route("sample.csv"),
            Sub(f) Click(f.mnuFileColse),
            Sub(f)
                Assert.Empty(Jumps(f))
                ' The Or is False only when all three items are disabled.
                Assert.False(f.mnuJump.Enabled Or f.mnuRestart.Enabled Or f.mnuFileColse.Enabled)
                Assert.DoesNotContain("km/h", MainFormRunner.Overlay(f))
            End Sub)
    End Sub

    <Fact>
    Public Sub JumpAndRestartMoveTheTrain()
        If ChildProcess.Spawn() Then Return
        MainFormRunner.SetDevelopmentMode()
        ' Station index 2 gives 10:04:0x at 910 ± 0.5 m; Restart gives back 10:00:0x at 10 ± 1 m.
        MainFormRunner.Run(MainFormRunner.Route("sample.csv"),
            Sub(f) Click(f.mnuJump.MenuItems(2)),
            Sub(f) Assert.StartsWith("10:04:0", MainFormRunner.Overlay(f)),
            ShowLocation(), AssertLocation(910, 0.5),
            Sub(f) Click(f.mnuRestart),
            Sub(f) Assert.StartsWith("10:00:0", MainFormRunner.Overlay(f)),
            ShowLocation(), AssertLocation(10, 1))
    End Sub

    <Fact>
    Public Sub StatementsKeepTheirTextWhateverSpacesDollarsAndBracketsTheyHold()
        Dim variable As New VariableReplacer
        variable.Variable(1) = "x"
        Dim mc As New MethodCollection(variable)
        ' Parse lowercases method names and keeps the trailing space out of the parameter.
        mc.Parse("Track.Sta(1) ")
        Assert.Equal({"track", "sta"}, mc.Cast(Of MethodString).Select(Function(m) m.Method))
        Assert.Equal("1", mc(1).Params(0))
        ' Only $Sub(1) is replaced, by variable 1's value x; the other dollar signs and brackets
        ' stay as written.
        Assert.Equal("Cost$5 $", variable.Replace("Cost$5 $"))
        Assert.Equal("A$) x", variable.Replace("A$) $Sub(1)"))
    End Sub

    <Fact>
    Public Sub MistakesAreLoggedIgnoreGoesOnAbortUnloads()
        If ChildProcess.Spawn() Then Return
        MainFormRunner.Run(MainFormRunner.Route("mistakes.csv"),
            Sub(f)
                Assert.Equal(2, Regex.Matches(Log().txtLog.Text, "mistakes\.csv\((3|6)\) ").Count)
                Log().btnOk.PerformClick()
            End Sub,
            Sub(f)
                Assert.Equal({"First", "Last"}, Jumps(f))
                ' Queued, as the drop opens the log again; Cancel on it in the next step must
                ' unload the route.
                MainFormRunner.RunLater(f, Sub() Drop(f, MainFormRunner.Route("mistakes.csv")))
            End Sub,
            Sub(f) Log().btnCancel.PerformClick(),
            AddressOf AssertNoRouteIsOpen)
    End Sub

    <Fact>
    Public Sub ARouteWhoseTrainFolderIsMissingSaysTheTrainCouldNotBeFound()
        If ChildProcess.Spawn() Then Return
        MainFormRunner.Run(MainFormRunner.Route("notrain.csv"),
            AddressOf SaysTheTrainCouldNotBeFound,
            AddressOf AssertNoRouteIsOpen)
    End Sub

    <Fact>
    Public Sub ATrainWhosePanelIsEmptySaysTheTrainCouldNotBeFound()
        If ChildProcess.Spawn() Then Return
        ' A sample train with an empty panel2.cfg gets the same message as a missing folder.
        MainFormRunner.Run(MainFormRunner.TrainRoute("nopanel", "panel2.cfg", ""),
            AddressOf SaysTheTrainCouldNotBeFound,
            AddressOf AssertNoRouteIsOpen)
    End Sub

    <Fact>
    Public Sub AMissingRouteFileIsRefusedAndTheWindowWaits()
        If ChildProcess.Spawn() Then Return
        ' The folder in this path does not exist; after Cancel the window stays up with no route
        ' open.
        MainFormRunner.Run(MainFormRunner.Route("nowhere\missing.csv"),
            Sub(f)
                Assert.Contains("missing.csv", Log().txtLog.Text)
                Log().btnCancel.PerformClick()
            End Sub,
            Sub(f)
                AssertNoRouteIsOpen(f)
                Assert.True(f.Visible)
            End Sub)
    End Sub

    <Fact>
    Public Sub F5ReloadsTheRouteAndShiftF5OnlyTheTrain()
        If ChildProcess.Spawn() Then Return
        MainFormRunner.SetDevelopmentMode()
        ' Rewritten from sample.csv on every run, so an edit from an earlier run cannot leak in.
        Dim route As String = Path.Combine(MainFormRunner.DataDir, "railway/route/reload.csv")
        Dim text As String = File.ReadAllText(Path.Combine(MainFormRunner.DataDir, "railway/route/sample.csv"))
        File.WriteAllText(route, text)
        MainFormRunner.Run(MainFormRunner.Route("reload.csv"),
            Sub(f)
                Click(f.mnuJump.MenuItems(2))
                File.WriteAllText(route, text.Replace("Third", "Renamed"))
            End Sub,
            Sub(f) MainFormRunner.KeyDown(f, Keys.F5),
            Sub(f)
                ' Renamed shows that F5 re-read the file. The file is then restored, so Renamed
                ' still listed after Shift+F5 shows the route was not re-read. 910 m both times
                ' shows the train kept its station.
                Assert.Equal({"First", "Second", "Renamed", "Last"}, Jumps(f))
                File.WriteAllText(route, text)
            End Sub,
            ShowLocation(), AssertLocation(910, 0.5),
            Sub(f) MainFormRunner.KeyDown(f, Keys.F5 Or Keys.Shift),
            Sub(f) Assert.Equal({"First", "Second", "Renamed", "Last"}, Jumps(f)),
            ShowLocation(), AssertLocation(910, 0.5))
    End Sub

    <Fact>
    Public Sub TheTrainCanBeDrivenPastTheLastStopToTheRouteEnd()
        If ChildProcess.Spawn() Then Return
        MainFormRunner.SetDevelopmentMode()
        Dim ka As New CKeyAssign
        ' Keys come from CKeyAssign's current assignments: ten b_r presses, five p_p presses, then
        ' F8, all sent as key-downs.
        Dim strokes As New List(Of Keys)(Enumerable.Repeat(CType(ka(CKeyAssign.EKeyIndex.b_r), Keys), 10))
        strokes.AddRange(Enumerable.Repeat(CType(ka(CKeyAssign.EKeyIndex.p_p), Keys), 5))
        ' The wait compares zero-padded hh:mm:ss ordinally, so text order is time order; with no
        ' clock shown, the empty match sorts lower and the step keeps waiting.
        strokes.Add(Keys.F8)
        ' The train leaves at 10:00:30 and is at the route's end within two minutes: the clock shows while the route stays open.
        MainFormRunner.Run(MainFormRunner.Route("overrun.csv"),
            Sub(f) MainFormRunner.KeyDown(f, strokes.ToArray()),
            MainFormRunner.WaitFor(Sub(f) Assert.True(String.CompareOrdinal(Regex.Match(MainFormRunner.Overlay(f), "\d\d:\d\d:\d\d").Value, "10:03:00") >= 0, MainFormRunner.Overlay(f))),
            Sub(f) Assert.True(f.mnuFileColse.Enabled),
            ShowLocation(), AssertLocation(900, 0.5))
    End Sub
End Class
