''' <summary>
''' Lets the user choose windowed or fullscreen display, a resolution, a color depth and whether to
''' show this dialog at start, and stores these choices through StateInfo. The constructor reads the
''' stored indices and flags, and LetValue turns the indices into the pixel size and bit depth
''' returned by Resolution and ColorDepth. The control handlers only set _changedS. btnOk_Click
''' copies the controls back, derives the values again and, if any control changed, marks the state
''' for saving. The Fullscreen and ShowWhenStart setters also call save.
''' </summary>
Public Class CDisplayConfig
    Inherits System.Windows.Forms.Form

    Private _show As Boolean
    Private _size As Point
    Private _color As Integer

    Private _colorselect As Integer
    Private _sizeselect As Integer
    Private _fullscreen As Boolean

    ''' <summary>
    ''' _changedL decides whether save writes and is cleared after a write. _changedI is the flag
    ''' callers see through IsChanged. _changedS records any control change since Load.
    ''' </summary>
    Private _changedL As Boolean
    Private _changedI As Boolean
    Private _changedS As Boolean

    Public Sub New()
        InitializeComponent()

        ' When a key is missing, fullscreen and show-at-start default to on and both list indices
        ' default to 0.
        StateInfo.Open()
        _fullscreen = CBool(StateInfo.GetValue("Fillscreen", 1))
        _show = CBool(StateInfo.GetValue("ShowDispConfig", 1))
        _sizeselect = CInt(StateInfo.GetValue("Resolution", 0))
        _colorselect = CInt(StateInfo.GetValue("ColorDepth", 0))
        StateInfo.Close()

        LetValue()
    End Sub

    Public Property IsChanged() As Boolean
        Get
            Return _changedI
        End Get
        Set(ByVal Value As Boolean)
            _changedI = Value
        End Set
    End Property

    Private Sub LetValue()
        ' For example, index 2 gives 1024x768, while index 0, -1 or any unlisted index gives
        ' 640x480. Color index 1 gives 32 bits and every other index gives 16.
        Select Case _sizeselect
            Case 1
                _size.X = 800
                _size.Y = 600
            Case 2
                _size.X = 1024
                _size.Y = 768
            Case Else
                _size.X = 640
                _size.Y = 480
        End Select
        If _colorselect = 1 Then
            _color = 32
        Else
            _color = 16
        End If
    End Sub

    Private Sub CDisplayConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        radWindow.Checked = True
        radFullscreen.Checked = _fullscreen
        chkConfirm.Checked = _show
        ComboBox1.SelectedIndex = _sizeselect
        ComboBox2.SelectedIndex = _colorselect
        ' Setting the controls above raises their change handlers, so the flag is reset here so
        ' that only later edits count.
        _changedS = False
    End Sub

    Private Sub radFullscreen_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radFullscreen.CheckedChanged
        ComboBox1.Enabled = True
        ComboBox2.Enabled = True
        _changedS = True
    End Sub

    Private Sub radWindow_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radWindow.CheckedChanged
        ComboBox1.Enabled = False
        ComboBox2.Enabled = False
        _changedS = True
    End Sub

    Public Property ShowWhenStart() As Boolean
        Get
            Return _show
        End Get
        Set(ByVal Value As Boolean)
            ' Assigning the current value sets the flag False, so save writes nothing.
            _changedL = (_show <> Value)
            _show = Value
            save()
        End Set
    End Property

    Public ReadOnly Property Resolution() As Point
        Get
            Return _size
        End Get
    End Property

    Public ReadOnly Property ColorDepth() As Integer
        Get
            Return _color
        End Get
    End Property

    Public Property Fullscreen() As Boolean
        Get
            Return _fullscreen
        End Get
        Set(ByVal Value As Boolean)
            _changedL = (_fullscreen <> Value)
            _fullscreen = Value
            save()
        End Set
    End Property

    Private Sub ComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged, ComboBox1.SelectedIndexChanged
        _changedS = True
    End Sub

    Private Sub chkConfirm_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkConfirm.CheckedChanged
        _changedS = True
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        _fullscreen = radFullscreen.Checked
        _show = chkConfirm.Checked
        _sizeselect = ComboBox1.SelectedIndex
        _colorselect = ComboBox2.SelectedIndex

        LetValue()

        ' Any control change, even one set back to its old value, forces a write and makes
        ' IsChanged return True.
        If _changedS Then
            _changedI = True
            _changedL = True
        End If
        save()
    End Sub

    Private Sub save()
        ' The method returns without writing, leaving _changedL unchanged, when it is False or the
        ' store cannot be opened for writing. Booleans are stored as 1 or 0.
        If _changedL = False OrElse StateInfo.OpenWritable = False Then Return
        StateInfo.SetValue("Fillscreen", CInt(IIf(_fullscreen, 1, 0)))
        StateInfo.SetValue("ShowDispConfig", CInt(IIf(_show, 1, 0)))
        StateInfo.SetValue("Resolution", _sizeselect)
        StateInfo.SetValue("ColorDepth", _colorselect)
        StateInfo.Close()
        _changedL = False
    End Sub

End Class
