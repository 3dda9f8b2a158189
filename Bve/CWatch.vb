''' <summary>
''' Shows up to 32 values as text lines on its own surface. Callers fill slots 0 to 31 through the
''' default indexer and then call UpdateValue, which joins them with line breaks, clears the surface
''' and draws the text in the control's font and fore color. A new Graphics is created on every
''' resize.
''' </summary>
Public Class CWatch

#Region "変数"
	Private Const VALUEMAX As Integer = 31

	Private _value(VALUEMAX) As Object
	Private _graphics As System.Drawing.Graphics
	Private _font As System.Drawing.Font
	Private _brush As System.Drawing.SolidBrush
#End Region

	Public Sub New()
		MyBase.New()

		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()

		'InitializeComponent() 呼び出しの後で初期化を追加します。
		Me._graphics = Me.CreateGraphics
		Me._font = Me.Font
		Me._brush = New System.Drawing.SolidBrush(Me.ForeColor)
	End Sub

#Region "public"
	Public Sub UpdateValue()
		Dim i As Integer
		Dim lines As String
		For i = 0 To VALUEMAX
			lines &= Me._value(i) & vbCrLf
		Next i
		Try
			Me._graphics.Clear(Me.BackColor)
			Me._graphics.DrawString(lines, Me._font, Me._brush, 0, 0)
		Catch
		End Try
	End Sub

	Default Public WriteOnly Property Value(ByVal index As Integer) As Object
		Set(ByVal Value As Object)
			' An index outside 0 to 31 throws IndexOutOfRangeException; unset slots draw as empty
			' lines.
			Me._value(index) = Value
		End Set
	End Property
	Private Sub CWatch_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
		If Me._graphics IsNot Nothing Then Me._graphics.Dispose()
		Me._graphics = Me.CreateGraphics
	End Sub

#End Region

End Class
