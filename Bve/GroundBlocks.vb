' Builds a scene subtree under a reference frame: a base frame holding a ground frame and up to 16
' track frames, each wrapped in a FrameOperator. A track slot stays Nothing until Visible creates
' its frame. After that, meshes, positions and orientations for that track are set relative to the
' base frame. Dispose releases the ground and each created track.
Option Strict On

Imports DxVBLib.D3DCOLORVALUE
Imports DxVBLib.Direct3DRM3
Imports DxVBLib.Direct3DRMColorModel
Imports DxVBLib.Direct3DRMFrame3
Imports DxVBLib.Direct3DRMMeshBuilder3
Imports DxVBLib.D3DRMVECTOR4D
Imports DxVBLib.D3DVECTOR
Imports scfggen

Public Class GroundBlocks
    Implements IDisposable

    Private tracks() As FrameOperator
    Private frame As DxVBLib.Direct3DRMFrame3
    Private d3drm3 As DxVBLib.Direct3DRM3
    Private groundFrame As FrameOperator
    Private groundMb As DxVBLib.Direct3DRMMeshBuilder3
    Public Sub New(ByVal rm As DxVBLib.Direct3DRM3, ByVal ref As DxVBLib.Direct3DRMFrame3)
        d3drm3 = rm
        frame = rm.CreateFrame(ref)
        groundFrame = New FrameOperator(rm.CreateFrame(frame))
        ' An upper bound of 15 gives slots 0 to 15.
        ReDim tracks(15)
    End Sub
    Public ReadOnly Property Base() As DxVBLib.Direct3DRMFrame3
        Get
            Return frame
        End Get
    End Property
    ''' <summary>
    ''' Calling this again for the same slot replaces its FrameOperator with one on a new frame.
    ''' </summary>
    Public Sub Visible(ByVal index As Integer)
        tracks(index) = New FrameOperator(d3drm3.CreateFrame(frame))
    End Sub
    Public Function IsVisible(ByVal index As Integer) As Boolean
        Return Not (tracks(index) Is Nothing)
    End Function
    Public Sub AddMeshBuilder(ByVal index As Integer, ByVal mb As DxVBLib.Direct3DRMMeshBuilder3)
        ' Any negative index targets the ground. A non-negative index whose slot Visible has not
        ' filled drops the mesh silently.
        If (index < 0) Then
            'グラウンド
            groundFrame.Add(mb)
        ElseIf (tracks(index) Is Nothing) Then
            Return
        Else
            tracks(index).Add(mb)
        End If
    End Sub
    Default Public ReadOnly Property Track(ByVal index As Integer) As FrameOperator
        Get
            Return tracks(index)
        End Get
    End Property
    ''' <summary>
    ''' Visible must be called for this index first, since the slot holds Nothing until then.
    ''' </summary>
    Public Sub SetTrackPosition(ByVal index As Integer, ByVal x As Single, ByVal y As Single, ByVal z As Single)
        tracks(index).Frame.SetPosition(frame, x, y, z)
    End Sub

    Public Sub SetTrackOrientation(ByVal index As Integer, ByVal dx As Single, ByVal dy As Single, ByVal dz As Single, _
                                   ByVal ux As Single, ByVal uy As Single, ByVal uz As Single)
        tracks(index).Frame.SetOrientation(frame, dx, dy, dz, ux, uy, uz)
    End Sub

    Public Sub SetGround(ByVal mb As DxVBLib.Direct3DRMMeshBuilder3, ByVal height As Single, ByVal slope As Single)
        If (mb Is Nothing) Then
            Return
        End If
        With groundFrame
            .Add(mb)
            ' The ground sits height units below the base and is tilted by slope. The direction
            ' (0, -slope, 1) and up vector (0, 1, slope) are perpendicular, so a slope of 0.1
            ' drops the ground 0.1 for each unit forward.
            .Frame.SetPosition(frame, 0, -height, 0)
            .Frame.SetOrientation(frame, 0, -slope, 1, 0, 1, slope)
        End With
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        groundFrame.Dispose()
        For Each fo As FrameOperator In tracks
            If Not (fo Is Nothing) Then
                fo.Dispose()
            End If
        Next
    End Sub
End Class
