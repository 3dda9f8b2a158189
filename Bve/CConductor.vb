''' <summary>
''' Drives door handling at stations. Run is called every frame: it opens the doors once the train
''' stops within the platform limits, rings the departure bell, closes the doors near departure, and
''' sometimes reopens them at random. It picks the right or left CDoors by the sign of the current
''' station's Door value. The doors' events feed back into the timers: Opened arms the bell timer,
''' and Closed clears every timer and sounds the departure buzzer. Each timer field holds the
''' SimTime at which its step fires, and 0 means idle.
''' </summary>
Public Class CConductor

#Region " Declare "

    Private WithEvents _doorsR As CDoors
    Private WithEvents _doorsL As CDoors
    Private _envi As CEnvironment
    Private _passenger As CPassenger
    Private _veState As CVehicleState
    Private _timeOpen As Integer
    Private _timeBell As Integer
    Private _timeClose As Integer
    Private _repeater As Boolean
    Private _doorRes As Integer
    Private _timeReopen As Integer
    Private _timeReopen2 As Integer
    Private _delayOpen As Integer
    Private _cabsound As CCabSounds
    Private _signed As Boolean
    Private _openProb As Single

    ''' <summary>
    ''' Opening delay when the train is not within 5 of the stop position; also the extra wait
    ''' before the reopen check.
    ''' </summary>
    Const WAITREOPEN = 3000

#End Region

#Region " Property "

    Public WriteOnly Property CabSound() As CCabSounds
        Set(ByVal Value As CCabSounds)
            _cabsound = Value
        End Set
    End Property
    Public WriteOnly Property Repeater() As Boolean
        Set(ByVal Value As Boolean)
            _repeater = Value
        End Set
    End Property
    Public WriteOnly Property CloseDelay() As Integer
        Set(ByVal Value As Integer)
            _doorRes = Value
        End Set
    End Property

    Public Sub SetDoorSound(ByVal left As CDoors, ByVal right As CDoors)
        _doorsL = left
        _doorsR = right
    End Sub

    Public WriteOnly Property Passenger() As CPassenger
        Set(ByVal Value As CPassenger)
            _passenger = Value
        End Set
    End Property
    Public WriteOnly Property VehicleState() As CVehicleState
        Set(ByVal Value As CVehicleState)
            _veState = Value
        End Set
    End Property

#End Region

#Region " Method "

    Public Sub Run()
        Dim doors As CDoors

        ' A Door value of 0 or above selects the right side.
        If _passenger.CurrentStation.Door >= 0 Then
            doors = _doorsR
        Else
            doors = _doorsL
        End If

        ' Opening is only scheduled while no door on that side is open.
        If doors.NumOfOpen = 0 Then
            If _veState.Speed = 0.0F Then
                ' Stopped outside the platform limits means no opening; past Dst the correcting
                ' buzzer sounds once, latched by _signed until the train moves again.
                If _veState.Location < _passenger.CurrentStation.PosBk Or _
                        _veState.Location > _passenger.CurrentStation.PosFw Then
                    _timeOpen = 0
                    If _veState.Location >= _passenger.CurrentStation.Dst And _
                            _signed = False Then
                        _signed = True
                        _cabsound.CorrectingBuzzer()
                    End If
                ElseIf _timeOpen = 0 Then
                    ' Within 5 of Pos the doors open after the character delay, otherwise after
                    ' WAITREOPEN; e.g. with the Normal character and 2 away, they open 500 later.
                    _timeOpen = CInt(_envi.SimTime + IIf( _
                            Math.Abs(_veState.Location - _passenger.CurrentStation.Pos) < 5, _
                            _delayOpen, WAITREOPEN))
                End If
            Else
                ' Moving clears the buzzer latch and any pending opening.
                _signed = False
                _timeOpen = 0
            End If
        End If
        If _timeOpen <> 0 And _
                _envi.SimTime >= _timeOpen Then
            _timeOpen = 0
            doors.Open()
        End If

        ' The bell waits for its own timer and for SimTime to reach Departure minus Stoppage, and
        ' runs only when Repeater is set.
        If _timeBell <> 0 And _
                _envi.SimTime >= _timeBell And _
                _envi.SimTime >= _
                _passenger.CurrentStation.Departure - _passenger.CurrentStation.Stoppage And _
                _repeater Then
            _timeBell = 0
            If _cabsound.Bell IsNot Nothing Then
                _cabsound.Bell.StopA()
            End If
            ' With no station sound the close is due at once; otherwise it is due 5000 after the
            ' bell starts, even if playback throws.
            If _passenger.CurrentStation.Wave Is Nothing Then
                _timeClose = _envi.SimTime
            Else
                Try
                    _cabsound.Bell = New CDsWave(_passenger.CurrentStation.Wave)
                    _cabsound.Bell.PlayNew(0, 0, 0)
                Catch : End Try
                _timeClose = _envi.SimTime + 5000
            End If
        End If
        ' Closing also waits until 5000 plus CloseDelay before departure, and until no one is
        ' boarding and no close is already under way.
        If _timeClose <> 0 And _
                _envi.SimTime >= _timeClose And _
                _envi.SimTime >= _
                _passenger.CurrentStation.Departure - 5000 - _doorRes And _
                doors.IsGettingon() = False And _
                doors.IsClosing = False And _
                _repeater Then
            _timeClose = 0
            doors.Close()
            ' With chance _openProb the doors reopen after 0.5 to 0.95 of CloseDelay; the chance
            ' shrinks by 0.7 each time, e.g. 0.6 then 0.42.
            If Rnd() < _openProb Then
                _openProb *= 0.7
                _timeReopen = CInt(_envi.SimTime + _doorRes * (0.5 + 0.45 * Rnd()))
            End If
            ' Sets the follow-up check, due after CloseDelay plus WAITREOPEN.
            _timeReopen2 = _envi.SimTime + _doorRes + WAITREOPEN
        End If

        If _timeReopen <> 0 And _
                _envi.SimTime >= _timeReopen Then
            _timeReopen = 0
            _timeReopen2 = 0
            doors.Open()
            ' The next close comes 0.5 to 1.5 times CloseDelay later, and the close block rolls
            ' the reopen chance again.
            _timeClose = CInt(_envi.SimTime + _doorRes * (0.5F + Rnd()))
        End If
        If _timeReopen2 <> 0 And _
                _envi.SimTime >= _timeReopen2 Then
            ' With fewer than 8 open doors reported, the doors are reopened and closed again and
            ' the check is rescheduled.
            If doors.NumOfOpen >= 8 Then
                _timeReopen2 = 0
            Else
                doors.ReOpen()
                doors.Close()
                _timeReopen2 = _envi.SimTime + _doorRes + WAITREOPEN
            End If
        End If

    End Sub

