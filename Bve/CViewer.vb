''' <summary>
''' Extends the cab view with a free-moving viewpoint: position, yaw and pitch, plus a velocity
''' driven by acceleration signs. Move first runs the base pan and zoom easing. It then integrates
''' acceleration into velocity, and velocity into position and angles, scaled by Delta. Forward
''' motion is not stored here but passed to the vehicle state through AddDistance, so
''' SetVehicleState must be called before Move.
''' </summary>
Public Class CViewer
    Inherits CCabView

#Region " Declare "

    Const ACCELARATION = 0.00980665F
    Const YAWRATE = 0.001F

    Private _acc As Point
    Private _accZ As Integer
    Private _angle As PointF
    Private _pos As PointF
    Private _rot As Point
    Private _velocity As DxVBLib.D3DVECTOR
    Private _drag As Boolean
    Private _vehicle As CVehicleState
    '// property 
    Public Sub SetVehicleState(ByVal value As CVehicleState)
        _vehicle = value
    End Sub
    Public Property Drag() As Boolean
        Get
            Return _drag
        End Get
        Set(ByVal Value As Boolean)
            _drag = Value
        End Set
    End Property
    Public WriteOnly Property AccelerateX() As Integer
        Set(ByVal Value As Integer)
            ' A changed sign zeroes that axis's velocity, so a reversal starts from rest instead
            ' of slowing down first.
            If _acc.X <> Value Then
                _velocity.x = 0
            End If
            _acc.X = Value
        End Set
    End Property
    Public WriteOnly Property AccelerateY() As Integer
        Set(ByVal Value As Integer)
            If _acc.Y <> Value Then
                _velocity.y = 0
            End If
            _acc.Y = Value
        End Set
    End Property
    Public WriteOnly Property AccelerateZ() As Integer
        Set(ByVal Value As Integer)
            If _accZ <> Value Then
                _velocity.z = 0
            End If
            _accZ = Value
        End Set
    End Property
    Public WriteOnly Property RotateX() As Integer
        Set(ByVal Value As Integer)
            _rot.X = Value
        End Set
    End Property
    Public WriteOnly Property RotateY() As Integer
        Set(ByVal Value As Integer)
            _rot.Y = Value
        End Set
    End Property

#End Region

#Region " Method "

    Public Overrides Sub Move()
        MyBase.Move()

        ' Each step adds sign × ACCELARATION × Delta: sign 1 and Delta 100 add about 0.98.
        _velocity.x += _acc.X * ACCELARATION * _envi.Delta
        _velocity.y += _acc.Y * ACCELARATION * _envi.Delta
        ' Only the forward speed is clamped, to ±100.
        _velocity.z = Math.Min( _
                Math.Max(_velocity.z + _accZ * ACCELARATION * _envi.Delta, -100), 100)
        ' Position moves by velocity × YAWRATE × Delta, e.g. velocity 0.98 and Delta 100 move
        ' about 0.098.
        _pos.X += _velocity.x * YAWRATE * _envi.Delta
        _pos.Y += _velocity.y * YAWRATE * _envi.Delta
        _vehicle.AddDistance(_velocity.z * YAWRATE * _envi.Delta)

        ' Rotation slows as zoom grows (half rate at z 2); pitch is clamped to ±π/2, while yaw is
        ' unbounded.
        _angle.X = CType(Math.Min(Math.Max( _
                _angle.X + _rot.X * YAWRATE * _envi.Delta / m_shift.z, -Math.PI / 2), Math.PI / 2), Single)
        _angle.Y += _rot.Y * YAWRATE * _envi.Delta / m_shift.z
    End Sub

    Public Overrides Sub ReturnHome()
        _pos.X = 0.0F
        _pos.Y = 0.0F
        _angle.X = 0.0F
        _angle.Y = 0.0F
        ' Base ReturnHome calls the overridable StopAll, so this class's velocities and
        ' accelerations are cleared as well.
        MyBase.ReturnHome()
    End Sub
    Public Overrides Sub StopAll()
        _acc.X = 0
        _acc.Y = 0
        _accZ = 0
        _velocity.x = 0.0F
        _velocity.y = 0.0F
        _velocity.z = 0.0F
        MyBase.StopAll()
    End Sub

    Public Property X() As Single
        Get
            Return _pos.X
        End Get
        Set(ByVal Value As Single)
            _pos.X = Value
        End Set
    End Property
    Public Property Y() As Single
        Get
            Return _pos.Y
        End Get
        Set(ByVal Value As Single)
            _pos.Y = Value
        End Set
    End Property
    Public Property Yaw() As Single
        Get
            Return _angle.Y
        End Get
        Set(ByVal Value As Single)
            _angle.Y = Value
        End Set
    End Property
    Public Property Pitch() As Single
        Get
            Return _angle.X
        End Get
        Set(ByVal Value As Single)
            ' Same ±π/2 clamp that Move applies.
            _angle.X = CType(Math.Min(Math.Max(Value, -Math.PI / 2), Math.PI / 2), Single)
        End Set
    End Property

#End Region

#Region " Constructor "

    Public Sub New(ByVal envi As CEnvironment)
        MyBase.New(envi)
    End Sub

#End Region

End Class
