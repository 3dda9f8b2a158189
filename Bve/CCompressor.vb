''' <summary>
''' Simulates a compressor refilling the pressure value _mr with hysteresis: it switches on when _mr
''' falls below LowerPressure and off once _mr reaches UpperPressure. Run is called once per frame.
''' It raises _mr while working, always subtracts Leak, and triggers the cab sound cues through
''' CCabSounds. CabSound must be set before Initialize or Run.
''' </summary>
Public Class CCompressor

#Region " Declare "

    Private _working As Boolean
    Private _max As Single, _min As Single
    Private _envi As CEnvironment
    Private _timeStart As Integer
    '// property 
    Private _leak As Single
    Private _mr As Single
    Private _cabsound As CCabSounds

    Public Sub Initialize()
        _timeStart = 0
        ' Starting pressure is drawn uniformly from [LowerPressure, UpperPressure], so the first
        ' switch-on time varies between runs.
        _mr = _min + Rnd() * (_max - _min)
        _working = False
        _cabsound.CompInit()
    End Sub

#End Region

#Region " Property "

    Public WriteOnly Property CabSound() As CCabSounds
        Set(ByVal Value As CCabSounds)
            _cabsound = Value
        End Set
    End Property
    Public Property Leak() As Single
        Get
            Return _leak
        End Get
        Set(ByVal Value As Single)
            _leak = Value
        End Set
    End Property
    Public Property Mr() As Single
        Get
            Return _mr
        End Get
        Set(ByVal Value As Single)
            _mr = Value
        End Set
    End Property
    Public Property UpperPressure() As Single
        Get
            Return _max
        End Get
        Set(ByVal Value As Single)
            _max = Value
        End Set
    End Property
    Public Property LowerPressure() As Single
        Get
            Return _min
        End Get
        Set(ByVal Value As Single)
            _min = Value
        End Set
    End Property

#End Region

#Region " Method "

    Public Sub Run()
        If _working = False Then
            If _mr < _min Then
                _working = True
                _cabsound.CompStart()
                ' CompStarting fires once, 5000 SysTime units after start; a _timeStart of 0 means
                ' no cue is pending.
                _timeStart = _envi.SysTime + 5000
            End If
        Else
            If _envi.SysTime >= _timeStart And _
                    _timeStart <> 0 Then
                _timeStart = 0
                _cabsound.CompStarting()
            End If
            ' The stop check comes before the increment, so the frame that stops still adds one
            ' step.
            If _mr >= _max Then
                _working = False
                _cabsound.CompStop()
            End If
            ' Adds 1/30 per second whatever the frame rate: at 60 fps each frame adds 1/1800.
            _mr += 1.0F / 30 / _envi.Fps
        End If

        ' Leak is a loss per second, applied every frame whether the compressor is running or not.
        _mr -= _leak / _envi.Fps
    End Sub

#End Region

#Region " Constructor "

    Public Sub New(ByVal environment As CEnvironment)
        _envi = environment
    End Sub

#End Region

End Class
