' Base form for Direct3D retained-mode rendering through DirectX 7. Output goes either to
' exclusive fullscreen, using a flipping primary surface with one back buffer, or to a window
' through a clipper. createDirectDraw must run before createDevice. createDevice reads
' m_Fullscreen, and in fullscreen also m_rc and m_bpp, so those are set beforehand; it builds the
' device, the root and camera frames and the viewport, then marks the form initialized. Each frame
' render clears, draws and, in fullscreen, flips, and cleanUp undoes the setup.
Option Strict Off
Option Explicit On 
Public Class CD3dForm
    Inherits System.Windows.Forms.Form

#Region " Declare "

    '// const 
    Protected Enum bitDepthConstants
        BitDepth16 = 16
        BitDepth24 = 24
        BitDepth32 = 32
    End Enum

    Protected Declare Function GetClientRect Lib "user32" Alias "GetClientRect" ( _
            ByVal hWnd As Integer, ByRef lpRect As DxVBLib.RECT) As Integer

    '// direct3d connector 
    Public Shared Dx7 As DxVBLib.DirectX7

    '// direcct3d object 
    Protected m_rm As DxVBLib.Direct3DRM3
    Protected m_rmDevice As DxVBLib.Direct3DRMDevice3
    Protected m_rmViewport As DxVBLib.Direct3DRMViewport2
    Protected m_rootFrame As DxVBLib.Direct3DRMFrame3
    Protected m_cameraFrame As DxVBLib.Direct3DRMFrame3
    Protected m_dd As DxVBLib.DirectDraw4
    Protected m_ddClipper As DxVBLib.DirectDrawClipper

    '// direct draw surface 
    Protected ddsPrimary As DxVBLib.DirectDrawSurface4
    Protected ddsBackBuffer As DxVBLib.DirectDrawSurface4

    ''' <summary>
    ''' Gate checked by render: set at the end of createDevice and cleared by cleanUp.
    ''' </summary>
    Protected bInitialized As Boolean = False
    Protected m_Fullscreen As Boolean
    ''' <summary>
    ''' In fullscreen its Right and Bottom give the display size to set; in windowed mode it is
    ''' overwritten with the client rectangle.
    ''' </summary>
    Protected m_rc As DxVBLib.RECT
    Protected m_bpp As Integer

#End Region

#Region " Constructor "

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

#End Region

#Region " Method "

    Protected Overridable Sub renderFrame()
        m_rmViewport.Render(m_rootFrame)
    End Sub
    Protected Overridable Sub drawText()

    End Sub

    Protected Overridable Function render() As Boolean
        ' Before createDevice, or after cleanUp, nothing is drawn.
        If bInitialized = False Then Return False

        m_rmViewport.Clear(DxVBLib.CONST_D3DRMVIEWPORTCLEARFLAGS.D3DRMCLEAR_TARGET Or _
                        DxVBLib.CONST_D3DRMVIEWPORTCLEARFLAGS.D3DRMCLEAR_ZBUFFER)

        ' Any failure while rendering or flipping is reported as False instead of raising.
        Try
            renderFrame()
            m_rmDevice.Update()

            If m_Fullscreen Then
                ' drawText runs after the 3D update and before the flip, so overridden text lands
                ' on top of the scene in the back buffer; windowed mode never calls it.
                drawText()

                ddsPrimary.Flip(Nothing, DxVBLib.CONST_DDFLIPFLAGS.DDFLIP_WAIT)
            End If

        Catch
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Handing the display back to GDI when the form loses focus lets other windows show while in
    ''' fullscreen.
    ''' </summary>
    Protected Sub CD3dForm_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        flipToGdi()
    End Sub

    Protected Sub flipToGdi()
        If m_Fullscreen Then m_dd.FlipToGDISurface()
    End Sub

    Protected Sub createDirectDraw()
        m_dd = Dx7.DirectDraw4Create(vbNullString)
    End Sub
    Protected Function createDevice(ByVal ipHnadle As IntPtr) As Boolean
        If m_Fullscreen = True Then   'If we are in fullscreen ...

            m_dd.SetCooperativeLevel(ipHnadle.ToInt32, _
                DxVBLib.CONST_DDSCLFLAGS.DDSCL_EXCLUSIVE Or DxVBLib.CONST_DDSCLFLAGS.DDSCL_FULLSCREEN)
            ' Display size comes from m_rc.Right and m_rc.Bottom, at m_bpp bits per pixel.
            m_dd.SetDisplayMode(m_rc.Right, m_rc.Bottom, m_bpp, 0, DxVBLib.CONST_DDSDMFLAGS.DDSDM_DEFAULT)
            Dim ddsd As DxVBLib.DDSURFACEDESC2

            ddsd.lFlags = DxVBLib.CONST_DDSURFACEDESCFLAGS.DDSD_CAPS Or DxVBLib.CONST_DDSURFACEDESCFLAGS.DDSD_BACKBUFFERCOUNT
            ddsd.ddsCaps.lCaps = DxVBLib.CONST_DDSURFACECAPSFLAGS.DDSCAPS_3DDEVICE Or DxVBLib.CONST_DDSURFACECAPSFLAGS.DDSCAPS_COMPLEX _
                            Or DxVBLib.CONST_DDSURFACECAPSFLAGS.DDSCAPS_FLIP Or DxVBLib.CONST_DDSURFACECAPSFLAGS.DDSCAPS_PRIMARYSURFACE
            ' One back buffer gives double buffering: the device draws into ddsBackBuffer, and
            ' render flips it to the front.
            ddsd.lBackBufferCount = 1
            ddsPrimary = m_dd.CreateSurface(ddsd)

            Dim ddSCaps2 As DxVBLib.DDSCAPS2
            ddSCaps2.lCaps = DxVBLib.CONST_DDSURFACECAPSFLAGS.DDSCAPS_3DDEVICE Or DxVBLib.CONST_DDSURFACECAPSFLAGS.DDSCAPS_BACKBUFFER
            ddsBackBuffer = ddsPrimary.GetAttachedSurface(ddSCaps2)
        Else        '' If we are Windows Mode...
            m_dd.SetCooperativeLevel(ipHnadle.ToInt32, DxVBLib.CONST_DDSCLFLAGS.DDSCL_NORMAL)
            ' The clipper bound to the window keeps windowed output inside the window's area.
            m_ddClipper = m_dd.CreateClipper(0)
            m_ddClipper.SetHWnd(ipHnadle.ToInt32)
        End If

        m_rm = Dx7.Direct3DRMCreate

        '' Create the Device...
        If m_Fullscreen Then
            Try
                ' Tries the hardware HAL device first; if that fails, vbNullString lets Direct3DRM
                ' pick a default device.
                m_rmDevice = m_rm.CreateDeviceFromSurface("IID_IDirect3DHALDevice", m_dd, ddsBackBuffer, DxVBLib.CONST_D3DRMCREATEDEVICEFLAGS.D3DRMDEVICE_DEFAULT)
            Catch
                m_rmDevice = m_rm.CreateDeviceFromSurface(vbNullString, m_dd, ddsBackBuffer, DxVBLib.CONST_D3DRMCREATEDEVICEFLAGS.D3DRMDEVICE_DEFAULT)
            End Try
        Else
            ' Fills m_rc with the client size, which the device and viewport then use.
            GetClientRect(ipHnadle.ToInt32, m_rc)
            Try
                m_rmDevice = m_rm.CreateDeviceFromClipper(m_ddClipper, "IID_IDirect3DHALDevice", m_rc.Right, m_rc.Bottom)
            Catch ex As Exception
                m_rmDevice = m_rm.CreateDeviceFromClipper(m_ddClipper, vbNullString, m_rc.Right, m_rc.Bottom)
            End Try
        End If

        '' Set device quality...
        m_rmDevice.SetQuality(DxVBLib.CONST_D3DRMRENDERQUALITY.D3DRMLIGHT_ON Or DxVBLib.CONST_D3DRMRENDERQUALITY.D3DRMFILL_SOLID Or _
            DxVBLib.CONST_D3DRMRENDERQUALITY.D3DRMSHADE_GOURAUD)
        m_rmDevice.SetTextureQuality(DxVBLib.CONST_D3DRMTEXTUREQUALITY.D3DRMTEXTURE_LINEAR)
        m_rmDevice.SetRenderMode(DxVBLib.CONST_D3DRMRENDERMODEFLAGS.D3DRMRENDERMODE_BLENDEDTRANSPARENCY Or _
           DxVBLib.CONST_D3DRMRENDERMODEFLAGS.D3DRMRENDERMODE_SORTEDTRANSPARENCY)

        '' Make the frames and set up the basic Viewport...
        m_rootFrame = m_rm.CreateFrame(Nothing)
        ' The camera frame is a child of the root, so the viewport sees everything under
        ' m_rootFrame that renderFrame draws.
        m_cameraFrame = m_rm.CreateFrame(m_rootFrame)
        m_rmViewport = m_rm.CreateViewport(m_rmDevice, m_cameraFrame, 0, 0, _
                m_rc.Right, m_rc.Bottom)

        bInitialized = True
        Return True
    End Function

    ''' <summary>
    ''' Restores the display mode first, because m_Fullscreen is only reset at the end, then drops
    ''' every DirectX reference.
    ''' </summary>
    Protected Function cleanUp()
        '' be NICE and restore the original display mode...
        If m_Fullscreen Then m_dd.RestoreDisplayMode()
        bInitialized = False
        ddsBackBuffer = Nothing
        ddsPrimary = Nothing
        m_rmViewport = Nothing
        m_cameraFrame = Nothing
        m_rootFrame = Nothing
        m_rmDevice = Nothing
        m_ddClipper = Nothing
        m_rm = Nothing
        m_dd = Nothing
        m_Fullscreen = False
    End Function

#End Region

End Class
