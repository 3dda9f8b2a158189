' Keeps the driver's power, brake, reverser and single-lever positions, raising an event with the
' step change whenever power or brake moves, plus a separate set of command values read through
' ComPower, ComBrake and ComReverser. The commands are filled either from the driver's positions
' by DirectCom or from a CAtsAgent.ATS_HANDLES value by SetAtsNotch; both pass through the same
' brake and low-notch rules. Setting MaxBrake derives the emergency step and a step at 70 percent
' of the maximum.
Option Explicit On 

Public Class CMascon


    Public Event ReverserChanged()
    Public Event PowerChanged(ByVal def As Integer)
    Public Event BrakeChanged(ByVal def As Integer)
    Private _power As Integer
    Private _brake As Integer
    Private _powerCom As Integer
    Private _brakeCom As Integer
    Private _powerSub As Integer
    Private _brakeSub As Integer
    Private _reverser As Integer
    Private _reverserCom As Integer
    Private _single As Integer
    Private _type As EType
    Private _pMax As Integer
    Private _bMax As Integer
    Private _67 As Integer
    Private _atsCancel As Integer
    Private _revN As Integer
    Private _emg As Integer

    Public Sub Initialize(ByVal rev As Integer, ByVal brake As Integer)
        _reverser = rev
        _reverserCom = rev
        _power = 0
        _powerCom = 0
        _powerSub = 0
        _brake = brake
        _brakeCom = brake
        _brakeSub = 0
        ' The single lever holds brake as a negative value and power as a positive one, so a
        ' starting brake of 8 gives -8.
        _single = -brake
    End Sub

    Public Sub Initialize()
        Initialize(0, 0)
    End Sub

    Public Property SingleLever() As Integer
        Get
            Return _single
        End Get
        Set(ByVal Value As Integer)
            If _single <> Value Then
                _single = Value

                ' Routes through Power and Brake so their events fire: -3 gives power 0 and brake
                ' 3.
                Power = Math.Max(_single, 0)
                Brake = Math.Max(-_single, 0)
            End If
        End Set
    End Property

    Public Property Power() As Integer
        Get
            Return _power
        End Get
        Set(ByVal Value As Integer)
            ' The change is stored even when it is zero, so PowerSub reads 0 after a set to the
            ' same value.
            _powerSub = Value - _power
            If _powerSub <> 0 Then
                _power = Value
                RaiseEvent PowerChanged(_powerSub)
            End If
        End Set
    End Property

    Public Property Brake() As Integer
        Get
            Return _brake
        End Get
        Set(ByVal Value As Integer)
            _brakeSub = Value - _brake
            If _brakeSub <> 0 Then
                _brake = Value
                RaiseEvent BrakeChanged(_brakeSub)
            End If
        End Set
    End Property

    Public Property Reverser() As Integer
        Get
            Return _reverser
        End Get
        Set(ByVal Value As Integer)
            If Value = _reverser Then Exit Property
            _reverser = Value
            RaiseEvent ReverserChanged()
        End Set
    End Property

    Public ReadOnly Property PowerSub() As Integer
        Get
            Return _powerSub
        End Get
    End Property

    Public ReadOnly Property BrakeSub() As Integer
        Get
            Return _brakeSub
        End Get
    End Property

    Public Enum EType
        Doubl
        Singl
    End Enum

    Public Property Type() As EType
        Get
            Return _type
        End Get
        Set(ByVal Value As EType)
            ' Fields are reset directly, bypassing the setters, so no change events are raised.
            _type = Value
            _single = 0
            _power = 0
            _brake = 0
        End Set
    End Property

    Public Property MaxPower() As Integer
        Get
            Return _pMax
        End Get
        Set(ByVal Value As Integer)
            _pMax = Value
        End Set
    End Property

    Public Property MaxBrake() As Integer
        Get
            Return _bMax
        End Get
        Set(ByVal Value As Integer)
            _bMax = Value
            ' With MaxBrake 8 the emergency step is 9 and Brake67 is CInt(5.6) = 6.
            _emg = _bMax + 1
            _67 = CInt(_bMax * 0.7!)
        End Set
    End Property

    Public Sub ChangePower(ByVal add As Integer)
        Power = Math.Min(Math.Max(_power + add, 0), _pMax)
    End Sub

    Public Sub ChangeBrake(ByVal add As Integer)
        ' The upper limit is the emergency step, one past MaxBrake.
        Brake = Math.Min(Math.Max(_brake + add, 0), _bMax + 1)
    End Sub

    Public Sub ChangeSingle(ByVal add As Integer)
        ' The range runs from the emergency brake as a negative value up to full power.
        SingleLever = Math.Min(Math.Max(_single + add, -_bMax - 1), _pMax)
    End Sub

    Public Property Brake67() As Integer
        Get
            Return _67
        End Get
        Set(ByVal Value As Integer)
            _67 = Value
        End Set
    End Property

    Public Property AtsCancel() As Integer
        Get
            Return _atsCancel
        End Get
        Set(ByVal Value As Integer)
            _atsCancel = Value
        End Set
    End Property

    Public Sub SetAtsNotch(ByVal Value As CAtsAgent.ATS_HANDLES)
        setComs(Value.Power, Value.Brake, Value.Reverser)
    End Sub

    Public Sub DirectCom()
        setComs(_power, _brake, _reverser)
    End Sub

    Private Sub setComs(ByVal p As Integer, ByVal b As Integer, ByVal r As Integer)
        _reverserCom = r
        _brakeCom = b
        ' Any brake command forces the power command to zero.
        If _brakeCom > 0 Then
            _powerCom = 0
        Else
            ' Power between 1 and Reversable - 1 never lowers the command: with Reversable 3 and a
            ' command of 2, p = 1 keeps 2, while p = 0 or p of 3 or more is taken as given.
            If p < _revN And p > 0 Then _powerCom = Math.Max(p, _powerCom) Else _powerCom = p
        End If
    End Sub

    Public ReadOnly Property ComBrake() As Integer
        Get
            Return _brakeCom
        End Get
    End Property

    Public ReadOnly Property ComPower() As Integer
        Get
            Return _powerCom
        End Get
    End Property

    Public ReadOnly Property ComReverser() As Integer
        Get
            Return _reverserCom
        End Get
    End Property

    Public Property Reversable() As Integer
        Get
            Return _revN
        End Get
        Set(ByVal Value As Integer)
            _revN = Value
        End Set
    End Property

    Public ReadOnly Property EmgBrake() As Integer
        Get
            Return _emg
        End Get
    End Property
End Class
