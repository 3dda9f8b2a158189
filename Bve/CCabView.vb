' Keeps a zoomable, pannable view window inside a bounded area. Direction signs set through
' ShiftX, ShiftY and Zoom steer a target shift in Move. Move clamps that target to m_limit and the
' zoom range, then eases the shown shift toward it on each call. Left, Right, Bottom and Top then
' expose the visible rectangle. SetAspect sets the half-extents that Move uses for pan speed and
' clamping, and the environment's Delta paces every step.
Option Explicit On 
Imports Microsoft.VisualBasic

Public Class CCabView

#Region " Declare "

    '// struct

    Protected Structure SD3dRect
        Dim Left As Single
        Dim Right As Single
        Dim Bottom As Single
        Dim Top As Single
    End Structure

    '// member 
    Protected m_limit As SD3dRect
    ''' <summary>
    ''' Rest position restored by ReturnHome; z is the zoom factor, and the constructor sets it to
    ''' 1.
    ''' </summary>
    Protected m_shiftHome As DxVBLib.D3DVECTOR
    ''' <summary>
    ''' Shift actually shown; Move eases it toward targetShift, so it trails behind input.
    ''' </summary>
    Protected m_shift As DxVBLib.D3DVECTOR
    ''' <summary>
    ''' Shift that input asks for, already clamped to m_limit and the zoom range.
    ''' </summary>
    Protected targetShift As DxVBLib.D3DVECTOR
    Protected _envi As CEnvironment
    ''' <summary>
    ''' Lowest zoom allowed; the Z setter and Move both clamp to it.
    ''' </summary>
    Protected zoomOutLimit As Single = 1.0F

    '// property 
    Protected m_rc As SD3dRect

    Public ReadOnly Property VisibleBorder() As PointF
        Get
            Return visiblePlane
        End Get
    End Property

    Public Property Z() As Single
        Get
            Return m_shift.z
        End Get
        Set(ByVal Value As Single)
            ' Sets the shown zoom directly within [zoomOutLimit, 5.2083335], so the next Move
            ' eases it back toward targetShift.z.
            m_shift.z = Math.Max(Math.Min(Value, 5.2083335F), zoomOutLimit)
        End Set
    End Property

    Protected visiblePlane As PointF
    ''' <summary>
    ''' The longer axis gets a half-extent of 0.5 and the other is scaled by the ratio: Value 2
    ''' gives X 0.5 and Y 0.25, and Value 0.5 gives X 0.25 and Y 0.5.
    ''' </summary>
    Public Sub SetAspect(ByVal Value As Single)
        If Value >= 1.0F Then
            visiblePlane.X = 0.5F
            visiblePlane.Y = 0.5F / Value
        Else

            visiblePlane.X = 0.5F * Value
            visiblePlane.Y = 0.5F
        End If
    End Sub

    Protected _sign As DxVBLib.D3DVECTOR

    ''' <summary>
    ''' Move reads these signs on each step; 0 stops that axis, and a larger magnitude moves faster
    ''' because the sign multiplies the rate.
    ''' </summary>
    Public WriteOnly Property ShiftX() As Integer
        Set(ByVal Value As Integer)
            _sign.x = Value
        End Set
    End Property
    Public WriteOnly Property ShiftY() As Integer
        Set(ByVal Value As Integer)
            _sign.y = Value
        End Set
    End Property
    Public WriteOnly Property Zoom() As Integer
        Set(ByVal Value As Integer)
            _sign.z = Value
        End Set
    End Property

    ''' <summary>
    ''' Rate per unit of Delta, shared by panning and zooming in Move.
    ''' </summary>
    Protected GAIN = 0.0016F

#End Region

