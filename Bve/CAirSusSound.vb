''' <summary>
''' Sound of one side's levelling valve. The valve watches the body height over the air springs:
''' the mean stroke of the front and rear springs plus the drift from passengers' load (UpBody).
''' Once the height has stayed off level by more than THRESHOLD for Response µs, the valve lets air
''' in or out with its sound and the body is level again.
''' </summary>
Public Class CAirSusSound
    Private Const THRESHOLD As Single = 0.005F   'm

    Private _sound As CDsWave
    Private _response As Integer
    Private _offset As Single
    Private _since As Long = -1                  'µs when the height left the dead band, -1 = level

    Public Sub Initialize()
        _offset = 0
        _since = -1
        If _sound IsNot Nothing Then _sound.StopA()
    End Sub

    Public Sub SetSounds(ByVal sound As CDsWave)
        _sound = sound
    End Sub

    ' Delay of the valve (µs).
    Public WriteOnly Property Response() As Integer
        Set(ByVal value As Integer)
            _response = value
        End Set
    End Property

    Public Sub Run(ByVal front As Single, ByVal rear As Single)
        Dim h As Single = (front + rear) / 2 + _offset
        If Math.Abs(h) <= THRESHOLD Then
            _since = -1
            Return
        End If
        Dim now As Long = CLng(Stopwatch.GetTimestamp() * (1000000.0 / Stopwatch.Frequency))
        If _since < 0 Then
            _since = now
        ElseIf now - _since >= _response Then
            If _sound IsNot Nothing Then _sound.PlayNew()
            _offset = 0
            _since = -1
        End If
    End Sub

    ' Height change of the body from a change of load (m).
    Public Sub UpBody(ByVal delta As Single)
        _offset += delta
    End Sub
End Class
