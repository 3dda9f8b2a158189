' Stand-in for DirectX 7 for Visual Basic (DxVBLib): keeps state, draws nothing.
' A frame's transform is kept relative to its parent as a row-vector matrix (p' = p * M), so a
' point's world place is p * local * parent's world. A Nothing reference frame means the scene.
Namespace DxVBLib

    ''' <summary>
    ''' Keeps a tree of frames with parent links, visual and light lists and a parent-relative
    ''' matrix, and builds world matrices by multiplying up the parent chain; SetPosition and
    ''' SetOrientation turn values given in a reference frame into parent-relative terms through
    ''' Mat, and the fog setters only store their arguments.
    ''' </summary>
    Public Class Direct3DRMFrame3
        Private _parent As Direct3DRMFrame3
        Private ReadOnly _children As New List(Of Direct3DRMFrame3)
        Private ReadOnly _visuals As New List(Of Direct3DRMVisual)
        Private ReadOnly _lights As New List(Of Direct3DRMLight)
        Private _local As Double(,) = Mat.Identity()
        Private _fogMode As CONST_D3DRMFOGMODE
        Private _fogStart, _fogEnd, _fogDensity As Single
        Private _fogColor As Integer
        Private _fogEnable As CONST_DBOOLFLAGS

        Friend Sub AddChild(ByVal child As Direct3DRMFrame3)
            If child._parent IsNot Nothing Then child._parent._children.Remove(child)
            child._parent = Me
            _children.Add(child)
        End Sub

        Public Sub DeleteChild(ByVal child As Direct3DRMFrame3)
            If _children.Remove(child) Then child._parent = Nothing
        End Sub

        Public Sub AddVisual(ByVal v As Direct3DRMVisual)
            _visuals.Add(v)
        End Sub

        Public Sub DeleteVisual(ByVal v As Direct3DRMVisual)
            _visuals.Remove(v)
        End Sub

        Public Sub AddLight(ByVal light As Direct3DRMLight)
            _lights.Add(light)
        End Sub

        Friend ReadOnly Property Children() As List(Of Direct3DRMFrame3)
            Get
                Return _children
            End Get
        End Property

        Friend ReadOnly Property Visuals() As List(Of Direct3DRMVisual)
            Get
                Return _visuals
            End Get
        End Property

        Friend ReadOnly Property Local() As Double(,)
            Get
                Return _local
            End Get
        End Property

        Friend Function World() As Double(,)
            If _parent Is Nothing Then Return _local
            Return Mat.Mul(_local, _parent.World())
        End Function

        Private Function ParentWorld() As Double(,)
            If _parent Is Nothing Then Return Mat.Identity()
            Return _parent.World()
        End Function

        Private Shared Function WorldOf(ByVal reference As Direct3DRMFrame3) As Double(,)
            If reference Is Nothing Then Return Mat.Identity()
            Return reference.World()
        End Function

        Public Sub SetPosition(ByVal reference As Direct3DRMFrame3, ByVal x As Single, ByVal y As Single, ByVal z As Single)
            Dim p() As Double = Mat.Point(Mat.Point(New Double() {x, y, z}, WorldOf(reference)), Mat.Inverse(ParentWorld()))
            For i As Integer = 0 To 2
                _local(3, i) = p(i)
            Next
        End Sub

        ' The frame's z axis points along d and its y axis along u (made square to d).
        Public Sub SetOrientation(ByVal reference As Direct3DRMFrame3, ByVal dx As Single, ByVal dy As Single, ByVal dz As Single, ByVal ux As Single, ByVal uy As Single, ByVal uz As Single)
            Dim zAxis() As Double = Mat.Normalize(New Double() {dx, dy, dz})
            Dim xAxis() As Double = Mat.Normalize(Mat.Cross(New Double() {ux, uy, uz}, zAxis))
            Dim yAxis() As Double = Mat.Cross(zAxis, xAxis)
            Dim r As Double(,) = Mat.Identity()
            For i As Integer = 0 To 2
                r(0, i) = xAxis(i)
                r(1, i) = yAxis(i)
                r(2, i) = zAxis(i)
            Next
            Dim rw As Double(,) = Mat.Mul(r, Mat.Rotation(WorldOf(reference)))
            Dim rl As Double(,) = Mat.Mul(rw, Mat.Inverse(Mat.Rotation(ParentWorld())))
            For i As Integer = 0 To 2
                For j As Integer = 0 To 2
                    _local(i, j) = rl(i, j)
                Next
            Next
        End Sub

        ' Rotation by theta radians about the axis (ax, ay, az), as D3DX builds it for row vectors.
        Public Sub AddRotation(ByVal combine As CONST_D3DRMCOMBINETYPE, ByVal ax As Single, ByVal ay As Single, ByVal az As Single, ByVal theta As Single)
            ' The combine argument is ignored: the rotation always replaces the whole local
            ' matrix, dropping any position set before, which is what D3DRMCOMBINE_REPLACE does,
            ' whereas DirectX multiplies it before or after the current matrix for
            ' D3DRMCOMBINE_BEFORE and D3DRMCOMBINE_AFTER.
            Dim k() As Double = Mat.Normalize(New Double() {ax, ay, az})
            Dim c As Double = Math.Cos(theta), s As Double = Math.Sin(theta)
            Dim r As Double(,) = Mat.Identity()
            r(0, 0) = c + (1 - c) * k(0) * k(0) : r(0, 1) = (1 - c) * k(0) * k(1) + s * k(2) : r(0, 2) = (1 - c) * k(0) * k(2) - s * k(1)
            r(1, 0) = (1 - c) * k(1) * k(0) - s * k(2) : r(1, 1) = c + (1 - c) * k(1) * k(1) : r(1, 2) = (1 - c) * k(1) * k(2) + s * k(0)
            r(2, 0) = (1 - c) * k(2) * k(0) + s * k(1) : r(2, 1) = (1 - c) * k(2) * k(1) - s * k(0) : r(2, 2) = c + (1 - c) * k(2) * k(2)
            _local = r
        End Sub

        Public Sub SetSceneFogMode(ByVal mode As CONST_D3DRMFOGMODE)
            _fogMode = mode
        End Sub

        Public Sub SetSceneFogParams(ByVal fogStart As Single, ByVal fogEnd As Single, ByVal density As Single)
            _fogStart = fogStart
            _fogEnd = fogEnd
            _fogDensity = density
        End Sub

        Public Sub SetSceneFogColor(ByVal color As Integer)
            _fogColor = color
        End Sub

        Public Sub SetSceneFogEnable(ByVal enable As CONST_DBOOLFLAGS)
            _fogEnable = enable
        End Sub
    End Class

    ' 4x4 affine matrices for row vectors (last column 0, 0, 0, 1).
    Friend Module Mat
        Public Function Identity() As Double(,)
            Dim m(3, 3) As Double
            For i As Integer = 0 To 3
                m(i, i) = 1
            Next
            Return m
        End Function

        Public Function Mul(ByVal a As Double(,), ByVal b As Double(,)) As Double(,)
            Dim m(3, 3) As Double
            For i As Integer = 0 To 3
                For j As Integer = 0 To 3
                    For k As Integer = 0 To 3
                        m(i, j) += a(i, k) * b(k, j)
                    Next
                Next
            Next
            Return m
        End Function

        Public Function Rotation(ByVal a As Double(,)) As Double(,)
            Dim m As Double(,) = CType(a.Clone(), Double(,))
            m(3, 0) = 0 : m(3, 1) = 0 : m(3, 2) = 0
            Return m
        End Function

        Public Function Inverse(ByVal a As Double(,)) As Double(,)
            Dim m As Double(,) = Identity()
            Dim det As Double = a(0, 0) * (a(1, 1) * a(2, 2) - a(1, 2) * a(2, 1)) - a(0, 1) * (a(1, 0) * a(2, 2) - a(1, 2) * a(2, 0)) + a(0, 2) * (a(1, 0) * a(2, 1) - a(1, 1) * a(2, 0))
            For i As Integer = 0 To 2
                For j As Integer = 0 To 2
                    Dim r1 As Integer = (j + 1) Mod 3, r2 As Integer = (j + 2) Mod 3
                    Dim c1 As Integer = (i + 1) Mod 3, c2 As Integer = (i + 2) Mod 3
                    m(i, j) = (a(r1, c1) * a(r2, c2) - a(r1, c2) * a(r2, c1)) / det
                Next
            Next
            For j As Integer = 0 To 2
                m(3, j) = -(a(3, 0) * m(0, j) + a(3, 1) * m(1, j) + a(3, 2) * m(2, j))
            Next
            Return m
        End Function

        Public Function Point(ByVal p() As Double, ByVal m As Double(,)) As Double()
            Dim r(2) As Double
            For j As Integer = 0 To 2
                r(j) = p(0) * m(0, j) + p(1) * m(1, j) + p(2) * m(2, j) + m(3, j)
            Next
            Return r
        End Function

        Public Function Direction(ByVal p() As Double, ByVal m As Double(,)) As Double()
            Dim r(2) As Double
            For j As Integer = 0 To 2
                r(j) = p(0) * m(0, j) + p(1) * m(1, j) + p(2) * m(2, j)
            Next
            Return r
        End Function

        Public Function Cross(ByVal a() As Double, ByVal b() As Double) As Double()
            Return New Double() {a(1) * b(2) - a(2) * b(1), a(2) * b(0) - a(0) * b(2), a(0) * b(1) - a(1) * b(0)}
        End Function

        Public Function Normalize(ByVal a() As Double) As Double()
            Dim l As Double = Math.Sqrt(a(0) * a(0) + a(1) * a(1) + a(2) * a(2))
            If l = 0 Then Return a
            Return New Double() {a(0) / l, a(1) / l, a(2) / l}
        End Function
    End Module

End Namespace
