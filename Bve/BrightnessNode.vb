''' <summary>
''' Cab brightness along the route (Track.Brightness, 0-255), as the 0-1 share CPanel.SetBrightness
''' takes: linear between the nodes around the train, the last node's value after it, and full
''' brightness before the first node.
''' </summary>
Public Class BrightnessNode
    Private _vehicleState As CVehicleState
    Private _distance As New List(Of Double)
    Private _value As New List(Of Single)
    Private _index As Integer

    Public Sub New(ByVal vehicleState As CVehicleState)
        _vehicleState = vehicleState
    End Sub

    Public Sub Clear()
        _distance.Clear()
        _value.Clear()
        _index = 0
    End Sub

    ' Nodes come in order of distance, as the route is read.
    Public Sub Add(ByVal distance As Double, ByVal value As Single)
        _distance.Add(distance)
        _value.Add(value / 255)
    End Sub

    Public Function GetCurrentValue() As Single
        Dim loc As Double = _vehicleState.Location
        If _distance.Count = 0 OrElse loc < _distance(0) Then Return 1
        ' _index ends on the last node at or before the train.
        Do While _index > 0 AndAlso _distance(_index) > loc
            _index -= 1
        Loop
        Do While _index + 1 < _distance.Count AndAlso _distance(_index + 1) <= loc
            _index += 1
        Loop
        If _index + 1 = _distance.Count Then Return _value(_index)
        Dim a As Double = (loc - _distance(_index)) / (_distance(_index + 1) - _distance(_index))
        Return CSng(_value(_index) + (_value(_index + 1) - _value(_index)) * a)
    End Function

End Class
