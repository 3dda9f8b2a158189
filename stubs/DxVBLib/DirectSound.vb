' Stand-in for DirectX 7 for Visual Basic (DxVBLib): keeps state, draws and plays nothing.
' Buffers read the format of the real WAV file and keep play/loop status, volume, pan,
' frequency and position; a one-shot play ends after the sound's length.
Imports System.IO

Namespace DxVBLib

    Public Class DirectSound
        Private _hwnd As Integer
        Private _level As CONST_DSSCLFLAGS

        Public Sub SetCooperativeLevel(ByVal hwnd As Integer, ByVal level As CONST_DSSCLFLAGS)
            _hwnd = hwnd
            _level = level
        End Sub

        Public Function CreateSoundBufferFromFile(ByVal filename As String, ByRef desc As DSBUFFERDESC, ByRef format As WAVEFORMATEX) As DirectSoundBuffer
            If Not File.Exists(filename) Then Throw Fail(E_FAIL, "File not found: " & filename)
            Dim dataBytes As Integer = -1
            Dim hasFormat As Boolean
            Using r As New BinaryReader(File.OpenRead(filename))
                If r.BaseStream.Length < 12 OrElse New String(r.ReadChars(4)) <> "RIFF" Then Throw Fail(DSERR_BADFORMAT, "Not a RIFF file: " & filename)
                r.ReadInt32()
                If New String(r.ReadChars(4)) <> "WAVE" Then Throw Fail(DSERR_BADFORMAT, "Not a WAVE file: " & filename)
                Do While r.BaseStream.Position + 8 <= r.BaseStream.Length
                    Dim id As String = New String(r.ReadChars(4))
                    Dim size As Integer = r.ReadInt32()
                    Dim nextChunk As Long = r.BaseStream.Position + size + (size And 1)
                    If id = "fmt " Then
                        format.nFormatTag = r.ReadInt16()
                        format.nChannels = r.ReadInt16()
                        format.lSamplesPerSec = r.ReadInt32()
                        format.lAvgBytesPerSec = r.ReadInt32()
                        format.nBlockAlign = r.ReadInt16()
                        format.nBitsPerSample = r.ReadInt16()
                        hasFormat = True
                    ElseIf id = "data" Then
                        dataBytes = CInt(Math.Min(size, r.BaseStream.Length - r.BaseStream.Position))
                    End If
                    If hasFormat AndAlso dataBytes >= 0 Then Exit Do
                    r.BaseStream.Position = nextChunk
                Loop
            End Using
            If Not hasFormat OrElse dataBytes < 0 Then Throw Fail(DSERR_BADFORMAT, "Bad WAVE file: " & filename)
            Return New DirectSoundBuffer(desc, format, dataBytes)
        End Function

        Public Function DuplicateSoundBuffer(ByVal original As DirectSoundBuffer) As DirectSoundBuffer
            Return original.Duplicate()
        End Function
    End Class

    Public Class DirectSoundBuffer
        Private Const DSBSTATUS_PLAYING As Integer = 1
        Private _desc As DSBUFFERDESC
        Private _format As WAVEFORMATEX
        Private _bytes As Integer
        Private _volume, _pan, _freq, _pos As Integer
        Private _playing, _looping As Boolean
        Private _started As New Diagnostics.Stopwatch

        Friend Sub New(ByVal desc As DSBUFFERDESC, ByVal format As WAVEFORMATEX, ByVal bytes As Integer)
            _desc = desc
            _format = format
            _bytes = bytes
        End Sub

        Friend Function Duplicate() As DirectSoundBuffer
            Dim d As New DirectSoundBuffer(_desc, _format, _bytes)
            d._volume = _volume
            d._pan = _pan
            d._freq = _freq
            Return d
        End Function

        Public Function GetStatus() As Integer
            If _playing AndAlso Not _looping Then
                Dim rate As Double = _format.lAvgBytesPerSec
                If _freq <> 0 AndAlso _format.lSamplesPerSec <> 0 Then rate = rate * _freq / _format.lSamplesPerSec
                ' The end of a one-shot play is noticed only when GetStatus is called. For
                ' example, 176400 bytes at 88200 bytes a second with frequency 0 end 2 s after
                ' Play. SetFrequency(22050) on a 44100-sample file halves the rate, so the same
                ' sound ends after 4 s.
                If rate <= 0 OrElse _started.Elapsed.TotalSeconds * rate >= _bytes - _pos Then
                    _playing = False
                    _pos = 0
                End If
            End If
            If Not _playing Then Return 0
            Return DSBSTATUS_PLAYING Or If(_looping, CONST_DSBSTATUSFLAGS.DSBSTATUS_LOOPING, 0)
        End Function

        Public Sub Play(ByVal flags As CONST_DSBPLAYFLAGS)
            If Not _playing Then _started.Restart()
            _playing = True
            _looping = (flags And CONST_DSBPLAYFLAGS.DSBPLAY_LOOPING) <> 0
        End Sub

        Public Sub [Stop]()
            ' Stop leaves _pos where it was rather than moving it to where play stopped. So in
            ' this stub a later Play runs the whole remaining length again from the old position,
            ' whereas DirectSound resumes at the stopped cursor.
            _playing = False
            _started.Reset()
        End Sub

        Public Sub SetCurrentPosition(ByVal pos As Integer)
            _pos = pos
            If _playing Then _started.Restart()
        End Sub

        Public Sub SetVolume(ByVal vol As Integer)
            _volume = vol
        End Sub

        Public Sub SetPan(ByVal pan As Integer)
            _pan = pan
        End Sub

        Public Sub SetFrequency(ByVal freq As Integer)
            _freq = freq
        End Sub
    End Class

End Namespace
