' Stand-in for DirectX 7 for Visual Basic (DxVBLib): keeps state, draws and plays nothing.
' Only the constants the program uses; values from the DirectX 7 C headers where one exists.
Namespace DxVBLib

    Public Enum CONST_D3DRMLIGHTTYPE
        D3DRMLIGHT_AMBIENT = 0
        D3DRMLIGHT_DIRECTIONAL = 3
    End Enum

    Public Enum CONST_D3DRMFOGMODE
        D3DRMFOG_LINEAR = 0
    End Enum

    Public Enum CONST_D3DRMPROJECTIONTYPE
        D3DRMPROJECT_PERSPECTIVE = 0
        D3DRMPROJECT_ORTHOGRAPHIC = 1
    End Enum

    Public Enum CONST_D3DRMLOADFLAGS
        D3DRMLOAD_FROMFILE = 0
        D3DRMLOAD_FIRST = &H80
    End Enum

    Public Enum CONST_DBOOLFLAGS
        D_FALSE = 0
        D_TRUE = 1
    End Enum

    Public Enum CONST_D3DRMCOMBINETYPE
        D3DRMCOMBINE_REPLACE = 0
    End Enum

    Public Enum CONST_D3DRMGENERATENORMALSFLAGS
        D3DRMGENERATENORMALS_PRECOMPACT = 1
    End Enum

    <Flags()> Public Enum CONST_D3DRMVIEWPORTCLEARFLAGS
        D3DRMCLEAR_TARGET = 1
        D3DRMCLEAR_ZBUFFER = 2
    End Enum

    <Flags()> Public Enum CONST_D3DRMRENDERQUALITY
        D3DRMSHADE_GOURAUD = 1
        D3DRMLIGHT_ON = 8
        D3DRMFILL_SOLID = 128
    End Enum

    Public Enum CONST_D3DRMTEXTUREQUALITY
        D3DRMTEXTURE_LINEAR = 1
    End Enum

    <Flags()> Public Enum CONST_D3DRMRENDERMODEFLAGS
        D3DRMRENDERMODE_BLENDEDTRANSPARENCY = 1
        D3DRMRENDERMODE_SORTEDTRANSPARENCY = 2
    End Enum

    Public Enum CONST_D3DRMCREATEDEVICEFLAGS
        D3DRMDEVICE_DEFAULT = 0
    End Enum

    Public Enum CONST_DDFLIPFLAGS
        DDFLIP_WAIT = 1
    End Enum

    <Flags()> Public Enum CONST_DDSCLFLAGS
        DDSCL_FULLSCREEN = 1
        DDSCL_NORMAL = 8
        DDSCL_EXCLUSIVE = &H10
    End Enum

    Public Enum CONST_DDSDMFLAGS
        DDSDM_DEFAULT = 0
    End Enum

    <Flags()> Public Enum CONST_DDSURFACEDESCFLAGS
        DDSD_CAPS = 1
        DDSD_BACKBUFFERCOUNT = &H20
    End Enum

    <Flags()> Public Enum CONST_DDSURFACECAPSFLAGS
        DDSCAPS_BACKBUFFER = 4
        DDSCAPS_COMPLEX = 8
        DDSCAPS_FLIP = &H10
        DDSCAPS_PRIMARYSURFACE = &H200
        DDSCAPS_3DDEVICE = &H2000
    End Enum

    Public Enum CONST_DSSCLFLAGS
        DSSCL_NORMAL = 1
        DSSCL_PRIORITY = 2
    End Enum

    <Flags()> Public Enum CONST_DSBSTATUSFLAGS
        DSBSTATUS_LOOPING = 4
    End Enum

    <Flags()> Public Enum CONST_DSBPLAYFLAGS
        DSBPLAY_LOOPING = 1
    End Enum

    Public Enum CONST_DICOMMONDATAFORMATS
        DIFORMAT_JOYSTICK = 3
    End Enum

    <Flags()> Public Enum CONST_DISCLFLAGS
        DISCL_NONEXCLUSIVE = 2
        DISCL_BACKGROUND = 8
    End Enum

    Public Enum CONST_DIDEVICETYPE
        DIDEVTYPE_DEVICE = 1
    End Enum

    Public Enum CONST_DIENUMDEVICESFLAGS
        DIEDFL_ALLDEVICES = 0
    End Enum

End Namespace
