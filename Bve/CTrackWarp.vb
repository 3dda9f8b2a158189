''' <summary>
''' Small track irregularities: lateral alignment (Pass), vertical (Height) and cross level (Level),
''' in metres, under the front bogie and the one BetweenCarts behind it. Each block holds KNOTS
''' pseudo-random knots seeded by its number, so a place always gives the same warp; the amplitude
''' follows the block's accuracy level (0 = smoothest). Between knots the values blend smoothly.
''' </summary>
Public Class CTrackWarp
    Private Const BLOCKLEN As Single = 25
    Private Const KNOTS As Integer = 5
    Private Const DEFAULTACCURACY As Integer = 2
    Private Shared ReadOnly AMPLITUDE() As Single = {0.0005F, 0.0015F, 0.003F, 0.005F, 0.008F}

    Private _accuracy() As Integer
    Private _betweenCarts As Single
    Private _block As Integer
    Private _dist As Single
    Private _firstKnot As Integer
    Private _knots(,) As Single    '(0 = pass, 1 = height, 2 = level; knot - _firstKnot)

    Public Sub New()
        Clear()
    End Sub

    Public Sub Clear()
        _accuracy = New Integer() {}
        ReDim _knots(2, 0)
    End Sub

    ' Blocks come in route order; blocks skipped keep the level before them.
    Public Sub SetAccuracy(ByVal block As Integer, ByVal level As Integer)
        Dim n As Integer = _accuracy.Length
        If block >= n Then
            ReDim Preserve _accuracy(block)
            For i As Integer = n To block - 1
                _accuracy(i) = If(n > 0, _accuracy(n - 1), DEFAULTACCURACY)
            Next
        End If
        _accuracy(block) = level
    End Sub

    Public WriteOnly Property BetweenCarts() As Single
        Set(ByVal value As Single)
            _betweenCarts = value
        End Set
    End Property

    ' Makes the knots of the blocks both bogies can stand on while the front one is in this block.
    ' The warp depends on the place only, so the direction of travel changes nothing.
    Public Sub CreateWarp(ByVal block As Integer, ByVal direction As Integer)
        _block = block
        Dim first As Integer = block - CInt(Math.Ceiling(_betweenCarts / BLOCKLEN)) - 1
        _firstKnot = first * KNOTS
        ReDim _knots(2, (block + 2 - first) * KNOTS - 1)
        Dim b, i, k As Integer
        For b = first To block + 1
            Dim rnd As New Random(b)
            Dim amp As Single = AMPLITUDE(getAccuracy(b))
            For k = 0 To KNOTS - 1
                For i = 0 To 2
                    _knots(i, (b - first) * KNOTS + k) = CSng(amp * (rnd.NextDouble() * 2 - 1))
                Next
            Next
        Next
    End Sub

    Public Sub SetDist(ByVal blockRem As Single)
        _dist = blockRem
    End Sub

    Public ReadOnly Property Pass() As Single
        Get
            Return getValue(0, 0)
        End Get
    End Property

    Public ReadOnly Property PassBack() As Single
        Get
            Return getValue(0, _betweenCarts)
        End Get
    End Property

    Public ReadOnly Property Height() As Single
        Get
            Return getValue(1, 0)
        End Get
    End Property

    Public ReadOnly Property HeightBack() As Single
        Get
            Return getValue(1, _betweenCarts)
        End Get
    End Property

    Public ReadOnly Property Level() As Single
        Get
            Return getValue(2, 0)
        End Get
    End Property

    Public ReadOnly Property LevelBack() As Single
        Get
            Return getValue(2, _betweenCarts)
        End Get
    End Property

    Private Function getAccuracy(ByVal block As Integer) As Integer
        If _accuracy.Length = 0 Then Return DEFAULTACCURACY
        Return _accuracy(Math.Min(Math.Max(block, 0), _accuracy.Length - 1))
    End Function

    ' Value of one series at `back` metres behind the front bogie, blended between its two knots.
    Private Function getValue(ByVal series As Integer, ByVal back As Single) As Single
        Dim s As Double = (_block * BLOCKLEN + _dist - back) * KNOTS / BLOCKLEN
        Dim k As Integer = CInt(Math.Floor(s))
        Dim w As Double = (1 - Math.Cos(Math.PI * (s - k))) / 2
        Dim last As Integer = _knots.GetLength(1) - 1
        Dim a As Single = _knots(series, Math.Min(Math.Max(k - _firstKnot, 0), last))
        Dim c As Single = _knots(series, Math.Min(Math.Max(k + 1 - _firstKnot, 0), last))
        Return CSng(a + (c - a) * w)
    End Function

End Class
