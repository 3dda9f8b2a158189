''' <summary>A beacon (transponder) on the track, handed to the ATS plug-in when passed.</summary>
Public Class Beacon
    Private _distance As Integer
    Private _beaconType As Integer
    Private _meshType As Integer
    Private _linkSignal As Integer
    Private _optionalValue As Integer

    Public Sub New(ByVal distance As Integer, ByVal beaconType As Integer, ByVal meshType As Integer, _
                   ByVal linkSignal As Integer, ByVal optionalValue As Integer)
        _distance = distance
        _beaconType = beaconType
        _meshType = meshType
        _linkSignal = linkSignal
        _optionalValue = optionalValue
    End Sub

    Public ReadOnly Property Distance() As Integer
        Get
            Return _distance
        End Get
    End Property

    Public ReadOnly Property BeaconType() As Integer
        Get
            Return _beaconType
        End Get
    End Property

    ' Index into _mbBeacon.
    Public ReadOnly Property MeshType() As Integer
        Get
            Return _meshType
        End Get
    End Property

    ' -1 = the section of the preceding train, else an offset from the current section.
    Public ReadOnly Property LinkSignal() As Integer
        Get
            Return _linkSignal
        End Get
    End Property

    Public ReadOnly Property OptionalValue() As Integer
        Get
            Return _optionalValue
        End Get
    End Property
End Class

''' <summary>
''' The route's beacons in order of Distance (as read), with a cursor: Index is the first beacon
''' not yet passed, i.e. at or beyond the last location. Moving forward over beacons raises Passed for each.
''' </summary>
Public Class BeaconCollection
    Private _beacons As New List(Of Beacon)
    Private _index As Integer

    Public Event Passed(ByVal sender As Object, ByVal e As BeaconEventArgs)

    Public Sub Clear()
        _beacons.Clear()
        _index = 0
    End Sub

    Public Sub Add(ByVal b As Beacon)
        _beacons.Add(b)
    End Sub

    Public Sub SetLocation(ByVal location As Double)
        _index = 0
        Do While _index < _beacons.Count AndAlso _beacons(_index).Distance < location
            _index += 1
        Loop
    End Sub

    Public Sub ChangeLocation(ByVal location As Double)
        Do While _index < _beacons.Count AndAlso _beacons(_index).Distance < location
            _index += 1
            RaiseEvent Passed(Me, New BeaconEventArgs(_beacons(_index - 1)))
        Loop
        Do While _index > 0 AndAlso _beacons(_index - 1).Distance >= location
            _index -= 1
        Loop
    End Sub

    Public ReadOnly Property Index() As Integer
        Get
            Return _index
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return _beacons.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As Beacon
        Get
            Return _beacons(index)
        End Get
    End Property

    Public Class BeaconEventArgs
        Inherits EventArgs

        Private _beacon As Beacon

        Public Sub New(ByVal beacon As Beacon)
            _beacon = beacon
        End Sub

        Public ReadOnly Property Beacon() As Beacon
            Get
                Return _beacon
            End Get
        End Property
    End Class
End Class
