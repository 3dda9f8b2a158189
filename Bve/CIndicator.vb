' Bottom text in driving mode: clock, frame rate, speed and the reverser/notch line.
' notchNames (lbNotch) items: 0-2 reverser B/N/F (Reverser + 1), 3 neutral notch, 4 power "P{0}",
' 5 brake "B{0}", 6 emergency, 7 constant-speed brake, 8 speed "{0}" km/h, 9 clock "{0}:{1}:{2}",
' 10 frame rate "{0}".
Public Class CIndicator : Implements ISuperimposedLetter
    Private _envi As CEnvironment
    Private _names() As String
    Private _power As Integer
    Private _brake As Integer
    Private _reverser As Integer
    Private _speed As Single
    Private _single As Boolean
    Private _maxBrake As Integer
    Private _constBrake As Boolean
    Private _lines As Integer   '0 全部, 1 ノッチのみ, 2 なし

    Public Sub New(ByVal envi As CEnvironment, ByVal notchNames As ListBox)
        _envi = envi
        ReDim _names(notchNames.Items.Count - 1)
        notchNames.Items.CopyTo(_names, 0)
    End Sub

    Public WriteOnly Property Power() As Integer
        Set(ByVal Value As Integer)
            _power = Value
        End Set
    End Property

    Public WriteOnly Property Brake() As Integer
        Set(ByVal Value As Integer)
            _brake = Value
        End Set
    End Property

    Public WriteOnly Property Reverser() As Integer
        Set(ByVal Value As Integer)
            _reverser = Value
        End Set
    End Property

    Public WriteOnly Property Speed() As Single
        Set(ByVal Value As Single)
            _speed = Value
        End Set
    End Property

    ''' <summary>
    ''' leverType is CMainForm.ELeverType (0 two levers, 1 single lever). With constBrake, brake
    ''' notch 1 is the constant-speed brake and notches 2.. show as B1..; maxBrake + 1 is emergency.
    ''' </summary>
    Public Sub SetCab(ByVal leverType As Integer, ByVal maxPower As Integer, ByVal maxBrake As Integer, ByVal constBrake As Boolean)
        _single = (leverType = 1)
        _maxBrake = maxBrake
        _constBrake = constBrake
    End Sub

    Public Sub ChangeLines()
        _lines = (_lines + 1) Mod 3
    End Sub

    Private Function powerName() As String
        If _power <= 0 Then Return _names(3)
        Return String.Format(_names(4), _power)
    End Function

    Private Function brakeName() As String
        If _brake <= 0 Then Return _names(3)
        If _brake > _maxBrake Then Return _names(6)
        If Not _constBrake Then Return String.Format(_names(5), _brake)
        If _brake = 1 Then Return _names(7)
        Return String.Format(_names(5), _brake - 1)
    End Function

    Public Function CreateString() As Specialized.StringCollection Implements ISuperimposedLetter.CreateString
        Dim list As New Specialized.StringCollection
        Dim notch As String
        If _lines = 2 Then Return list
        If _lines = 0 Then
            Dim t As Integer = _envi.SimTime \ 1000
            list.Add(String.Format(_names(9), t \ 3600, (t \ 60) Mod 60, t Mod 60))
            list.Add(String.Format(_names(10), _envi.Fps))
            list.Add(String.Format(_names(8), _speed))
        End If
        If Not _single Then
            notch = powerName() & "  " & brakeName()
        ElseIf _brake > 0 Then
            notch = brakeName()
        Else
            notch = powerName()
        End If
        list.Add(_names(_reverser + 1) & "  " & notch)
        Return list
    End Function
End Class
