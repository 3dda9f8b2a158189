''' <summary>
''' Simulates the motion of a car body resting on two bogies through four CAirSus units, advancing
''' in fixed steps of AFRAME. On each step, the bogie positions and rolls set by the caller are
''' differenced against the previous step to get their velocities. The units then receive their top
''' and bottom ends, and the body's lateral, vertical, rx, ry and rz accelerations are formed and
''' integrated. Results come back as relative displacements at the four corners and as a front
''' lateral force. Mass and inertia parameters must be set before stepping, because the equations
''' divide by them.
''' </summary>
Public Class CDynamics
    Private Const GRAVITY As Single = 9.80665F
    ''' <summary>
    ''' Spring, damping and geometry parameters set through the properties below; _Jx, _Jy and _Jz
    ''' are derived from them by SetJ.
    ''' </summary>
    Private _N, _K1, _C1, _K2, _Kx, _Cx, _cr As Single
    Private _M, _Ix, _Iy, _Iz, _Jx, _Jy, _Jz, _B, _H0, _H3, _H6 As Single
    Private _L, _Gx, _Gy, _Gz, _alphaY, _Get As Single
    Private _Body As SSixth
    Private _BogieF, _BogieR As SThird
    ''' <summary>
    ''' Bogie state from the previous step, used only to difference velocities.
    ''' </summary>
    Private _BogieFOld, _BogieROld As SThird
    Private _ySusFL, _ySusFR, _ySusRL, _ySusRR, _fxSusF As Single
    Private _SusFL As New CAirSus
    Private _SusFR As New CAirSus
    Private _SusRL As New CAirSus
    Private _SusRR As New CAirSus
    ''' <summary>
    ''' Step length of about 1/60, so 60 steps cover about one unit of time.
    ''' </summary>
    Private Const AFRAME As Double = 0.01666667

    ''' <summary>
    ''' Body state per axis: plain names are positions, a trailing _ marks velocity and _2 marks
    ''' acceleration.
    ''' </summary>
    Private Structure SSixth
        Public x, y, z As Single 'x , y : "X方向", "Y方向"
        Public rx, ry, rz As Single 'r : "Θ方向"
        Public x_, y_, z_, rx_, ry_, rz_ As Single '速度
        Public x_2, y_2, z_2, rx_2, ry_2, rz_2 As Single '加速度
    End Structure

    Private Structure SThird
        Public x, y As Single 'x , y : "X方向", "Y方向"
        Public x_, y_ As Single '速度
        Public r, r_ As Single 'r : "Θ方向",速度
    End Structure

    ''' <summary>
    ''' Runs lCount fixed steps; zero or a negative count does nothing.
    ''' </summary>
    Public Sub StepFrame(ByVal lCount As Integer)
        Dim i As Integer
        For i = 1 To lCount
            StepAFrame()
        Next
    End Sub

    Public Sub New()
        ' Only the body state is zeroed and every parameter starts at zero; with _M or a moment at
        ' zero, the Single divisions in StepAFrame give infinities or NaN instead of throwing.
        Init()
    End Sub

    '----車体(重心)-----
    '横方向
    Public Property X() As Single
        Get
            Return _Body.x
        End Get
        Set(ByVal Value As Single)
            _Body.x = Value
        End Set
    End Property
    '上下
    Public Property Y() As Single
        Get
            Return _Body.y
        End Get
        Set(ByVal Value As Single)
            _Body.y = Value
        End Set
    End Property
    'ローリング
    Public Property Thx() As Single
        Get
            Return _Body.rx
        End Get
        Set(ByVal Value As Single)
            _Body.rx = Value
        End Set
    End Property
    'ピッチング
    Public Property Thy() As Single
        Get
            Return _Body.ry
        End Get
        Set(ByVal Value As Single)
            _Body.ry = Value
        End Set
    End Property
    'ヨーイング
    Public Property Thz() As Single
        Get
            Return _Body.rz
        End Get
        Set(ByVal Value As Single)
            _Body.rz = Value
        End Set
    End Property
    '台車(軸)----------(前後左右同じ)
    '横方向
    Public Property XFront() As Single
        Get
            Return _BogieF.x
        End Get
        Set(ByVal Value As Single)
            _BogieF.x = Value
        End Set
    End Property
    '上下
    Public Property YFront() As Single
        Get
            Return _BogieF.y
        End Get
        Set(ByVal Value As Single)
            _BogieF.y = Value
        End Set
    End Property
    'ローリング
    Public Property RollFront() As Single
        Get
            Return _BogieF.r
        End Get
        Set(ByVal Value As Single)
            _BogieF.r = Value
        End Set
    End Property
    Public Property XRear() As Single
        Get
            Return _BogieR.x
        End Get
        Set(ByVal Value As Single)
            _BogieR.x = Value
        End Set
    End Property
    Public Property YRear() As Single
        Get
            Return _BogieR.y
        End Get
        Set(ByVal Value As Single)
            _BogieR.y = Value
        End Set
    End Property
    Public Property RollRear() As Single
        Get
            Return _BogieR.r
        End Get
        Set(ByVal Value As Single)
            _BogieR.r = Value
        End Set
    End Property
    '質量
    Public Property m() As Single
        Get
            Return _M
        End Get
        Set(ByVal Value As Single)
            ' Set m before GetOnOff, since that setter multiplies by the mass held at the time.
            _M = Value
            SetJ()
        End Set
    End Property
    '積分
    Private Sub Integral(ByRef f1 As Single, ByVal f2 As Single)
        ' Forward step: a rate of 2 adds about 0.0333 to f1.
        f1 = f1 + f2 * AFRAME
    End Sub
    'サスの入力
    Private Sub SusInput(ByRef u As Single, ByRef ud As Single, ByVal f As Single)
        ' Stores f as the new input and keeps the change from the old input, scaled by AFRAME.
        ud = (f - u) * AFRAME
        u = f
    End Sub

    '慣性モーメント
    '車体ロール
    Public Property Ix() As Single
        Get
            Return _Ix
        End Get
        Set(ByVal Value As Single)
            _Ix = Value
            SetJ()
        End Set
    End Property
    '車体ピッチ
    Public Property Iy() As Single
        Get
            Return _Iy
        End Get
        Set(ByVal Value As Single)
            _Iy = Value
            SetJ()
        End Set
    End Property
    '車体ヨー
    Public Property Iz() As Single
        Get
            Return _Iz
        End Get
        Set(ByVal Value As Single)
            _Iz = Value
            SetJ()
        End Set
    End Property
    '重心から台車軸の距離
    Public Property l() As Single
        Get
            Return _L
        End Get
        Set(ByVal Value As Single)
            ' _L, _B and _H0 enter only the step equations, so these setters do not call SetJ.
            _L = Value
        End Set
    End Property
    'タイヤ間隔距離1/2
    Public Property b() As Single
        Get
            Return _B
        End Get
        Set(ByVal Value As Single)
            _B = Value
        End Set
    End Property
    '重心から旋回中心距離
    Public Property H0() As Single
        Get
            Return _H0
        End Get
        Set(ByVal Value As Single)
            _H0 = Value
        End Set
    End Property
    '重心から車体ロールセンタまでの距離
    Public Property H3() As Single
        Get
            Return _H3
        End Get
        Set(ByVal Value As Single)
            _H3 = Value
            SetJ()
        End Set
    End Property
    '重心から車体ヨーセンタまでの距離
    Public Property H6() As Single
        Get
            Return _H6
        End Get
        Set(ByVal Value As Single)
            _H6 = Value
            SetJ()
        End Set
    End Property
    'サスの本数(1/2*1車輪)
    Public Property n() As Single
        Get
            Return _N
        End Get
        Set(ByVal Value As Single)
            ' The count, vertical spring (Ky) and vertical damping (cy) are copied into all four
            ' units; Kx, cx and cr stay in this class.
            _N = Value
            _SusFL.n = Value
            _SusFR.n = Value
            _SusRL.n = Value
            _SusRR.n = Value
        End Set
    End Property
    'X方向のサス定数
    Public Property Kx() As Single
        Get
            Return _Kx
        End Get
        Set(ByVal Value As Single)
            _Kx = Value
        End Set
    End Property
    'X方向のサス粘性
    Public Property cx() As Single
        Get
            Return _Cx
        End Get
        Set(ByVal Value As Single)
            _Cx = Value
        End Set
    End Property
    'Y方向のサス定数
    Public Property Ky() As Single
        Get
            Return _K1
        End Get
        Set(ByVal Value As Single)
            _K1 = Value
            _SusFL.k = Value
            _SusFR.k = Value
            _SusRL.k = Value
            _SusRR.k = Value
        End Set
    End Property
    'Y方向のサス粘性
    Public Property cy() As Single
        Get
            Return _C1
        End Get
        Set(ByVal Value As Single)
            _C1 = Value
            _SusFL.C = Value
            _SusFR.C = Value
            _SusRL.C = Value
            _SusRR.C = Value
        End Set
    End Property
    'ヨーの減衰
    Public Property cr() As Single
        Get
            Return _cr
        End Get
        Set(ByVal Value As Single)
            _cr = Value
        End Set
    End Property
    '輪重移動サス定数
    Public Property Ky2() As Single
        Get
            Return _K2
        End Get
        Set(ByVal Value As Single)
            _K2 = Value
        End Set
    End Property
    'サス状態初期化
    Public Sub Init()
        ' Bogie states and their previous copies are not reset, so a bogie moved since the last
        ' step makes a jump on the first step: XFront 0.01 from 0 gives a velocity of 0.6.
        _Body.x = 0
        _Body.y = 0
        _Body.rx = 0
        _Body.ry = 0
        _Body.rz = 0
        _Body.x_ = 0
        _Body.y_ = 0
        _Body.rx_ = 0
        _Body.ry_ = 0
        _Body.rz_ = 0
        _Body.x_2 = 0
        _Body.y_2 = 0
        _Body.rx_2 = 0
        _Body.ry_2 = 0
        _Body.rz_2 = 0
        _SusFL.Ys = 0
        _SusFR.Ys = 0
        _SusRL.Ys = 0
        _SusRR.Ys = 0
    End Sub
    'サスの各状態量の計算を行う
    Public Sub StepAFrame()
        '台車(前)の速度
        _BogieF.x_ = (_BogieF.x - _BogieFOld.x) / AFRAME
        ' Backward difference: a bogie that moved 0.001 since the last step gets a velocity of
        ' 0.06.
        _BogieF.y_ = (_BogieF.y - _BogieFOld.y) / AFRAME
        _BogieF.r_ = (_BogieF.r - _BogieFOld.r) / AFRAME
        '台車(後)の速度
        _BogieR.x_ = (_BogieR.x - _BogieROld.x) / AFRAME
        _BogieR.y_ = (_BogieR.y - _BogieROld.y) / AFRAME
        _BogieR.r_ = (_BogieR.r - _BogieROld.r) / AFRAME
        '台車の今の状態を古いのへ
        _BogieFOld.x = _BogieF.x
        _BogieFOld.y = _BogieF.y
        _BogieFOld.r = _BogieF.r
        _BogieROld.x = _BogieR.x
        _BogieROld.y = _BogieR.y
        _BogieROld.r = _BogieR.r
        '上サス上端計算
        _SusFL.Yu = _Body.y - _L * _Body.rx - _B * _Body.rz 'FL
        ' Top ends combine body y with rx scaled by _L (front minus, rear plus) and rz scaled by
        ' _B (left minus, right plus); rx 0.001 with _L 7 lowers both front ends by 0.007.
        _SusFR.Yu = _Body.y - _L * _Body.rx + _B * _Body.rz 'FR
        _SusRL.Yu = _Body.y + _L * _Body.rx - _B * _Body.rz 'RL
        _SusRR.Yu = _Body.y + _L * _Body.rx + _B * _Body.rz 'RR
        '下サス下端計算
        _SusFL.Yl = _BogieF.y - _B * _BogieF.r 'FL 
        ' Bottom ends come from bogie y, offset by its r times _B with the same left and right
        ' signs.
        _SusFR.Yl = _BogieF.y + _B * _BogieF.r 'FR
        _SusRL.Yl = _BogieR.y - _B * _BogieR.r 'RL
        _SusRR.Yl = _BogieR.y + _B * _BogieR.r 'RR

        '上サス上下動
        _SusFL.StepFrame() 'FL
        ' The units step only after both ends are set, and their Ys feeds the body accelerations
        ' formed next, so this must come before those equations.
        _SusFR.StepFrame() 'FR
        _SusRL.StepFrame() 'RL
        _SusRR.StepFrame() 'RR

        '車体の横方向加速度
        _Body.x_2 = (_Kx * (_BogieF.x + _BogieR.x + _H0 * (-_BogieF.r - _BogieR.r) - 2 * _Body.x) _
                    + _Cx * (_BogieF.x_ + _BogieR.x_ + _H0 * (-_BogieF.r_ - _BogieR.r_) - 2 * _Body.x_)) * 2 / _M _
                    + _H6 * _Body.rz _
                    - _Gx
        '上サス上下動より求めた車体の上下加速度
        _Body.y_2 = (_K1 * (_SusFL.Ys + _SusFR.Ys + _SusRL.Ys + _SusRR.Ys - 4 * _Body.y) _
                    + 2 * _K2 * (_BogieF.y + _BogieR.y - 2 * _Body.y) _
                    + _Get) / _M
        '上サス上下動より求めた車体のローリング加速度
        _Body.rx_2 = ((_K1 * (-_SusFL.Ys - _SusFR.Ys + _SusRL.Ys + _SusRR.Ys - 4 * _L * _Body.rx) _
                     + 2 * _K2 * (-_BogieF.y + _BogieR.y - 2 * _L * _Body.rx)) * _L _
                     - _H3 * _M * _Gz _
                     + _B * _Get) / _Jx
        '上サス上下動より求めた車体のピッチング加速度
        _Body.ry_2 = (_Kx * (_BogieF.x - _BogieR.x + _H0 * (-_BogieF.r + _BogieR.r) - 2 * _L * _Body.ry) _
                    + _Cx * (_BogieF.x_ - _BogieR.x_ + _H0 * (-_BogieF.r_ + _BogieR.r_) - 2 * _L * _Body.ry_)) _
                    * 2 * _L / _Jy _
                    - _alphaY

        '上サス上下動より求めた車体のヨーイング加速度
        _Body.rz_2 = ((_K1 * (-_SusFL.Ys + _SusFR.Ys - _SusRL.Ys + _SusRR.Ys - 4 * _B * _Body.rz) _
                     + 2 * _K2 * (_BogieF.r + _BogieR.r - 2 * _B * _Body.rz)) * _B _
                     + _M * _H6 * (_Gx + _Body.x_2 + GRAVITY * _Body.rz) _
                     + _cr * (_BogieF.r_ + _BogieR.r_ - 2 * _Body.rz_) _
                     + _B * _Get) / _Jz

        ' The accelerations above use the body state from before this step, and rz_2 uses the x_2
        ' just formed, so x_2 must be computed first. Velocities are integrated before positions,
        ' so each position moves with this step's velocity.
        Integral(_Body.x_, _Body.x_2)
        Integral(_Body.y_, _Body.y_2)
        Integral(_Body.rx_, _Body.rx_2)
        Integral(_Body.ry_, _Body.ry_2)
        Integral(_Body.rz_, _Body.rz_2)
        Integral(_Body.x, _Body.x_)
        Integral(_Body.y, _Body.y_)
        Integral(_Body.rx, _Body.rx_)
        Integral(_Body.ry, _Body.ry_)
        Integral(_Body.rz, _Body.rz_)

        'サス上下動用試し
        _ySusFL = _Body.y - _BogieF.y - _L * _Body.rx - _B * (_Body.rz - _BogieF.r)
        ' Corner displacements are taken after integration, from the new body state against the
        ' bogie positions set for this step.
        _ySusFR = _Body.y - _BogieF.y - _L * _Body.rx + _B * (_Body.rz - _BogieF.r)
        _ySusRL = _Body.y - _BogieR.y + _L * _Body.rx - _B * (_Body.rz - _BogieR.r)
        _ySusRR = _Body.y - _BogieR.y + _L * _Body.rx + _B * (_Body.rz - _BogieR.r)
        ' Front lateral force: twice the spring term on relative lateral displacement plus the
        ' damping term on relative lateral velocity, using the bogie velocities found at the start
        ' of the step.
        _fxSusF = 2 * (_Kx * (_Body.x + _L * _Body.ry - _BogieF.x + _H0 * _BogieF.r) _
                    + _Cx * (_Body.x_ + _L * _Body.ry_ - _BogieF.x_ + _H0 * _BogieF.r_))
    End Sub
    'サス上下動用
    '車体-台車(前左)の相対変位
    Public ReadOnly Property FrontLeftSus() As Single
        Get
            ' These hold what the last StepAFrame produced and are zero before the first step.
            Return (_ySusFL)
        End Get
    End Property
    Public ReadOnly Property FrontRightSus() As Single
        Get
            Return (_ySusFR)
        End Get
    End Property
    Public ReadOnly Property RearLeftSus() As Single
        Get
            Return (_ySusRL)
        End Get
    End Property
    Public ReadOnly Property RearRightSus() As Single
        Get
            Return (_ySusRR)
        End Get
    End Property


    '車体-台車(前)間の左右方向のサス力
    Public ReadOnly Property FrontLateralSusForce() As Single
        Get
            Return (_fxSusF)
        End Get
    End Property

    '車体、台車が受ける力(G)
    '前後
    Public Property Gx() As Single
        Get
            Return _Gx
        End Get
        Set(ByVal Value As Single)
            ' Subtracted from the lateral acceleration and added inside the rz term.
            _Gx = Value
        End Set
    End Property
    '上下
    Public Property Gy() As Single
        Get
            Return _Gy
        End Get
        Set(ByVal Value As Single)
            _Gy = Value
        End Set
    End Property
    '横
    Public Property Gz() As Single
        Get
            Return _Gz
        End Get
        Set(ByVal Value As Single)
            ' Enters the rx acceleration scaled by _H3 and the mass.
            _Gz = Value
        End Set
    End Property
    'ピッチング時に車輪がレール上を運ぶ力(G)
    Public Property AlphaY() As Single
        Get
            Return _alphaY
        End Get
        Set(ByVal Value As Single)
            ' Subtracted directly from the ry acceleration on each step.
            _alphaY = Value
        End Set
    End Property
    Public Property GetOnOff() As Single
        Get
            ' Stored as a force, value times mass, and read back divided by the current mass: with
            ' _M 30000, setting 0.1 stores 3000, and changing m to 35000 afterwards reads back
            ' about 0.0857.
            Return _Get / _M
        End Get
        Set(ByVal Value As Single)
            _Get = Value * _M
        End Set
    End Property
    '慣性モーメント
    Private Sub SetJ()
        ' Ix, Iy and Iz are squared and multiplied by mass, so they act as lengths: _M 30000, Ix 1
        ' and H3 0.5 give _Jx = 30000 × 1.25 = 37500.
        _Jx = _M * (_Ix ^ 2 + H3 ^ 2) 'ローリング
        ' Only Iy feeds _Jy, so H3 and H6 do not change pitch inertia.
        _Jy = _M * (_Iy ^ 2) 'ピッチング(台車慣性は上下運動に含まれる
        _Jz = _M * (_Iz ^ 2 + _H6 ^ 2) 'ヨーイング
    End Sub

End Class
