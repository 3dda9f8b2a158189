''' <summary>
''' Models a train's doors with one CDoor per car, along with the open and close sounds and the door
''' lamps. Cars must be set first, because it allocates the door and lamp arrays that every other
''' member walks. Open, Close and ReOpen only schedule changes on each door. Run is called
''' repeatedly with the simulation clock: it lets each door finish a close that has come due,
''' recounts the open doors, copies their state to the lamps and raises Closed when the last one
''' shuts.
''' </summary>
Public Class CDoors : Implements IDisposable
    Public Event Opened()
    Public Event Closed()
    Private _door As CDoor()
    Private _wavClose, _wavOpen As CDsWave
    Private _envi As CEnvironment
    Private _closing As Boolean
    ''' <summary>
    ''' SimTime until which the close sound may start; zero means it is not yet fixed for this
    ''' close, and Open and ReOpen reset it.
    ''' </summary>
    Private _timeClose As Integer
    Private _count As Integer
    Private _doorLamp As Boolean()
    Private _cars As Integer

    Public ReadOnly Property DoorLamp() As Boolean()
        Get
            Return _doorLamp
        End Get
    End Property

    Public Sub New(ByVal envi As CEnvironment)
        _envi = envi
    End Sub

    ''' <summary>
    ''' Forces every door and lamp to the given state without sounds or events; False also marks the
    ''' set as closing, which Open requires before it acts.
    ''' </summary>
    Public Sub Initialize(ByVal value As Boolean)
        Dim i As Integer
        For i = 0 To _door.Length - 1
            _door(i).IsOpened = value
            _doorLamp(i) = value
        Next i
        ' CInt(True) is -1 and CInt(False) is 0. Run and Open only test zero against non-zero,
        ' and the next Run replaces it with a real count.
        _count = CInt(value)
        _closing = Not value
    End Sub

    Public WriteOnly Property CloseSound() As CDsWave
        Set(ByVal Value As CDsWave)
            _wavClose = Value
        End Set
    End Property

    Public WriteOnly Property OpenSound() As CDsWave
        Set(ByVal Value As CDsWave)
            _wavOpen = Value
        End Set
    End Property

    Public ReadOnly Property IsClosing() As Boolean
        Get
            Return _closing
        End Get
    End Property

    Public Property Cars() As Integer
        Get
            Return _cars
        End Get
        Set(ByVal Value As Integer)
            _cars = Value
            ' Resizing discards the previous doors and their timing, so CloseDelay must be set
            ' again afterwards.
            ReDim _door(_cars - 1)
            ReDim _doorLamp(_cars - 1)
            Dim i As Integer
            For i = 0 To _cars - 1
                _door(i) = New CDoor(_envi)
            Next
        End Set
    End Property

    Public ReadOnly Property NumOfOpen() As Integer
        Get
            Return _count
        End Get
    End Property

    Public Sub Run()
        ' Taken before the recount so Closed fires only on the step where the count drops from
        ' non-zero to zero.
        Dim wasOpen As Boolean = (_count <> 0)
        Dim i As Integer
        Dim door As CDoor
        _count = 0
        For i = 0 To _door.Length - 1
            door = _door(i)
            door.Run()
            If door.IsOpened Then _count += 1
            _doorLamp(i) = door.IsOpened
            door = Nothing
        Next
        If _count = 0 And wasOpen = True Then
            RaiseEvent Closed()
        End If
    End Sub

    Public Sub Close()
        Dim door As CDoor
        _closing = True
        For Each door In _door
            door.Close()
        Next
        ' The sound window is fixed once per close from the first door's delay: SimTime 10000 with
        ' CloseRes 3000 gives 13000.
        If _timeClose = 0 Then
            _timeClose = _envi.SimTime + _door(0).CloseRes
        End If
        ' Each call before that time stops the open sound and plays the close sound again.
        If _envi.SimTime < _timeClose Then
            If _wavOpen IsNot Nothing Then
                _wavOpen.StopA()
            End If
            If _wavClose IsNot Nothing Then
                _wavClose.PlayNew()
            End If
        End If
    End Sub

    Public Sub ReOpen()
        ' Only doors not yet shut by Run are reopened; doors already closed stay closed, and
        ' _closing stays True.
        If Not _closing Then Return
        Dim door As CDoor
        For Each door In _door
            If door.IsOpened Then door.Open()
        Next
        ' Inside the close-sound window the timer is cleared so the next Close fixes a new one,
        ' and the sounds swap back.
        If _envi.SimTime < _timeClose Then
            _timeClose = 0
            If _wavClose IsNot Nothing Then
                _wavClose.StopA()
            End If
            If _wavOpen IsNot Nothing Then
                _wavOpen.PlayNew()
            End If
        End If
    End Sub

    Public Sub Open()
        ' Acts only after Close or Initialize(False); a new instance starts with _closing False
        ' and ignores this call.
        If Not _closing Then Return
        _closing = False
        Dim door As CDoor
        Dim i, wasOpen As Integer
        For Each door In _door
            door.Open()
        Next
        _timeClose = 0
        For i = 0 To _doorLamp.Length - 1
            _doorLamp(i) = True
        Next
        wasOpen = _count
        ' Every door counts as open at once, without waiting for Run, and Opened fires only if
        ' none were counted before.
        _count = _door.Length
        If wasOpen = 0 Then
            RaiseEvent Opened()
        End If
        If _wavClose IsNot Nothing Then
            _wavClose.StopA()
        End If
        If _wavOpen IsNot Nothing Then
            _wavOpen.PlayNew()
        End If
    End Sub

    Public Sub GetsonPassenger(ByVal time As Integer, ByVal crowd As Integer)
        Dim door As CDoor
        For Each door In _door
            door.AddTime(time, crowd)
        Next
    End Sub

    Public WriteOnly Property CloseDelay() As Integer
        Set(ByVal Value As Integer)
            Dim door As CDoor
            For Each door In _door
                ' Rnd() lies in [0, 1), so each door's delay varies by up to ±5%: Value 3000 gives
                ' 2850 to 3150, rounded to Integer.
                door.CloseRes = Value * (1.0F + (0.1F * (Rnd() - 0.5F)))
            Next
        End Set
    End Property

    Public ReadOnly Property Doors() As CDoor()
        Get
            Return _door
        End Get
    End Property

    Public Function IsGettingon() As Boolean
        Dim door As CDoor
        For Each door In _door
            If door.IsGettingon Then Return True
        Next
        Return False
    End Function

    Public Sub Dispose() Implements System.IDisposable.Dispose
        _door = Nothing
        _wavClose = Nothing
        _wavOpen = Nothing
    End Sub
