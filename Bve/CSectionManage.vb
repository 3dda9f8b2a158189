''' <summary>
''' The route's signal sections in order of Dist. The signal at the start of section i shows
''' SignPattern(n), n being how many sections lie between it and the section holding the preceding
''' train: the section it occupies shows entry 0, the one behind it entry 1, and so on.
''' Signs are kept up to date from the current section to the drawn range (UpdateHiddenSection)
''' or the preceding train, whichever lies further.
''' </summary>
Public Class CSectionManage
    Private _sections As New List(Of CSection)
    Private _signalSpeed() As Single
    Private _current As Integer
    Private _preTrain As Integer
    Private _hidden As Integer
    Private _lastSign As Integer

    Public Event SignalChanged(ByVal sender As Object, ByVal e As EventArgs)

    Public Sub New()
        Clear()
    End Sub

    Public Sub Clear()
        _sections.Clear()
        _signalSpeed = New Single() {}
        _current = 0
        _preTrain = 0
        _hidden = 0
        _lastSign = -1
    End Sub

    Public Sub Add(ByVal section As CSection)
        _sections.Add(section)
    End Sub

    ' Route.Signal(aspect) in km/h.
    Public Sub SetSignalSpeed(ByVal aspect As Integer, ByVal speed As Single)
        Dim n As Integer = _signalSpeed.Length
        If aspect >= n Then
            ReDim Preserve _signalSpeed(aspect)
            For i As Integer = n To aspect - 1
                _signalSpeed(i) = -1
            Next
        End If
        _signalSpeed(aspect) = speed
    End Sub

    ' Speed allowed at an aspect: 0 at stop, no limit where the route gives none.
    Public Function SignalSpeed(ByVal aspect As Integer) As Single
        If aspect >= 0 AndAlso aspect < _signalSpeed.Length AndAlso _signalSpeed(aspect) >= 0 Then
            Return _signalSpeed(aspect)
        End If
        If aspect = 0 Then Return 0
        Return CVehicleState.MAXSPEED
    End Function

    Public Sub UpdatePreTrainSection(ByVal location As Single)
        _preTrain = indexAt(_preTrain, location)
    End Sub

    Public Sub UpdateCurrent(ByVal location As Double)
        _current = indexAt(_current, location)
    End Sub

    ' True when any sign changed. SignalChanged tells when the current section's sign changes.
    Public Function UpdateSigns() As Boolean
        Dim changed As Boolean = updateRange(_current, Math.Max(Math.Max(_hidden, _preTrain), _current + 1))
        If Current.Sign <> _lastSign Then
            _lastSign = Current.Sign
            RaiseEvent SignalChanged(Me, EventArgs.Empty)
        End If
        Return changed
    End Function

    ' Sections starting before this block get drawn, so their signs are kept up to date.
    Public Sub UpdateHiddenSection(ByVal block As Integer)
        _hidden = _current
        Do While _hidden + 1 < _sections.Count AndAlso _sections(_hidden + 1).Dist \ 25 < block
            _hidden += 1
        Loop
        ' Signals may show sections beyond the drawn range, so all ahead are refreshed here.
        updateRange(_current, _sections.Count - 1)
    End Sub

    Public ReadOnly Property Current() As CSection
        Get
            Return Item(_current)
        End Get
    End Property

    Public ReadOnly Property Forward() As CSection
        Get
            Return Item(_current + 1)
        End Get
    End Property

    Public ReadOnly Property PreTrainSection() As CSection
        Get
            Return Item(_preTrain)
        End Get
    End Property

    Public ReadOnly Property CurrentIndex() As Integer
        Get
            Return _current
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As CSection
        Get
            Return _sections(Math.Min(Math.Max(index, 0), _sections.Count - 1))
        End Get
    End Property

    ' Index of the last section starting at or before location, walked from a previous index.
    Private Function indexAt(ByVal i As Integer, ByVal location As Double) As Integer
        i = Math.Min(i, _sections.Count - 1)
        Do While i + 1 < _sections.Count AndAlso _sections(i + 1).Dist <= location
            i += 1
        Loop
        Do While i > 0 AndAlso _sections(i).Dist > location
            i -= 1
        Loop
        Return i
    End Function

    Private Function updateRange(ByVal first As Integer, ByVal last As Integer) As Boolean
        Dim changed As Boolean = False
        Dim i As Integer
        For i = first To Math.Min(last, _sections.Count - 1)
            If _sections(i).UpdateSign(_preTrain - i) Then changed = True
        Next
        Return changed
    End Function

End Class
