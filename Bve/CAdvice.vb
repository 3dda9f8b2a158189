' Top text in driving mode: advice messages and the stop score, each shown for a time in
' SimTime milliseconds.
Public Class CAdvice : Implements ISuperimposedLetter
    ''' <summary>
    ''' Add indexes _texts by these values, so each member needs a text at the same position, and a
    ''' new member must be added in both places in the same order.
    ''' </summary>
    Public Enum EAdvice
        BrakeApplied
        ReverserNeutral
        OverrunStop
        UnderrunStop
        Backed
        DoorOpened
        TrainMoving
        SignalPassed
        SignalSpeedViolated
        SpeedLimitViolated
        StationPassingFailure
    End Enum

    ''' <summary>
    ''' STOPINFO is -1, outside the EAdvice range 0-10, so the stop score has its own message slot
    ''' and never merges with an advice. STOPINFO_TIME keeps it for 10 s.
    ''' </summary>
    Private Const STOPINFO As Integer = -1
    Private Const STOPINFO_TIME As Integer = 10000

    Private Shared _texts() As String = New String() { _
        "Release the brakes before applying power.", _
        "The reverser is in neutral.", _
        "Overrun: the train stopped past the stop position.", _
        "The train stopped short of the stop position.", _
        "The train moved backward.", _
        "Power was applied with the doors open.", _
        "The train moved with the doors open.", _
        "Passed a signal at stop.", _
        "Speed above the signal limit.", _
        "Speed above the speed limit.", _
        "Passed the station without stopping."}

    Private Structure SMessage
        Public Id As Integer
        Public Text As String
        Public Until As Integer
    End Structure

    Private _envi As CEnvironment
    Private _messages As New List(Of SMessage)
    Private _delayed As Integer
    Private _overrun As Double

    Public Sub New(ByVal envi As CEnvironment)
        _envi = envi
    End Sub

    ''' <summary>
    ''' Adding a message that is still shown only extends its time.
    ''' </summary>
    Public Sub Add(ByVal advice As EAdvice, Optional ByVal duration As Integer = 3000)
        put(advice, _texts(advice), duration)
    End Sub

    ''' <summary>
    ''' Messages are matched by id. Reusing one replaces its text and keeps its place in the list,
    ''' so the display order is the order in which ids first appeared.
    ''' </summary>
    Private Sub put(ByVal id As Integer, ByVal text As String, ByVal duration As Integer)
        Dim m As SMessage
        For i As Integer = 0 To _messages.Count - 1
            m = _messages(i)
            If m.Id = id Then
                m.Text = text
                ' The end time is never shortened. With Until at 8000, SimTime 4000 and duration
                ' 3000, it stays 8000.
                m.Until = Math.Max(m.Until, _envi.SimTime + duration)
                ' SMessage is a structure, so m is a copy, and the change only takes effect once
                ' it is written back here.
                _messages(i) = m
                Return
            End If
        Next
        m.Id = id
        m.Text = text
        m.Until = _envi.SimTime + duration
        _messages.Add(m)
    End Sub

    Public Sub Clear()
        _messages.Clear()
    End Sub

    ''' <summary>SimTime minus the arrival time (ms) when the train last moved with doors closed.</summary>
    Public WriteOnly Property Delayed() As Integer
        Set(ByVal Value As Integer)
            _delayed = Value
        End Set
    End Property

    ''' <summary>Stop position minus the station position (m); negative is short.</summary>
    Public WriteOnly Property Overrun() As Double
        Set(ByVal Value As Double)
            _overrun = Value
        End Set
    End Property

    Public Sub AddStopInfo(ByVal arrivalTimed As Boolean)
        ' The sections give positive values a plus sign: 1.234 shows "+1.23", -0.5 shows "-0.50"
        ' and zero shows "0.00".
        Dim s As String = String.Format("Stop position: {0:+0.00;-0.00;0.00} m", _overrun)
        If arrivalTimed Then
            ' Here / is floating division, so the format rounds the seconds: 61700 ms shows "+62".
            s &= String.Format("   Delay: {0:+0;-0;0} s", _delayed / 1000)
        End If
        put(STOPINFO, s, STOPINFO_TIME)
    End Sub

    Public Function CreateString() As Specialized.StringCollection Implements ISuperimposedLetter.CreateString
        Dim list As New Specialized.StringCollection
        Dim m As SMessage
        ' The loop runs backward so that RemoveAt does not shift entries not yet checked. Expired
        ' messages are only dropped here, when the text is built.
        For i As Integer = _messages.Count - 1 To 0 Step -1
            If _messages(i).Until <= _envi.SimTime Then _messages.RemoveAt(i)
        Next
        For Each m In _messages
            list.Add(m.Text)
        Next
        Return list
    End Function
End Class