#End Region

#Region " Constructor "

    Public Sub New(ByVal envi As CEnvironment)
        _envi = envi
    End Sub

#End Region

#Region " OriginalMethod "

#Region " Initialize "

    ''' <summary>
    ''' Passing True restarts the bell timer as if the doors had just opened.
    ''' </summary>
    Public Sub Initialize(ByVal opened As Boolean)
        _timeOpen = 0
        _timeClose = 0
        _timeReopen = 0
        _signed = False
        _timeBell = 0
        _timeReopen2 = 0
        If opened Then setBellTimer()
    End Sub

#End Region

#Region " Charactor "

    Public Enum ECaractor
        Quickly = 0
        Normal = 1
        Slowly = 2
    End Enum

    ''' <summary>
    ''' Sets the opening delay to 0, 500 or 2000 SimTime units.
    ''' </summary>
    Public Sub SetCharactor(ByVal value As ECaractor)
        Select Case value
            Case ECaractor.Quickly
                _delayOpen = 0
            Case ECaractor.Normal
                _delayOpen = 500
            Case ECaractor.Slowly
                _delayOpen = 2000
        End Select
    End Sub

#End Region

#Region " Timer "

    Private Sub doors_Opened() Handles _doorsL.Opened, _doorsR.Opened
        setBellTimer()
    End Sub
    ''' <summary>
    ''' A Closed event from either side resets all scheduling and sounds the departure buzzer.
    ''' </summary>
    Private Sub doors_Closed() Handles _doorsL.Closed, _doorsR.Closed
        initTimer()
    End Sub

    Private Sub setBellTimer()
        _timeReopen2 = 0
        ' The bell timer is armed only when stopped within the platform limits at a non-terminal
        ' station; _timeReopen2 is cleared either way.
        If _veState.Speed = 0.0F And _
                _veState.Location >= _passenger.CurrentStation.PosBk And _
                _veState.Location <= _passenger.CurrentStation.PosFw And _
                _passenger.CurrentStation.IsTerminal = False Then
            _timeBell = _envi.SimTime + 5000
            ' E.g. NextA 100 and Minimum 40 give 0.01 × 60 × min(2, 1) = 0.6; NextA 180 gives a
            ' factor of 0.4. At NextA 200 the factor is 0, and above that it is negative, so Rnd
            ' never falls below it.
            _openProb = 0.01F * (_passenger.NextA - _passenger.Minimum) _
                    * Math.Min(-0.02F * _passenger.NextA + 4, 1)
        End If
    End Sub

    Private Sub initTimer()
        _timeOpen = 0
        _timeBell = 0
        _timeClose = 0
        _timeReopen = 0
        _timeReopen2 = 0
        _openProb = 0.0F
        _cabsound.DepartingBuzzer()
    End Sub

#End Region

#End Region

End Class
