''' <summary>
''' Plays one wave file through a small ring of DirectSound buffers: the first is loaded from the
''' file and the others are duplicates of it, so several one-shot plays can overlap. PlayNew and
''' Play move to the next buffer in the ring before playing. The looping methods and the volume, pan
''' and frequency setters act on the buffer at the current index. McDsLib must be set and
''' initialised before any instance is built.
''' </summary>
Public Class CDsWave
    Private _buf() As DxVBLib.DirectSoundBuffer
    Private _nbuf, _nidx, _volume, _pan, _freq As Integer
    Private _looping As Boolean
    Public Shared McDsLib As CDirectSound

    Public Sub New(ByVal filename As String)
        Me.New(filename, 1)
    End Sub

    Public Sub New(ByVal filename As String, ByVal nBuffer As Integer)
        Dim i As Integer
        _nbuf = nBuffer
        ReDim _buf(nBuffer - 1)
        ' The file is checked first, so a missing file throws FileNotFoundException before any
        ' buffer is made.
        If Not System.IO.File.Exists(filename) Then Throw New System.IO.FileNotFoundException
        Dim desc As DxVBLib.DSBUFFERDESC
        desc.lFlags = 226
        _buf(0) = McDsLib.DirectSound.CreateSoundBufferFromFile(filename, _
            desc, McDsLib.WaveFormat)
        For i = 1 To nBuffer - 1
            _buf(i) = McDsLib.DirectSound.DuplicateSoundBuffer(_buf(0))
        Next i
    End Sub

    Public Sub PlayNew(Optional ByVal vol As Integer = 0, _
                       Optional ByVal pan As Integer = 0, _
                       Optional ByVal freq As Integer = 0)
        Dim buf As DxVBLib.DirectSoundBuffer
        ' The index moves before use: with three buffers, successive calls use 1, 2, 0, 1.
        _nidx = (_nidx + 1) Mod _nbuf
        If _buf(_nidx) Is Nothing Then Return
        buf = _buf(_nidx)
        ' A buffer that is still playing is stopped and rewound, so this play starts from the
        ' beginning.
        If buf.GetStatus() <> 0 Then
            buf.Stop()
            buf.SetCurrentPosition(0)
        End If
        setVolLim(vol)
        setPanLim(pan)
        setFreqLim(freq)
        ' -10000 is the DirectSound volume floor, silence, so a muted sound is not started.
        If _volume > -10000 Then
            buf.Play(0)
        End If
        buf = Nothing
    End Sub

    Public Sub Play()
        Dim buf As DxVBLib.DirectSoundBuffer
        _nidx = (_nidx + 1) Mod _nbuf
        If _buf(_nidx) Is Nothing Then Return
        buf = _buf(_nidx)
        ' Unlike PlayNew, this applies no new settings and does not stop or rewind the buffer
        ' first.
        If _volume <= -10000 Then
            buf.Stop()
            buf.SetCurrentPosition(0)
        Else
            buf.Play(0)
        End If
        buf = Nothing
    End Sub

    Public Sub PlayLoopingNew(Optional ByVal vol As Integer = 0, _
                              Optional ByVal pan As Integer = 0, _
                              Optional ByVal freq As Integer = 0)
        Dim buf As DxVBLib.DirectSoundBuffer
        ' Looping stays on the current buffer, so calling this every frame keeps one sound going
        ' instead of starting copies.
        If _buf(_nidx) Is Nothing Then Return
        buf = _buf(_nidx)
        setVolLim(vol)
        setPanLim(pan)
        setFreqLim(freq)
        If _volume <= -10000 Then
            buf.Stop()
            buf.SetCurrentPosition(0)
        ElseIf buf.GetStatus <> DxVBLib.CONST_DSBSTATUSFLAGS.DSBSTATUS_LOOPING Then
            buf.Play(DxVBLib.CONST_DSBPLAYFLAGS.DSBPLAY_LOOPING)
            _looping = True
        End If
        buf = Nothing
    End Sub

    Public Sub PlayLooping()
        Dim buf As DxVBLib.DirectSoundBuffer
        If _buf(_nidx) Is Nothing Then Return
        buf = _buf(_nidx)
        If _volume <= -10000 Then
            buf.Stop()
            buf.SetCurrentPosition(0)
        ElseIf buf.GetStatus <> DxVBLib.CONST_DSBSTATUSFLAGS.DSBSTATUS_LOOPING Then
            buf.Play(DxVBLib.CONST_DSBPLAYFLAGS.DSBPLAY_LOOPING)
            _looping = True
        End If
        buf = Nothing
    End Sub

    '停止
    Public Sub StopA()
        ' Stops and rewinds every buffer and clears the looping flag; Suspend does the same but
        ' keeps the flag, so WasPlaying can tell a caller to restart after a pause.
        Dim i As Integer
        Dim buf As DxVBLib.DirectSoundBuffer
        For i = _nbuf - 1 To 0 Step -1
            If _buf(i) Is Nothing Then Continue For
            buf = _buf(i)
            buf.Stop()
            buf.SetCurrentPosition(0)
            buf = Nothing
            _looping = False
        Next
    End Sub

    '一時停止
    Public Sub Suspend()
        Dim i As Integer
        Dim buf As DxVBLib.DirectSoundBuffer
        For i = _nbuf - 1 To 0 Step -1
            If _buf(i) Is Nothing Then Continue For
            buf = _buf(i)
            buf.Stop()
            buf.SetCurrentPosition(0)
            buf = Nothing
        Next
    End Sub

    '音量
    '   変化させるときに呼ぶ
    Public Property Volume() As Integer
        Get
            Return _volume
        End Get
        Set(ByVal Value As Integer)
            setVolLim(Value)
        End Set
    End Property

    'パン
    Public Property Pan() As Integer
        Get
            Return _pan
        End Get
        Set(ByVal Value As Integer)
            setPanLim(Value)
        End Set
    End Property

    '周波数
    Public Property Frequency() As Integer
        Get
            Return _freq
        End Get
        Set(ByVal Value As Integer)
            setFreqLim(Value)
        End Set
    End Property

    '再生中だったか
    Public Function WasPlaying() As Boolean
        ' True from the first looping start until StopA; Suspend leaves it set.
        Return _looping
    End Function

    Private Sub setVolLim(ByVal value As Integer)
        ' Clamped to -10000..0, so 500 becomes 0; if the current buffer is missing, the value is
        ' not stored.
        value = Math.Min(Math.Max(value, -10000), 0)
        If _buf(_nidx) IsNot Nothing Then
            _volume = value
            _buf(_nidx).SetVolume(_volume)
        End If
    End Sub

    Private Sub setPanLim(ByVal value As Integer)
        value = Math.Min(Math.Max(value, -10000), 10000)
        If _buf(_nidx) IsNot Nothing Then
            _pan = value
            _buf(_nidx).SetPan(_pan)
        End If
    End Sub

    Private Sub setFreqLim(ByVal value As Integer)
        ' Zero passes through unchanged; other values clamp to 100..100000, so 50 becomes 100.
        If value <> 0 Then value = Math.Min(Math.Max(value, 100), 100000)
        If _buf(_nidx) IsNot Nothing Then
            _freq = value
            _buf(_nidx).SetFrequency(_freq)
        End If
    End Sub

    Public Shared Function ToDb(ByVal value As Single) As Integer
        ' Linear gain to hundredths of a decibel: 1 gives 0 and 0.5 gives -602, while 0 or below
        ' clamps to 0.00001 and gives -10000.
        Return CInt(2000 * Math.Log10(Math.Max(value, 0.00001F)))
    End Function

End Class
