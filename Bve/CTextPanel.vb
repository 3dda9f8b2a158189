''' <summary>
''' Draws two stacks of text lines over the screen, either with GDI+ through the Graphics object or
''' onto a DirectDraw back-buffer surface. Draw fetches the line lists from the top and bottom
''' sources. Top lines are red and stack downward from y zero. Bottom lines are white and stack
''' upward so the last one ends at ScreenHeight. Each line first gets a black copy offset one pixel
''' down and right, which acts as a shadow.
''' </summary>
Public Class CTextPanel : Implements IDisposable
    Private _graphics As Graphics
    Private _font As Font
    Private _whiteBrush As SolidBrush
    Private _redBrush As SolidBrush
    Private _blackBrush As SolidBrush
    Private _ddsBackBuffer As DxVBLib.DirectDrawSurface4
    Private _screenHeight As Integer
    Private _spacing As Integer
    Private _textsTop As ISuperimposedLetter
    Private _textsBottom As ISuperimposedLetter

    Public Property ScreenHeight() As Integer
        Get
            ScreenHeight = _screenHeight
        End Get
        Set(ByVal Value As Integer)
            _screenHeight = Value
        End Set
    End Property

    Public Property TopTexts() As ISuperimposedLetter
        Get
            TopTexts = _textsTop
        End Get
        Set(ByVal Value As ISuperimposedLetter)
            _textsTop = Value
        End Set
    End Property

    Public Property BottomTexts() As ISuperimposedLetter
        Get
            BottomTexts = _textsBottom
        End Get
        Set(ByVal Value As ISuperimposedLetter)
            _textsBottom = Value
        End Set
    End Property

    Public Sub New(ByVal g As Graphics, ByVal dds As DxVBLib.DirectDrawSurface4)
        _graphics = g
        _ddsBackBuffer = dds
        _font = New Font("System", 11.0!)
        _whiteBrush = New SolidBrush(Color.White)
        _redBrush = New SolidBrush(Color.Red)
        _blackBrush = New SolidBrush(Color.Black)
        ' The line step is the font height. The back-buffer path uses the same step, although it
        ' draws with the surface's own font rather than _font.
        _spacing = _font.Height
    End Sub

    Private Sub drawString(ByVal s As String, ByVal solidBrush As SolidBrush, ByVal x As Integer, ByVal y As Integer, ByVal backBuffer As Boolean)
        If backBuffer Then
            ' The black shadow is drawn first so the coloured text lands on top of it.
            _ddsBackBuffer.SetForeColor(0)
            _ddsBackBuffer.DrawText(x + 1, y + 1, s, False)
            ' The surface takes the colour as an RGB integer, so the brush colour is converted
            ' with RGB.
            _ddsBackBuffer.SetForeColor(RGB(solidBrush.Color.R, solidBrush.Color.G, solidBrush.Color.B))
            _ddsBackBuffer.DrawText(x, y, s, False)
        Else
            _graphics.DrawString(s, _font, _blackBrush, x + 1, y + 1)
            _graphics.DrawString(s, _font, solidBrush, x, y)
        End If
    End Sub

    Public Sub Draw(ByVal backBuffer As Boolean)
        ' textes oben ausgeben
        Dim list As Specialized.StringCollection
        Dim text As String
        Dim count As Integer
        If _textsTop IsNot Nothing Then
            list = _textsTop.CreateString
            count = 0
            For Each text In list
                drawString(text, _redBrush, 0, count * _spacing, backBuffer)
                count += 1
            Next
        End If
        ' texte unten ausgeben
        If _textsBottom IsNot Nothing Then
            list = _textsBottom.CreateString
            count = 0
            For Each text In list
                ' With 3 lines, ScreenHeight 480 and spacing 16, the lines start at y 432, 448 and
                ' 464. ScreenHeight must be set before bottom texts are drawn.
                drawString(text, _whiteBrush, 0, _screenHeight + _spacing * (count - list.Count), backBuffer)
                count += 1
            Next
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _blackBrush.Dispose()
        _redBrush.Dispose()
        _whiteBrush.Dispose()
        _font.Dispose()
        ' The Graphics passed to the constructor is disposed here, so the caller must not use it
        ' afterwards. The surface is left open.
        _graphics.Dispose()
    End Sub
End Class
