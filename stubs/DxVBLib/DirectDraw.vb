' Stand-in for DirectX 7 for Visual Basic (DxVBLib): keeps state, draws and plays nothing.
Namespace DxVBLib

    Public Class DirectDraw4
        Private _hwnd As Integer
        Private _level As CONST_DDSCLFLAGS
        Private _width, _height, _bpp As Integer

        Public Sub SetCooperativeLevel(ByVal hwnd As Integer, ByVal flags As CONST_DDSCLFLAGS)
            _hwnd = hwnd
            _level = flags
        End Sub

        Public Sub SetDisplayMode(ByVal w As Integer, ByVal h As Integer, ByVal bpp As Integer, ByVal refreshRate As Integer, ByVal mode As CONST_DDSDMFLAGS)
            _width = w
            _height = h
            _bpp = bpp
            ' Exclusive full screen gives the window the whole screen of the new mode.
            If (_level And CONST_DDSCLFLAGS.DDSCL_FULLSCREEN) <> 0 Then System.Windows.Forms.Control.FromHandle(New IntPtr(_hwnd)).Bounds = New System.Drawing.Rectangle(0, 0, w, h)
        End Sub

        Public Sub RestoreDisplayMode()
            _width = 0
            _height = 0
            _bpp = 0
        End Sub

        Public Function CreateSurface(ByRef desc As DDSURFACEDESC2) As DirectDrawSurface4
            Dim s As New DirectDrawSurface4(desc)
            If desc.lBackBufferCount > 0 Then
                Dim back As DDSURFACEDESC2
                back.ddsCaps.lCaps = CONST_DDSURFACECAPSFLAGS.DDSCAPS_BACKBUFFER Or CONST_DDSURFACECAPSFLAGS.DDSCAPS_3DDEVICE
                s.Attached = New DirectDrawSurface4(back)
            End If
            Return s
        End Function

        Public Function CreateClipper(ByVal flags As Integer) As DirectDrawClipper
            Return New DirectDrawClipper
        End Function

        Public Sub FlipToGDISurface()
        End Sub
    End Class

    Public Class DirectDrawClipper
        Friend _hwnd As Integer

        Public Sub SetHWnd(ByVal hwnd As Integer)
            _hwnd = hwnd
            ' The window's size, set just before, reaches the X server before anyone asks it.
            Dim x11 As Type = Type.GetType("System.Windows.Forms.XplatUIX11, System.Windows.Forms")
            Dim display As Object = If(x11 Is Nothing, Nothing, x11.GetField("DisplayHandle", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing))
            If display IsNot Nothing Then XSync(CType(display, IntPtr), False)
        End Sub

        <Runtime.InteropServices.DllImport("libX11.so.6")>
        Private Shared Function XSync(ByVal display As IntPtr, ByVal discard As Boolean) As Integer
        End Function
    End Class

    Public Class DirectDrawSurface4
        Private _desc As DDSURFACEDESC2
        Private _foreColor As Integer
        Friend Attached As DirectDrawSurface4

        Friend Sub New(ByVal desc As DDSURFACEDESC2)
            _desc = desc
        End Sub

        Public Sub Flip(ByVal target As DirectDrawSurface4, ByVal flags As CONST_DDFLIPFLAGS)
        End Sub

        ''' <summary>
        ''' The requested caps are ignored. The one back surface that CreateSurface attached comes
        ''' back whatever caps are asked for, whereas DirectDraw searches for an attached surface
        ''' whose caps match.
        ''' </summary>
        Public Function GetAttachedSurface(ByRef caps As DDSCAPS2) As DirectDrawSurface4
            If Attached Is Nothing Then Throw Fail(E_FAIL, "No attached surface.")
            Return Attached
        End Function

        Public Sub SetForeColor(ByVal color As Integer)
            _foreColor = color
        End Sub

        ''' <summary>
        ''' In this stub the text is neither drawn nor measured, and the colour from SetForeColor is
        ''' only kept.
        ''' </summary>
        Public Sub DrawText(ByVal x As Integer, ByVal y As Integer, ByVal text As String, ByVal b As Boolean)
        End Sub
    End Class

End Namespace