End Class


''' <summary>
''' One door. _closing means a close is scheduled for _timeClose and takes
''' effect in Run.
''' </summary>
Public Class CDoor
    Private _res As Integer
    Private _envi As CEnvironment
    Private _timeClose As Integer
    ''' <summary>
    ''' SimTime until which passengers are still boarding; zero when none are.
    ''' </summary>
    Private _timeGeton As Integer
    Private _closing, _opened As Boolean
    Private _crowd As Integer
    Public Sub New(ByVal envi As CEnvironment)
        _envi = envi
    End Sub

    Public Property IsOpened() As Boolean
        Get
            Return _opened
        End Get
        Set(ByVal Value As Boolean)
            ' Setting the state directly clears boarding and crowd; False also marks the door as
            ' closing, so Run keeps it shut.
            _opened = Value
            _closing = Not _opened
            _timeGeton = 0
            _crowd = 0
        End Set
    End Property

    Public Function IsGettingon() As Boolean
        Return _envi.SimTime < _timeGeton
    End Function

    Public Sub Close()
        If Not _opened Then Return
        Dim ps As Single
        Dim delay As Integer = 0
        ' Chance of a long delay, an arctangent curve in crowd centred on 211 where it is 0.5;
        ' crowd 0 gives about -0.04, so never. Half is added while boarding, so crowd 211 still
        ' boarding always delays.
        ps = (1.13F * System.Math.Atan(0.077F * (_crowd - 211)) / Math.PI + 0.5F) + IIf(_envi.SimTime < _timeGeton, 0.5F, 0)
        If Rnd() < ps Then
            delay += 15000.0F + Int(Rnd() * 15000.0F)
        End If
        ' Chance of a short extra delay: never below crowd 150, always at 250 and above.
        ps = 0.01F * _crowd - 1.5F
        If Rnd() < ps Then
            delay += 1500 + Int(Rnd() * 1500)
        End If
        ' Added delay is 0, 1500 to 2999, 15000 to 29999, or both of the last two summed.
        _timeClose = _envi.SimTime + _res + delay
        _closing = True
    End Sub

    Public Sub Open()
        _closing = False
        _opened = True
    End Sub

    Public Sub AddTime(ByVal time As Integer, ByVal crowd As Integer)
        ' Boarding time is scaled by 0.8 to 1.2, so time 10000 ends 8000 to 12000 after now.
        _timeGeton = _envi.SimTime + time * (1.0F + 0.4F * (Rnd() - 0.5F))
        _crowd = crowd
    End Sub

    Public Sub Run()
        If _opened And _closing And _envi.SimTime >= _timeClose Then
            _opened = False
            _crowd = 0
        End If
    End Sub

    Public Property CloseRes() As Integer
        Get
            Return _res
        End Get
        Set(ByVal Value As Integer)
            _res = Value
        End Set
    End Property

End Class
