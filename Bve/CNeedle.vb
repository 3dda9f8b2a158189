''' <summary>
''' A needle image turning about its origin, which is placed at Location. Angle 0 points up and
''' grows clockwise; the value Min gives InitialAngle and Max gives LastAngle. With Omega set the
''' needle follows as a damped spring (natural frequency Omega [rad/s], damping ratio Zeta).
''' A radius scales the image so that the length from the origin to the image's top is Radius.
''' </summary>
Public Class CNeedle
    Inherits CPanelControl

    Private m_omega As Single = 0
    Private m_zeta As Single = 1
    Private m_origin As PointF
    Private m_hasOrigin As Boolean = False
    Private m_corner(3) As PointF
    Private m_angle As Single
    Private m_speed As Single
    Private m_started As Boolean = False

    Public Sub New(ByVal pnl As CPanel)
        MyBase.New(pnl)
    End Sub

    Public WriteOnly Property Omega() As Single
        Set(ByVal Value As Single)
            m_omega = Value
        End Set
    End Property

    Public WriteOnly Property Zeta() As Single
        Set(ByVal Value As Single)
            m_zeta = Value
        End Set
    End Property

    ''' <summary>
    ''' The centre of rotation in image pixels; the image centre when not set.
    ''' </summary>
    Public Sub SetOrigin(ByVal p As Point)
        m_origin = New PointF(p.X, p.Y)
        m_hasOrigin = True
    End Sub

    Public Overrides Sub CreateMeshBuilder()
        ' Location gives the rotation centre, so the quad is built around (0, 0) and moved in
        ' SetValue.
        Dim w As Single = m_sizeF.X * m_panel.Scale
        Dim h As Single = m_sizeF.Y * m_panel.Scale
        If Not m_hasOrigin Then m_origin = New PointF(w / 2, h / 2)
        Dim s As Single = 1 / m_panel.Scale
        If m_radius <> 0 AndAlso m_origin.Y <> 0 Then s = m_radius / m_origin.Y / m_panel.Scale
        m_corner(0) = New PointF(-m_origin.X * s, m_origin.Y * s)
        m_corner(1) = New PointF((w - m_origin.X) * s, m_origin.Y * s)
        m_corner(2) = New PointF(-m_origin.X * s, (m_origin.Y - h) * s)
        m_corner(3) = New PointF((w - m_origin.X) * s, (m_origin.Y - h) * s)
        MyBase.CreateMeshBuilder()
        m_started = False
        SetValue()
        AddVisuals()
    End Sub

    Public Overrides Sub SetValue()
        If m_mbDay Is Nothing Then Return
        Dim v As Single = CSng(m_subject(_subIdx))
        v = Math.Max(Math.Min(v, Max), Min)
        Dim target As Single = InitialAngle + (v - Min) / (Max - Min) * (LastAngle - InitialAngle)
        If m_omega = 0 Or Not m_started Then
            m_angle = target
            m_speed = 0
            m_started = True
        Else
            ' Semi-implicit Euler in 1 ms steps over the frame time.
            For i As Integer = 1 To m_panel.Environment.Delta
                m_speed += (m_omega * m_omega * (target - m_angle) - 2 * m_zeta * m_omega * m_speed) * 0.001!
                m_angle += m_speed * 0.001!
            Next
        End If
        Dim c As Single = CSng(Math.Cos(m_angle))
        Dim sn As Single = CSng(Math.Sin(m_angle))
        For i As Integer = 0 To 3
            Dim x As Single = m_pos.X + m_corner(i).X * c + m_corner(i).Y * sn
            Dim y As Single = m_pos.Y - m_corner(i).X * sn + m_corner(i).Y * c
            m_mbDay.SetVertex(i, x, y, m_z)
            m_mbNight.SetVertex(i, x, y, m_z + 0.015625!)
        Next
    End Sub
End Class
