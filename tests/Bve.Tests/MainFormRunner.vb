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

    Public Shared Sub Start()
        StateInfo.SetKeyName("evtarel", "bve")
        SharedForm.DisplayConfig = New CDisplayConfig()
        SharedForm.DisplayConfig.Fullscreen = False
        CD3dForm.Dx7 = New DxVBLib.DirectX7Class
    End Sub

    Public Shared Sub Run(ByVal routePath As String, ByVal ParamArray steps() As Action(Of CMainForm))
        Start()
        Dim form As New CMainForm
        form.RoutePath = routePath
        Dim failure As Exception = Nothing
        Dim i As Integer = 0
        Dim timer As New Timer
        timer.Interval = 200
        AddHandler timer.Tick, Sub()
                                   timer.Stop()
                                   Try
                                       If i < steps.Length Then
                                           steps(i)(form)
                                           i += 1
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

    Public Shared Function RepeatStep(ByVal times As Integer, ByVal stepToRepeat As Action(Of CMainForm)) As Action(Of CMainForm)()
        Return Enumerable.Repeat(stepToRepeat, times).ToArray()
    End Function

    Public Shared Function WaitSteps(ByVal times As Integer) As Action(Of CMainForm)()
        Return RepeatStep(times, Sub(f) Return)
    End Function

    ''' <summary>A click that opens a modal dialog returns only when the dialog closes, so it is queued.</summary>
    Public Shared Sub RunLater(ByVal form As Control, ByVal action As Action)
        form.BeginInvoke(action)
    End Sub

    Public Shared Sub ClickMenuLater(ByVal form As Control, ByVal item As MenuItem)
        RunLater(form, Sub() item.PerformClick())
    End Sub

    Public Shared Sub ClickButtonLater(ByVal form As Control, ByVal parent As Control, ByVal text As String)
        RunLater(form, Sub() ClickButton(parent, text))
    End Sub

    ''' <summary>The visible open form of type T, or Nothing.</summary>
    Public Shared Function OpenForm(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
    End Function

    ''' <summary>The open-file dialog and message boxes are the runtime's own forms: found by their title.</summary>
    Public Shared Function FindDialog(ByVal title As String) As Form
        Return Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Text = title AndAlso f.Visible)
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
