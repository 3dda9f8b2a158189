' Bottom text in viewer mode: the viewer's offset (X, Y) and the track location (Z).
Public Class ViewPoint : Implements ISuperimposedLetter
    ''' <summary>
    ''' Together with _y and _z, holds only the last value written through the write-only
    ''' properties. Nothing else reads these fields except CreateString.
    ''' </summary>
    Private _x As Single
    Private _y As Single
    Private _z As Double
    Private _lines As Integer   '0 全部, 1 位置のみ, 2 なし

    Public WriteOnly Property X() As Single
        Set(ByVal Value As Single)
            _x = Value
        End Set
    End Property

    Public WriteOnly Property Y() As Single
        Set(ByVal Value As Single)
            _y = Value
        End Set
    End Property

    Public WriteOnly Property Z() As Double
        Set(ByVal Value As Double)
            _z = Value
        End Set
    End Property

    Public Sub ChangeLines()
        ' Steps through the three display modes in the order 0, 1, 2 and back to 0, so the third
        ' call restores the full display.
        _lines = (_lines + 1) Mod 3
    End Sub

    Public Function CreateString() As Specialized.StringCollection Implements ISuperimposedLetter.CreateString
        Dim list As New Specialized.StringCollection
        ' Only mode 0 adds the offset line, and it comes first. Mode 1 shows just the location,
        ' and mode 2 gives an empty collection. For example, _z of 1234.5 shows as "Location:
        ' 1234.50 m".
        If _lines = 0 Then list.Add(String.Format("X: {0:0.00} m   Y: {1:0.00} m", _x, _y))
        If _lines <= 1 Then list.Add(String.Format("Location: {0:0.00} m", _z))
        Return list
    End Function
End Class
