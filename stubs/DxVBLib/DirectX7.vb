' Stand-in for DirectX 7 for Visual Basic (DxVBLib): keeps state, draws and plays nothing.
Imports System.Runtime.InteropServices

Namespace DxVBLib

    Public Class DirectX7

        ''' <summary>
        ''' The guid is ignored, and creation never fails in this stub, whereas DirectX 7 fails for
        ''' a guid that names no device.
        ''' </summary>
        Public Function DirectDraw4Create(ByVal guid As String) As DirectDraw4
            Return New DirectDraw4
        End Function

        Public Function Direct3DRMCreate() As Direct3DRM3
            Return New Direct3DRM3
        End Function

        ''' <summary>
        ''' The guid is ignored here as well.
        ''' </summary>
        Public Function DirectSoundCreate(ByVal guid As String) As DirectSound
            Return New DirectSound
        End Function

        Public Function DirectInputCreate() As DirectInput
            Return New DirectInput
        End Function

        Public Function CreateColorRGB(ByVal r As Single, ByVal g As Single, ByVal b As Single) As Integer
            Return CreateColorRGBA(r, g, b, 1)
        End Function

        ' D3DCOLOR: alpha, red, green, blue bytes from the high byte down.
        Public Function CreateColorRGBA(ByVal r As Single, ByVal g As Single, ByVal b As Single, ByVal a As Single) As Integer
            Return (ToByte(a) << 24) Or (ToByte(r) << 16) Or (ToByte(g) << 8) Or ToByte(b)
        End Function

        Private Shared Function ToByte(ByVal v As Single) As Integer
            Return CInt(Math.Round(Math.Min(Math.Max(v, 0.0F), 1.0F) * 255))
        End Function

    End Class

    Public Class DirectX7Class
        Inherits DirectX7
    End Class

    Friend Module DxError
        Public Const E_FAIL As Integer = &H80004005
        Public Const D3DRMERR_FILENOTFOUND As Integer = &H88760313
        Public Const DSERR_BADFORMAT As Integer = &H88780064
        Public Const DIERR_DEVICENOTREG As Integer = &H80040154

        Public Function Fail(ByVal hr As Integer, ByVal what As String) As COMException
            Return New COMException(what, hr)
        End Function
    End Module

End Namespace