#Region " Method "

    Public Overridable Sub ReturnHome()
        ' Snaps the shown shift home, then ReturnHomeSmoothly sets the target and clears input, so
        ' Move has nothing left to ease.
        m_shift = m_shiftHome
        ReturnHomeSmoothly()
    End Sub
    Public Overridable Sub ReturnHomeSmoothly()
        ' Only the target moves here, so Move glides the view back over several calls.
        targetShift = m_shiftHome
        StopAll()
    End Sub
    Public Overridable Sub StopAll()
        _sign.x = 0.0F
        _sign.y = 0.0F
        _sign.z = 0.0F
    End Sub

    Public Overridable Sub Move()
        Dim _move As Single
        Dim tempZ As Single = targetShift.z

        ' Zoom grows exponentially with time: with sign 1 and Delta 100 the factor is exp(0.16),
        ' about 1.17, before clamping.
        If _sign.z <> 0 Then

            targetShift.z = CType(Math.Max( _
                Math.Min(targetShift.z * Math.Exp(_sign.z * GAIN * _envi.Delta), 5.2083335F), zoomOutLimit), Single)

            ' Target x and y shrink by the ratio z grew by (about 0.85 in that example), so
            ' zooming in draws the target toward the origin.
            Dim zoomRatio As Single = tempZ / targetShift.z
            targetShift.x *= zoomRatio
            targetShift.y *= zoomRatio

        End If

        ' Pan speed scales with the half-extent of each axis.
        targetShift.x += _sign.x * GAIN * visiblePlane.X * _envi.Delta
        targetShift.y += _sign.y * GAIN * visiblePlane.Y * _envi.Delta

        '// X軸
        _move = visiblePlane.X / targetShift.z

        ' _move is the visible half-width at the target zoom, e.g. 0.5 at z 1 or 0.25 at z 2; the
        ' target centre is kept that far inside m_limit, with the lower edge checked first.
        If targetShift.x < m_limit.Left + _move Then
            targetShift.x = m_limit.Left + _move
        ElseIf targetShift.x > m_limit.Right - _move Then
            targetShift.x = m_limit.Right - _move
        End If

        '// Y軸
        _move = visiblePlane.Y / targetShift.z

        ' Same clamp on y, using the vertical half-extent.
        If targetShift.y < m_limit.Bottom + _move Then
            targetShift.y = m_limit.Bottom + _move
        ElseIf targetShift.y > m_limit.Top - _move Then
            targetShift.y = m_limit.Top - _move
        End If

        ' Each call divides the gap to the target by exp(Delta/100): with Delta 100 about 37% of
        ' the gap remains, and split frames multiply to the same total.
        Dim t As Single = CType(Math.Exp(_envi.Delta / 100), Single)

        m_shift.x = targetShift.x + (m_shift.x - targetShift.x) / t
        m_shift.y = targetShift.y + (m_shift.y - targetShift.y) / t
        m_shift.z = targetShift.z + (m_shift.z - targetShift.z) / t

        ' The reported rectangle spans 0.5/z on both axes around the shown shift, e.g. z 2 gives x
        ' ± 0.25 and y ± 0.25.
        _move = 0.5F / m_shift.z
        m_rc.Left = m_shift.x - _move
        m_rc.Right = m_shift.x + _move
        m_rc.Bottom = m_shift.y - _move
        m_rc.Top = m_shift.y + _move
    End Sub

    Public ReadOnly Property Left() As Single
        Get
            Return m_rc.Left
        End Get
    End Property
    Public ReadOnly Property Right() As Single
        Get
            Return m_rc.Right
        End Get
    End Property
    Public ReadOnly Property Bottom() As Single
        Get
            Return m_rc.Bottom
        End Get
    End Property
    Public ReadOnly Property Top() As Single
        Get
            Return m_rc.Top
        End Get
    End Property

#End Region

#Region " Constructor "

    Public Sub New(ByVal envi As CEnvironment)
        MyBase.New()
        _envi = envi
        ' Home zoom is 1 with x and y at 0; ReturnHome then starts the view there, and in a
        ' derived class its override runs here.
        m_shiftHome.z = 1.0F
        ReturnHome()
    End Sub

#End Region

End Class
