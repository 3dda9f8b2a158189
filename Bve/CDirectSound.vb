''' <summary>
''' Holds the DirectSound device and the wave format that sound buffers are created with, built from
''' the DirectX7 object given to the constructor. Init must succeed before the device is read, since
''' it creates the device, ties it to the window handle and fills a default PCM format. SetFormat
''' can then replace that format. CDsWave reads both through its shared McDsLib field.
''' </summary>
Public Class CDirectSound

    Private ds As DxVBLib.DirectSound
    Private wf As DxVBLib.WAVEFORMATEX
    Private dx As DxVBLib.DirectX7

    Public ReadOnly Property DirectSound() As DxVBLib.DirectSound
        Get
            Return ds
        End Get
    End Property

    Public ReadOnly Property WaveFormat() As DxVBLib.WAVEFORMATEX
        Get
            Return wf
        End Get
    End Property

    Public ReadOnly Property DirectX7() As DxVBLib.DirectX7
        Get
            Return dx
        End Get
    End Property

    Public Function Init(ByVal handle As IntPtr, Optional ByVal scl As DxVBLib.CONST_DSSCLFLAGS = DxVBLib.CONST_DSSCLFLAGS.DSSCL_NORMAL) As Boolean
        Try
            ds = dx.DirectSoundCreate(Nothing)
            ds.SetCooperativeLevel(handle.ToInt32, scl)
            wf.nFormatTag = 1
            wf.nChannels = 2
            wf.lSamplesPerSec = 22050
            wf.nBitsPerSample = 8
            ' Block align is bytes per sample frame: 2 channels × 8 bits / 8 = 2, so the average
            ' rate is 22050 × 2 = 44100 bytes per second.
            wf.nBlockAlign = (wf.nChannels * wf.nBitsPerSample) / 8
            wf.lAvgBytesPerSec = wf.lSamplesPerSec * wf.nBlockAlign
            Init = True
        Catch
            CleanUp()
            Init = False
        End Try
    End Function

    Public Sub CleanUp()
        ds = Nothing
    End Sub

    Public Sub SetFormat(ByVal nHerz As Integer, ByVal nBits As Integer, ByVal nChannels As Integer)
        wf.nFormatTag = 1
        If nChannels < 1 Then nChannels = 1
        If nChannels > 2 Then nChannels = 2
        wf.nChannels = nChannels
        If nHerz < 8000 Then nHerz = 8000
        If nHerz > 44100 Then nHerz = 44100
        wf.lSamplesPerSec = nHerz
        If nBits < 8 Then nBits = 8
        If nBits > 16 Then nBits = 16
        wf.nBitsPerSample = nBits
        ' Int truncates the bits to whole bytes, so 12 bits counts as 1 byte; 44100 Hz, 16 bits
        ' and 2 channels give 4 and 176400.
        wf.nBlockAlign = wf.nChannels * Int(wf.nBitsPerSample / 8)
        wf.lAvgBytesPerSec = wf.lSamplesPerSec * wf.nBlockAlign
    End Sub

    Public Sub New(ByVal dx7 As DxVBLib.DirectX7)
        dx = dx7
    End Sub

End Class
