''' <summary>
''' CHistory is a ring buffer of notch values, one slot per frame, with a Relay flag attached.
''' CLineBreaker records the master controller's power and brake commands into two such buffers on
''' every Run. It reads the delayed notches to open or close each relay, derives the circuit from
''' the relays and raises Change with the previous circuit when it differs. SetDelayC must run
''' before Initialize, because Clear allocates the array that Initialize fills.
''' </summary>
Public Class CHistory

    Public Relay As Boolean

    Private _his() As Integer
    Private _delayC As Integer '履歴次数
    Private _delayB As Integer
    Private _index As Integer

    ''' <summary>
    ''' After History this slot is the oldest entry, written _delayC frames earlier. With _delayC
    ''' set to 1 it is the latest notch.
    ''' </summary>
    Public Function GetNotchC() As Integer '現在のノッチ段数を返す
        Return _his(_index)
    End Function

    Public Function GetNotchB() As Integer 'ブレーキ力を計算するためのノッチ段数を返す
        ' Reads the slot written _delayB frames ago; with _delayC 10, _delayB 3 and _index 4
        ' it reads slot 1. limitC keeps _delayB within _delayC, so the index stays in range.
        Return _his((_index + _delayC - _delayB) Mod _delayC)
    End Function

    ''' <summary>
    ''' A frames value of 0 records nothing. With frames of _delayC or more, every slot ends up
    ''' holding notch.
    ''' </summary>
    Public Sub History(ByVal notch As Integer, ByVal frames As Integer)
        For i As Integer = 1 To frames
            _his(_index) = notch
            _index = (_index + 1) Mod _delayC
        Next
    End Sub

    ''' <summary>
    ''' Clear discards all history. Initialize refills the new array and resets _index to 0.
    ''' </summary>
    Public Sub SetDelayC(ByVal value As Integer)
        _delayC = Math.Max(value, 1)
        limitC()
        Clear()
    End Sub

    ''' <summary>
    ''' limitC clamps against the current _delayC, so SetDelayC must come first. While _delayC is
    ''' still 0, _delayB would also become 0.
    ''' </summary>
    Public Sub SetDelayB(ByVal value As Integer)
        _delayB = Math.Max(value, 1)
        limitC()
    End Sub
    Private Sub limitC()
        _delayB = Math.Min(_delayB, _delayC)
    End Sub

    ''' <summary>
    ''' Zeroes the history, so delayed reads return 0 until new notches reach them. With _delayB at
    ''' 3 and one frame per Run, a nonzero notch shows up on the third Run.
    ''' </summary>
    Public Sub Clear()
        _his = New Integer(_delayC - 1) {}
    End Sub

    Public Sub Initialize(ByVal notch As Integer)
        For i As Integer = 0 To _delayC - 1
            _his(i) = notch
        Next
        _index = 0
        Relay = False
    End Sub
End Class
Public Class CLineBreaker


    Public Event Change(ByVal bef As ECircuit)

    Private _p, _b As New CHistory
    Private _mascon As CMascon
    Private _brkType As Integer
    Public Enum ECircuit
        Brake = -1
        Open = 0
        Power = 1
    End Enum

    Private _circuit As ECircuit
    Private _revLim As Single
    Private _speed As Single 'メッシュ
    Public Property ReviveLimit() As Single
        Get
            Return _revLim
        End Get
        Set(ByVal Value As Single)
            ' Clamped to at least 0.2. The brake relay drops below this speed and closes again
            ' only at 5 or more above it, so with 0.2 it closes at 5.2.
            _revLim = CSng(Math.Max(Value, 0.2))
        End Set
    End Property
    Public Sub SetSpeed(ByVal Value As Single)
        _speed = Value
    End Sub
    Public ReadOnly Property Circuit() As ECircuit
        Get
            Return _circuit
        End Get
    End Property
    ''' <summary>
    ''' Both properties have no declared type, so they return Object.
    ''' </summary>
    Public ReadOnly Property GetPower()
        Get
            Return _p.GetNotchC
        End Get
    End Property
    Public ReadOnly Property GetBrake()
        Get
            Return _b.GetNotchC
        End Get
    End Property
    Public Property BrakeType() As Integer
        Get
            Return _brkType
        End Get
        Set(ByVal Value As Integer)
            _brkType = Value
        End Set
    End Property
    Public ReadOnly Property PowerHis() As CHistory
        Get
            Return _p
        End Get
    End Property
    Public ReadOnly Property BrakeHis() As CHistory
        Get
            Return _b
        End Get
    End Property

    Public Sub Initialize()
        _p.Initialize(_mascon.ComPower)
        _b.Initialize(_mascon.ComBrake)
    End Sub

    Public Sub Run(ByVal frames As Integer)

        _p.History(_mascon.ComPower, frames)
        _b.History(_mascon.ComBrake, frames)

        Dim dc As ECircuit = _circuit
        Dim pn As Integer = _p.GetNotchB
        Dim bn As Integer

        Dim emgFlag As Boolean

        bn = _b.GetNotchB
        ' Emergency means the delayed brake notch equals EmgBrake or the reverser is at 0. Either
        ' one blocks both relays.
        If bn = _mascon.EmgBrake Or _mascon.Reverser = 0 Then
            emgFlag = True
        End If
        If _p.Relay Then
            ' Dropping the relay also clears the history, so it closes again only after a nonzero
            ' command has aged _delayB frames.
            If pn = 0 Or emgFlag Then
                _p.Relay = False
                _p.Clear()
            End If
        Else
            If (Not emgFlag) AndAlso pn <> 0 Then _p.Relay = True
        End If

        If _b.Relay Then
            ' The power relay is decided first, so a closed power relay forces the brake relay
            ' open in the same Run.
            If bn = 0 Or _p.Relay Or emgFlag Or Math.Abs(_speed) < _revLim Then
                _b.Relay = False
                _b.Clear()
            End If
        Else
            If (Not emgFlag) And (Not _p.Relay) And Math.Abs(_speed) >= _revLim + 5 Then
                Dim minNotch As Integer
                ' With brake type 2, notch 1 is not enough to close the brake relay.
                If _brkType = 2 Then minNotch = 1 Else minNotch = 0
                If bn > minNotch Then _b.Relay = True
            End If
        End If

        ' Power takes priority over Brake, and Open results when neither relay is closed.
        If _p.Relay Then
            _circuit = ECircuit.Power
        ElseIf _b.Relay Then
            _circuit = ECircuit.Brake
        Else
            _circuit = ECircuit.Open
        End If
        If _circuit <> dc Then
            RaiseEvent Change(dc)
        End If
    End Sub


    ''' <summary>
    ''' Initialize and Run read the controller passed in here.
    ''' </summary>
    Public Sub New(ByVal mascon As CMascon)
        MyBase.New()

        _mascon = mascon

    End Sub

End Class
