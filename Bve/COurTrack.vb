''' <summary>
''' The own track per 25 m block (curve, cant, slope, switch angle) and the car body's pose on it.
''' Poses are given in the frame changeBlock draws in: the current block starts at the origin with
''' heading 0, and every block runs straight along its chord. The body is the rotation centre
''' `distance` behind the train's location; its bogies stand BOGIERATIO·distance before and behind.
''' </summary>
Public Class COurTrack
    Private Const BLOCKLEN As Single = 25
    ' Bogie spacing over car length (Spec.CartDist = CarLen·0.7, _dyn.l = CarLen·0.35).
    Private Const BOGIERATIO As Single = 0.7F

    Private _vehicleState As CVehicleState
    Private _radInv() As Single
    Private _cant() As Single     'm, + = left rail higher (right curve)
    Private _slope() As Single
    Private _swAngle() As Single
    Private _compass() As Single  'heading at each block start
    Private _height As Single
    Private _distance As Single

    Public Sub New(ByVal vehicleState As CVehicleState)
        _vehicleState = vehicleState
        Clear()
    End Sub

#Region "Route data"
    Public Sub Clear()
        _radInv = New Single() {}
        _cant = New Single() {}
        _slope = New Single() {}
        _swAngle = New Single() {}
        _compass = New Single() {}
    End Sub

    Public Sub SetPitch(ByVal block As Integer, ByVal permille As Single)
        setFrom(_slope, block, permille / 1000)
    End Sub

    Public Sub SetCurve(ByVal block As Integer, ByVal radius As Single, ByVal cant As Single)
        If radius = 0 Then
            setFrom(_radInv, block, 0)
            setFrom(_cant, block, 0)
        Else
            setFrom(_radInv, block, 1 / radius)
            ' Cant raises the outer rail.
            setFrom(_cant, block, Math.Sign(radius) * cant / 1000)
        End If
    End Sub

    Public Sub SetTurn(ByVal block As Integer, ByVal ratio As Single)
        If block >= _swAngle.Length Then ReDim Preserve _swAngle(block)
        _swAngle(block) = CSng(Math.Atan(ratio))
    End Sub

    ' Sets the value from this block on (blocks come in route order); blocks skipped keep the
    ' value before them.
    Private Shared Sub setFrom(ByRef a() As Single, ByVal block As Integer, ByVal value As Single)
        Dim n As Integer = a.Length
        If block >= n Then
            ReDim Preserve a(block)
            For i As Integer = n To block - 1
                a(i) = If(n > 0, a(n - 1), 0)
            Next
        End If
        a(block) = value
    End Sub

    Private Shared Function getAt(ByVal a() As Single, ByVal block As Integer) As Single
        If block < 0 OrElse a.Length = 0 Then Return 0
        Return a(Math.Min(block, a.Length - 1))
    End Function
#End Region

#Region "Per block"
    Public Sub Initialize()
        ' Headings of the block starts, summed once the route is read.
        Dim n As Integer = Math.Max(_radInv.Length, _swAngle.Length)
        ReDim _compass(n)
        Dim j As Integer
        For j = 0 To n - 1
            _compass(j + 1) = _compass(j) + GetSwAngle(j) + GetAngle(j)
        Next
    End Sub

    Public Function GetSwAngle(ByVal block As Integer) As Single
        If block < 0 OrElse block >= _swAngle.Length Then Return 0
        Return _swAngle(block)
    End Function

    Public Function GetRadInv(ByVal block As Integer) As Single
        Return getAt(_radInv, block)
    End Function

    Public Function GetSlope(ByVal block As Integer) As Single
        Return getAt(_slope, block)
    End Function

    ' Turn of the block's curve (rad).
    Public Function GetAngle(ByVal block As Integer) As Single
        Return BLOCKLEN * GetRadInv(block)
    End Function

    Private Function getCant(ByVal block As Integer) As Single
        Return getAt(_cant, block)
    End Function
#End Region

