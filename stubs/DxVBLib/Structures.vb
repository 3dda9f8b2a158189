' Stand-in for DirectX 7 for Visual Basic (DxVBLib): keeps state, draws and plays nothing.
' The structures the program uses (VB6 Long = Integer, VB6 Integer = Short).
Namespace DxVBLib

    ''' <summary>
    ''' Field-only value structures bearing the DxVBLib names.
    ''' </summary>
    Public Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    Public Structure D3DVECTOR
        Public x As Single
        Public y As Single
        Public z As Single
    End Structure

    Public Structure D3DRMVECTOR4D
        Public x As Single
        Public y As Single
        Public z As Single
        Public w As Single
    End Structure

    Public Structure D3DCOLORVALUE
        Public r As Single
        Public g As Single
        Public b As Single
        Public a As Single
    End Structure

    Public Structure DDSCAPS2
        Public lCaps As Integer
    End Structure

    Public Structure DDSURFACEDESC2
        Public lFlags As Integer
        Public lBackBufferCount As Integer
        Public ddsCaps As DDSCAPS2
    End Structure

    Public Structure WAVEFORMATEX
        Public nFormatTag As Short
        Public nChannels As Short
        Public lSamplesPerSec As Integer
        Public lAvgBytesPerSec As Integer
        Public nBlockAlign As Short
        Public nBitsPerSample As Short
    End Structure

    Public Structure DSBUFFERDESC
        Public lFlags As Integer
    End Structure

    ''' <summary>
    ''' Only the six axes are kept, whereas DirectInput's DIJOYSTATE also carries sliders, POV hats
    ''' and buttons.
    ''' </summary>
    Public Structure DIJOYSTATE
        Public x As Integer
        Public y As Integer
        Public z As Integer
        Public rx As Integer
        Public ry As Integer
        Public rz As Integer
    End Structure

End Namespace
