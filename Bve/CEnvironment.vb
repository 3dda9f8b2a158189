''' <summary>
''' The clock. Delta is this frame's time in ms; CountSimTime advances SimTime by it and turns it
''' into Steps, the physics' fixed 1/60 s steps, carrying the part below one step to the next frame.
''' </summary>
Public Class CEnvironment
    Private Const STEPS_PER_SECOND As Integer = 60

    Private _delta As Integer
    Private _fps As Single
    Private _steps As Integer
    Private _stepRem As Integer     '1/60 msの端数 (ms×60)
    Private _simTime As Integer
    Private _sysTime As Integer

    ' Raised on every CountSimTime, after Steps is set for the frame.
    Public Event SimTimeChaged(ByVal sender As Object, ByVal e As EventArgs)

    Public Property Delta() As Integer
        Get
            Return _delta
        End Get
        Set(ByVal Value As Integer)
            _delta = Value
            _fps = 1000.0F / Value
        End Set
    End Property

    ''' <summary>Frames per second at this frame's Delta: 1000 / Delta.</summary>
    Public ReadOnly Property Fps() As Single
        Get
            Return _fps
        End Get
    End Property

    Public ReadOnly Property Steps() As Integer
        Get
            Return _steps
        End Get
    End Property

    Public Property SimTime() As Integer
        Get
            Return _simTime
        End Get
        Set(ByVal Value As Integer)
            _simTime = Value
        End Set
    End Property

    Public Property SysTime() As Integer
        Get
            Return _sysTime
        End Get
        Set(ByVal Value As Integer)
            _sysTime = Value
        End Set
    End Property

    Public Sub CountSimTime()
        _simTime += _delta
        _stepRem += _delta * STEPS_PER_SECOND
        _steps = _stepRem \ 1000
        _stepRem -= _steps * 1000
        RaiseEvent SimTimeChaged(Me, EventArgs.Empty)
    End Sub
End Class
