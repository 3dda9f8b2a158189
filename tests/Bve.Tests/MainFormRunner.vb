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
End Class
