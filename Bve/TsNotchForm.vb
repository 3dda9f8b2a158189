' Displays a gear type and notch labels looked up from two integer indexes. The caller sets Power
' and Brake before the form is shown, and Load reads the tables once. OK only closes the form.
Partial Public Class TsNotchForm
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Private p As Integer
    Private b As Integer

    ''' <summary>
    ''' Row is indexed by Power and column by Brake. Both must be 0 to 8, or the lookup on Load
    ''' throws.
    ''' </summary>
    Private labelGear(,) As String = { _
        {"H", "H", "H", "H", "H", "H", "H", "H", "H"}, _
        {"E", "B", "B", "B", "B", "B", "B", "B", "E"}, _
        {"E", "B", "B", "B", "B", "B", "B", "B", "E"}, _
        {"E", "B", "B", "B", "B", "B", "B", "B", "E"}, _
        {"E", "A", "A", "A", "A", "A", "D", "D", "E"}, _
        {"F", "C", "C", "C", "C", "C", "G", "G", "F"}, _
        {"H", "H", "H", "H", "H", "H", "H", "H", "H"}, _
        {"H", "H", "H", "H", "H", "H", "H", "H", "H"}, _
        {"H", "H", "H", "H", "H", "H", "H", "H", "H"}}
    ''' <summary>
    ''' Indexed by Power, 0 to 8.
    ''' </summary>
    Private labelPower() As String = {"EX", "3", "3", "3", "4", "5", "6", "EX", "EX"}
    ''' <summary>
    ''' Indexed by Brake, 0 to 8.
    ''' </summary>
    Private labelBrake() As String = {"EX", "5", "5", "5", "5", "5", "6", "7", "8"}

    Public Property Power() As Integer
        Get
            Return p
        End Get
        Set(ByVal Value As Integer)
            p = Value
        End Set
    End Property

    Public Property Brake() As Integer
        Get
            Return b
        End Get
        Set(ByVal Value As Integer)
            b = Value
        End Set
    End Property

    ''' <summary>
    ''' Changing Power or Brake after Load does not refresh the text boxes.
    ''' </summary>
    Private Sub TsNotchForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Example: Power 4 and Brake 6 give "D type gear", power "4" and brake "6".
        txtGear.Text = labelGear(p, b) & " type gear"
        txtPower.Text = labelPower(p)
        txtBrake.Text = labelBrake(b)
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Close()
    End Sub

End Class
