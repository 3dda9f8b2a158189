' Stand-in for DirectX 7 for Visual Basic (DxVBLib): keeps state, draws nothing.
' Frames keep their children, visuals, lights and transform; mesh builders keep vertices,
' normals, faces, colours, texture coordinates and textures.
Imports System.IO

Namespace DxVBLib

    Public Class Direct3DRM3
        Private _searchPath As String = ""

        Public Function CreateFrame(ByVal parent As Direct3DRMFrame3) As Direct3DRMFrame3
            Dim f As New Direct3DRMFrame3
            If parent IsNot Nothing Then parent.AddChild(f)
            Return f
        End Function

        Public Function CreateMeshBuilder() As Direct3DRMMeshBuilder3
            Return New Direct3DRMMeshBuilder3
        End Function

        Public Function CreateLightRGB(ByVal type As CONST_D3DRMLIGHTTYPE, ByVal r As Single, ByVal g As Single, ByVal b As Single) As Direct3DRMLight
            Return New Direct3DRMLight(type, r, g, b)
        End Function

        Public Function CreateMaterial(ByVal power As Single) As Direct3DRMMaterial2
            Return New Direct3DRMMaterial2(power)
        End Function

        Public Function LoadTexture(ByVal filename As String) As Direct3DRMTexture3
            ' In this stub the file name is checked as given, relative to the working directory,
            ' and the path kept by SetSearchPath is never consulted. Retained Mode looks files up
            ' along that search path.
            If Not File.Exists(filename) Then Throw Fail(D3DRMERR_FILENOTFOUND, "File not found: " & filename)
            Return New Direct3DRMTexture3(filename)
        End Function

        Public Sub SetSearchPath(ByVal path As String)
            _searchPath = path
        End Sub

        Public Function CreateDeviceFromSurface(ByVal guid As String, ByVal dd As DirectDraw4, ByVal back As DirectDrawSurface4, ByVal flags As CONST_D3DRMCREATEDEVICEFLAGS) As Direct3DRMDevice3
            Return New Direct3DRMDevice3
        End Function

        Public Function CreateDeviceFromClipper(ByVal clipper As DirectDrawClipper, ByVal guid As String, ByVal width As Integer, ByVal height As Integer) As Direct3DRMDevice3
            ' Only devices made from a clipper carry a window handle, and CreateViewport passes
            ' that handle on. So only their viewports' Clear paints anything; a device made from a
            ' surface keeps 0 and clears nothing.
            Return New Direct3DRMDevice3 With {.Window = clipper._hwnd}
        End Function

        Public Function CreateViewport(ByVal dev As Direct3DRMDevice3, ByVal camera As Direct3DRMFrame3, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer) As Direct3DRMViewport2
            Return New Direct3DRMViewport2(camera, x, y, w, h) With {.Window = dev.Window}
        End Function
    End Class

    Public Class Direct3DRMDevice3
        Friend Window As Integer
        Private _quality As CONST_D3DRMRENDERQUALITY
        Private _textureQuality As CONST_D3DRMTEXTUREQUALITY
        Private _renderMode As CONST_D3DRMRENDERMODEFLAGS

        Public Sub Update()
        End Sub

        Public Sub SetQuality(ByVal q As CONST_D3DRMRENDERQUALITY)
            _quality = q
        End Sub

        Public Sub SetTextureQuality(ByVal q As CONST_D3DRMTEXTUREQUALITY)
            _textureQuality = q
        End Sub

        Public Sub SetRenderMode(ByVal flags As CONST_D3DRMRENDERMODEFLAGS)
            _renderMode = flags
        End Sub
    End Class

    Public Class Direct3DRMViewport2
        Friend Window As Integer
        Private _camera As Direct3DRMFrame3
        Private _x, _y, _w, _h As Integer
        Private _back As Single = 100
        Private _left As Single = -0.5F, _right As Single = 0.5F, _bottom As Single = -0.5F, _top As Single = 0.5F
        Private _projection As CONST_D3DRMPROJECTIONTYPE

        Friend Sub New(ByVal camera As Direct3DRMFrame3, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer)
            _camera = camera
            _x = x
            _y = y
            _w = w
            _h = h
        End Sub

        Public Sub Render(ByVal f As Direct3DRMFrame3)
        End Sub

        ' A window's target is cleared to black, so what is drawn over it each frame stays readable.
        Public Sub Clear(ByVal flags As CONST_D3DRMVIEWPORTCLEARFLAGS)
            ' Retained Mode fills only the viewport rectangle with the scene background. This stub
            ' blackens the whole window instead and ignores x, y, w and h.
            If Window = 0 Or (flags And CONST_D3DRMVIEWPORTCLEARFLAGS.D3DRMCLEAR_TARGET) = 0 Then Exit Sub
            Using g As System.Drawing.Graphics = System.Windows.Forms.Control.FromHandle(New IntPtr(Window)).CreateGraphics()
                g.Clear(System.Drawing.Color.Black)
            End Using
        End Sub

        Public Sub SetBack(ByVal back As Single)
            _back = back
        End Sub

        Public Sub SetPlane(ByVal left As Single, ByVal right As Single, ByVal bottom As Single, ByVal top As Single)
            _left = left
            _right = right
            _bottom = bottom
            _top = top
        End Sub

        Public Sub SetProjection(ByVal type As CONST_D3DRMPROJECTIONTYPE)
            _projection = type
        End Sub
    End Class

    Public Class Direct3DRMVisual
    End Class

    Public Class Direct3DRMUserVisual
        Inherits Direct3DRMVisual
    End Class

    Public Class Direct3DRMColorModel
    End Class

    Public Class Direct3DRMLight
        Private _type As CONST_D3DRMLIGHTTYPE
        Private _r, _g, _b As Single

        Friend Sub New(ByVal type As CONST_D3DRMLIGHTTYPE, ByVal r As Single, ByVal g As Single, ByVal b As Single)
            _type = type
            _r = r
            _g = g
            _b = b
        End Sub

        Public Sub SetColorRGB(ByVal r As Single, ByVal g As Single, ByVal b As Single)
            _r = r
            _g = g
            _b = b
        End Sub
    End Class

    Public Class Direct3DRMMaterial2
        Private _power As Single
        Private _er, _eg, _eb As Single

        Friend Sub New(ByVal power As Single)
            _power = power
        End Sub

        Public Sub SetEmissive(ByVal r As Single, ByVal g As Single, ByVal b As Single)
            _er = r
            _eg = g
            _eb = b
        End Sub
    End Class

    Public Class Direct3DRMTexture3
        Private _filename As String
        Private _decalTransparency As CONST_DBOOLFLAGS
        Private _transparentColor As Integer

        Friend Sub New(ByVal filename As String)
            _filename = filename
        End Sub

        Public Sub SetDecalTransparency(ByVal enable As CONST_DBOOLFLAGS)
            _decalTransparency = enable
        End Sub

        Public Sub SetDecalTransparentColor(ByVal color As Integer)
            _transparentColor = color
        End Sub
    End Class

End Namespace