#Region "Car body"
    Public Sub SetRotationCenter(ByVal height As Single, ByVal distance As Single)
        _height = height
        _distance = distance
    End Sub

    ' Heading of the current block's frame from the route start.
    Public ReadOnly Property Compass() As Single
        Get
            Dim b As Integer = _vehicleState.Block
            If b <= 0 Then Return 0
            Dim n As Integer = _compass.Length - 1
            If b <= n Then Return _compass(b)
            Return _compass(n) + (b - n) * GetAngle(n)
        End Get
    End Property

    Public ReadOnly Property Yaw() As Single
        Get
            Dim p As DxVBLib.D3DVECTOR = pointAt(center - bogie)
            Dim q As DxVBLib.D3DVECTOR = pointAt(center + bogie)
            ' The body lies along the line from its rear to its front bogie.
            Return CSng(Math.Atan2(q.x - p.x, q.z - p.z))
        End Get
    End Property

    Public ReadOnly Property Body() As DxVBLib.D3DVECTOR
        Get
            Dim p As DxVBLib.D3DVECTOR = pointAt(center - bogie)
            Dim q As DxVBLib.D3DVECTOR = pointAt(center + bogie)
            p.x = (p.x + q.x) / 2
            p.y = (p.y + q.y) / 2 + _height
            p.z = (p.z + q.z) / 2
            Return p
        End Get
    End Property

    Public ReadOnly Property FrontBogie() As DxVBLib.D3DVECTOR
        Get
            Dim p As DxVBLib.D3DVECTOR = pointAt(center + bogie)
            p.y += _height
            Return p
        End Get
    End Property

    Public ReadOnly Property RearBogie() As DxVBLib.D3DVECTOR
        Get
            Dim p As DxVBLib.D3DVECTOR = pointAt(center - bogie)
            p.y += _height
            Return p
        End Get
    End Property

    ' Lateral (x, + = right) and vertical (y) acceleration of the body from the track's turn and
    ' pitch, in m/s². The turn uses the true curves (the drawn chords would bunch it at the joints).
    Public ReadOnly Property AccelBody() As DxVBLib.D3DVECTOR
        Get
            Dim s As Double = center
            Dim a As DxVBLib.D3DVECTOR
            a.x = CSng(speed2() * turn(s - bogie, s + bogie) / (2 * bogie))
            a.y = CSng(speed2() * (GetSlope(blockOf(s + bogie)) - GetSlope(blockOf(s - bogie))) / (2 * bogie))
            Return a
        End Get
    End Property

    ' Angular acceleration of the body's heading (rad/s²).
    Public ReadOnly Property YawAcc() As Single
        Get
            Return CSng(speed2() * (GetRadInv(blockOf(center + bogie)) - GetRadInv(blockOf(center - bogie))) / (2 * bogie))
        End Get
    End Property

    ' Cant at each bogie (m).
    Public ReadOnly Property CantFront() As Single
        Get
            Return getCant(blockOf(center + bogie))
        End Get
    End Property

    Public ReadOnly Property CantRear() As Single
        Get
            Return getCant(blockOf(center - bogie))
        End Get
    End Property

    Public ReadOnly Property RadInvFront() As Single
        Get
            Return GetRadInv(blockOf(center + bogie))
        End Get
    End Property

    Private ReadOnly Property center() As Double
        Get
            Return _vehicleState.Location - _distance
        End Get
    End Property

    Private ReadOnly Property bogie() As Double
        Get
            Return BOGIERATIO * _distance
        End Get
    End Property

    Private Function speed2() As Double
        Return (_vehicleState.Velocity / 3.6) ^ 2
    End Function

    Private Shared Function blockOf(ByVal s As Double) As Integer
        Return CInt(Math.Floor(s / BLOCKLEN))
    End Function

    ' Turn of the true track from s1 to s2 (curves and switch angles).
    Private Function turn(ByVal s1 As Double, ByVal s2 As Double) As Double
        Dim b1 As Integer = blockOf(s1)
        Dim b2 As Integer = blockOf(s2)
        Dim t As Double = (s2 - b2 * BLOCKLEN) * GetRadInv(b2) - (s1 - b1 * BLOCKLEN) * GetRadInv(b1)
        Dim j As Integer
        For j = b1 To b2 - 1
            t += GetAngle(j) + GetSwAngle(j + 1)
        Next
        Return t
    End Function

    ' Chord of block j drawn at heading c.
    Private Function chord(ByVal j As Integer, ByVal c As Double) As DxVBLib.D3DVECTOR
        Dim ri As Single = GetRadInv(j)
        Dim l As Double = BLOCKLEN
        If ri <> 0 Then l = 2 * Math.Sin(BLOCKLEN / 2 * ri) / ri
        Dim v As DxVBLib.D3DVECTOR
        v.x = CSng(l * Math.Sin(c))
        v.y = GetSlope(j) * BLOCKLEN
        v.z = CSng(l * Math.Cos(c))
        Return v
    End Function

    ' Point on the drawn track at distance s, in the current block's frame.
    Private Function pointAt(ByVal s As Double) As DxVBLib.D3DVECTOR
        Dim b0 As Integer = _vehicleState.Block
        Dim b As Integer = blockOf(s)
        Dim p As DxVBLib.D3DVECTOR
        Dim v As DxVBLib.D3DVECTOR
        Dim h As Double = 0     'heading entering block j
        Dim j As Integer
        For j = b0 To b - 1
            h += GetSwAngle(j)
            v = chord(j, h + GetAngle(j) / 2)
            p.x += v.x : p.y += v.y : p.z += v.z
            h += GetAngle(j)
        Next
        For j = b0 - 1 To b Step -1
            v = chord(j, h - GetAngle(j) / 2)
            p.x -= v.x : p.y -= v.y : p.z -= v.z
            h -= GetAngle(j) + GetSwAngle(j)
        Next
        h += GetSwAngle(b) + GetAngle(b) / 2
        v = chord(b, h)
        Dim r As Double = (s - b * BLOCKLEN) / BLOCKLEN
        p.x += CSng(r * v.x) : p.y += CSng(r * v.y) : p.z += CSng(r * v.z)
        Return p
    End Function
#End Region

End Class
