Imports System.IO
Imports System.Reflection

''' <summary>
''' Starts the real CMainForm as Sub Main does (windowed, under Xvfb), runs its loop, and calls the
''' steps one after another from a timer inside that loop; the last step's end closes the form.
''' </summary>
Public Class MainFormRunner
    Public Shared ReadOnly DataDir As String = Path.Combine(Path.GetDirectoryName(GetType(MainFormRunner).Assembly.Location), "data")

    ''' <summary>A route path as the program gets it: the part below data\ written with backslashes.</summary>
    Public Shared Function Route(ByVal name As String) As String
        Return DataDir & "\railway\route\" & name
    End Function

    ''' <summary>Makes the train folder data\train\NAME from the sample train's Train.dat and the given files (a name, then its text, for each), and the route NAME.csv: notrain.csv naming that folder. Returns the route's path.</summary>
    Public Shared Function TrainRoute(ByVal name As String, ByVal ParamArray files() As String) As String
        Dim folder As String = Path.Combine(DataDir, "train", name)
        Directory.CreateDirectory(folder)
        File.Copy(Path.Combine(DataDir, "train", "sample", "Train.dat"), Path.Combine(folder, "Train.dat"), True)
        For i As Integer = 0 To files.Length - 1 Step 2
            File.WriteAllText(Path.Combine(folder, files(i)), files(i + 1))
        Next
        Dim routeText As String = File.ReadAllText(Path.Combine(DataDir, "railway", "route", "notrain.csv"))
        File.WriteAllText(Path.Combine(DataDir, "railway", "route", name & ".csv"), routeText.Replace("Train.Folder missing", "Train.Folder " & name))
        Return Route(name & ".csv")
    End Function

    Public Shared Sub Start()
        StateInfo.SetKeyName("evtarel", "bve")
        SharedForm.DisplayConfig = New CDisplayConfig()
        SharedForm.DisplayConfig.Fullscreen = False
        CD3dForm.Dx7 = New DxVBLib.DirectX7Class
    End Sub

    ''' <summary>How long a step may wait for its state: the simulation's pace changes from one machine and run to the next.</summary>
    Public Const WAIT_SECONDS As Integer = 30

    ''' <summary>Thrown by a step whose state has not come yet: the runner calls that step again on its next tick.</summary>
    Public Class NotYet
        Inherits Exception

        Public Sub New(ByVal reason As String, Optional ByVal inner As Exception = Nothing)
            MyBase.New(reason, inner)
        End Sub
    End Class

    ''' <summary>A step that waits, for up to WAIT_SECONDS, until the check passes. The check changes nothing.</summary>
    Public Shared Function WaitFor(ByVal check As Action(Of CMainForm)) As Action(Of CMainForm)
        Return Sub(f)
                   Try
                       check(f)
                   Catch ex As Exception
                       Throw New NotYet(ex.Message, ex)
                   End Try
               End Sub
    End Function

    Public Shared Sub Run(ByVal routePath As String, ByVal ParamArray steps() As Action(Of CMainForm))
        Start()
        Dim form As New CMainForm
        form.RoutePath = routePath
        Dim failure As Exception = Nothing
        Dim i As Integer = 0
        Dim deadline As Date = Date.Now.AddSeconds(WAIT_SECONDS)
        Dim timer As New Timer
        timer.Interval = 200
        AddHandler timer.Tick, Sub()
                                   timer.Stop()
                                   Try
                                       If i < steps.Length Then
                                           Try
                                               steps(i)(form)
                                           Catch ex As NotYet When Date.Now < deadline
                                               timer.Start()
                                               Return
                                           End Try
                                           i += 1
                                           deadline = Date.Now.AddSeconds(WAIT_SECONDS)
                                           timer.Start()
                                           Return
                                       End If
                                   Catch ex As Exception
                                       failure = ex
                                   End Try
                                   If form.mnuFileColse.Enabled Then form.mnuFileColse.PerformClick()
                                   form.Close()
                               End Sub
        form.Show()
        timer.Start()
        form.Run()
        timer.Dispose()
        If failure IsNot Nothing Then Throw New Exception("step " & i & " failed", failure)
        Assert.Equal(steps.Length, i)
    End Sub

    ''' <summary>Reads what the overlay shows: the lines of the text panel's top and bottom sources.</summary>
    Public Shared Function Overlay(ByVal form As CMainForm) As String
        Dim tp As CTextPanel = CType(GetType(CMainForm).GetField("_textPanel", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), CTextPanel)
        Dim s As String = ""
        For Each src As ISuperimposedLetter In New ISuperimposedLetter() {tp.TopTexts, tp.BottomTexts}
            If src IsNot Nothing Then
                For Each line As String In src.CreateString()
                    s &= line & vbLf
                Next
            End If
        Next
        Return s
    End Function

    ''' <summary>Has the ATS stand-in write each call it receives to a file in the child's home; returns that file's lines as they are when called.</summary>
    Public Shared Function AtsTrace() As Func(Of String())
        Dim path As String = IO.Path.Combine(Environment.GetEnvironmentVariable("HOME"), "ats.txt")
        Environment.SetEnvironmentVariable("BVE_ATS_TRACE", path)
        Return Function() IO.File.ReadAllLines(path)
    End Function

    ''' <summary>The last door line, DoorOpen or DoorClose, in an ATS trace.</summary>
    Public Shared Function LastDoorLine(ByVal ats As Func(Of String())) As String
        Return ats().Last(Function(l) l.StartsWith("Door"))
    End Function

    Public Shared Sub SetDevelopmentMode()
        StateInfo.SetKeyName("evtarel", "bve")
        StateInfo.OpenWritable()
        StateInfo.SetValue("DevelopmentMode", 1)
        StateInfo.Close()
    End Sub

    ''' <summary>Raises the form's protected key event (OnKeyDown or OnKeyUp) for each key, as the keyboard does.</summary>
    Public Shared Sub RaiseKeyEvent(ByVal form As Control, ByVal eventMethod As String, ByVal ParamArray keys() As Keys)
        For Each k As Keys In keys
            GetType(Control).GetMethod(eventMethod, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, New Object() {New KeyEventArgs(k)})
        Next
    End Sub

    Public Shared Sub KeyDown(ByVal form As Control, ByVal ParamArray keys() As Keys)
        RaiseKeyEvent(form, "OnKeyDown", keys)
    End Sub

    Public Shared Sub KeyUp(ByVal form As Control, ByVal ParamArray keys() As Keys)
        RaiseKeyEvent(form, "OnKeyUp", keys)
    End Sub

    ''' <summary>Presses and releases each key in turn.</summary>
    Public Shared Sub PressKeys(ByVal form As Control, ByVal ParamArray keys() As Keys)
        For Each k As Keys In keys
            KeyDown(form, k)
            KeyUp(form, k)
        Next
    End Sub

    Public Shared Sub PressKeyRepeatedly(ByVal form As Control, ByVal key As Keys, ByVal times As Integer)
        PressKeys(form, Enumerable.Repeat(key, times).ToArray())
    End Sub

    ''' <summary>A click that opens a modal dialog returns only when the dialog closes, so it is queued.</summary>
    Public Shared Sub RunLater(ByVal form As Control, ByVal action As Action)
        form.BeginInvoke(action)
    End Sub

    Public Shared Sub ClickMenuLater(ByVal form As Control, ByVal item As MenuItem)
        RunLater(form, Sub() item.PerformClick())
    End Sub

    Public Shared Sub ClickLater(ByVal form As Control, ByVal button As Button)
        RunLater(form, Sub() button.PerformClick())
    End Sub

    Public Shared Sub ClickButtonLater(ByVal form As Control, ByVal parent As Control, ByVal text As String)
        RunLater(form, Sub() ClickButton(parent, text))
    End Sub

    ''' <summary>The visible open form of type T. A step that asks for one that is not open yet waits for it.</summary>
    Public Shared Function OpenForm(Of T As Form)() As T
        Return Shown(Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible), GetType(T).Name)
    End Function

    ''' <summary>The open-file dialog and message boxes are the runtime's own forms: found by their title, and waited for.</summary>
    Public Shared Function FindDialog(ByVal title As String) As Form
        Return Shown(Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Text = title AndAlso f.Visible), title)
    End Function

    Private Shared Function Shown(Of T As Form)(ByVal form As T, ByVal name As String) As T
        If form Is Nothing Then Throw New NotYet(name & " is not open")
        Return form
    End Function

    ''' <summary>Whether a visible form has this title, without waiting.</summary>
    Public Shared Function IsOpen(ByVal title As String) As Boolean
        Return Application.OpenForms.Cast(Of Form)().Any(Function(f) f.Text = title AndAlso f.Visible)
    End Function

    ''' <summary>A message box's text: Mono's message box form draws it from its msgbox_text field.</summary>
    Public Shared Function MessageText(ByVal box As Form) As String
        Return CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
    End Function

    Public Shared Function FindControl(ByVal parent As Control, ByVal text As String) As Control
        For Each c As Control In parent.Controls
            If c.Text = text Then Return c
            Dim inner As Control = FindControl(c, text)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    Public Shared Sub ClickButton(ByVal parent As Control, ByVal text As String)
        CType(FindControl(parent, text), Button).PerformClick()
    End Sub
End Class
