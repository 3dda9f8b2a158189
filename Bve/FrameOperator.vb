' Keeps a list of mesh builders attached as visuals to one retained-mode frame so they can be
' detached together. Add skips Nothing and both records and attaches a mesh, and Dispose detaches
' each recorded mesh and empties the list.
Option Strict On

Imports DxVBLib.Direct3DRMMeshBuilder3
Imports DxVBLib.Direct3DRMFrame3
Imports DxVBLib.Direct3DRMUserVisual
Imports scfggen

Public Class FrameOperator
    Inherits CollectionBase
    Implements IDisposable

    Private frame3 As DxVBLib.Direct3DRMFrame3

    Public Sub Add(ByVal mb As DxVBLib.Direct3DRMMeshBuilder3)
        If Not (mb Is Nothing) Then
            MyBase.List.Add(mb)
            frame3.AddVisual(CType(mb, DxVBLib.Direct3DRMVisual))
        End If
    End Sub

    Public Sub New(ByVal newFrame As DxVBLib.Direct3DRMFrame3)
        frame3 = newFrame
    End Sub
    Public ReadOnly Property Frame() As DxVBLib.Direct3DRMFrame3
        Get
            Return frame3
        End Get
    End Property

    Public Sub Dispose() Implements System.IDisposable.Dispose
        For Each item As Object In MyBase.List
            Try
                ' Failures are ignored so the remaining meshes are still detached and the list is
                ' still cleared.
                frame3.DeleteVisual(CType(item, DxVBLib.Direct3DRMVisual))
            Catch ex As System.Exception
            End Try
        Next
        MyBase.List.Clear()
    End Sub
End Class
