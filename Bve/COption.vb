''' <summary>
''' The options dialog (menu Option). Kept in StateInfo: read when created, written on OK.
''' Also opens the key-assignment and joystick dialogs that the main form hands it.
''' </summary>
Public Class COption
    Inherits System.Windows.Forms.Form

    Private _controller As Integer      '0:キーボード 1:ジョイスティック 2:シリアル
    Private _port As Integer
    Private _blockCount As Integer
    Private _enableGlow As Boolean
    Private _enableFog As Boolean
    Private _developmentMode As Boolean

    ''' <summary>
    ''' Supplied by the main form through KeyAssign and JoystickSettings; both must be set before
    ''' the Keys or Joystick button is clicked, since the handlers call ShowDialog on them directly.
    ''' </summary>
    Private _keyAssign As CKeyAssign
    Private _joystick As Joystick

    Private cbController As New ComboBox
    Private nudPort As New NumericUpDown
    Private nudBlockCount As New NumericUpDown
    Private chkGlow As New CheckBox
    Private chkFog As New CheckBox
    Private chkDevelopment As New CheckBox
    Private WithEvents btnKeyAssign As New Button
    Private WithEvents btnJoystick As New Button
    Private WithEvents btnOk As New Button
    Private btnCancel As New Button

    Public Sub New()
        InitializeComponent()

        ' Settings are read once, when the form is built; missing keys fall back to controller 0,
        ' port 1, 24 blocks, glow and fog on, development mode off. Flags are stored as integers
        ' where any nonzero value means on.
        StateInfo.Open()
        _controller = CInt(StateInfo.GetValue("Controller", 0))
        _port = CInt(StateInfo.GetValue("Port", 1))
        _blockCount = CInt(StateInfo.GetValue("BlockCount", 24))
        _enableGlow = (StateInfo.GetValue("EnableGlow", 1) <> 0)
        _enableFog = (StateInfo.GetValue("EnableFog", 1) <> 0)
        _developmentMode = (StateInfo.GetValue("DevelopmentMode", 0) <> 0)
        StateInfo.Close()
    End Sub

    Private Sub InitializeComponent()
        Me.Text = "Options"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(300, 260)

        addLabel("Controller", 10)
        cbController.DropDownStyle = ComboBoxStyle.DropDownList
        cbController.Items.AddRange(New Object() {"Keyboard", "Joystick", "Serial desk"})
        cbController.SetBounds(150, 10, 140, 21)
        addLabel("Serial port (COM)", 40)
        nudPort.Minimum = 1
        nudPort.Maximum = 16
        nudPort.SetBounds(150, 40, 60, 21)
        addLabel("Blocks drawn (1-24)", 70)
        nudBlockCount.Minimum = 1
        nudBlockCount.Maximum = 24
        nudBlockCount.SetBounds(150, 70, 60, 21)
        chkGlow.Text = "Signal glow"
        chkGlow.SetBounds(10, 100, 280, 20)
        chkFog.Text = "Fog"
        chkFog.SetBounds(10, 122, 280, 20)
        chkDevelopment.Text = "Development mode"
        chkDevelopment.SetBounds(10, 144, 280, 20)
        btnKeyAssign.Text = "Keys..."
        btnKeyAssign.SetBounds(10, 180, 135, 25)
        btnJoystick.Text = "Joystick..."
        btnJoystick.SetBounds(155, 180, 135, 25)
        btnOk.Text = "OK"
        btnOk.DialogResult = DialogResult.OK
        btnOk.SetBounds(120, 225, 80, 25)
        btnCancel.Text = "Cancel"
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.SetBounds(210, 225, 80, 25)

        Me.Controls.AddRange(New Control() {cbController, nudPort, nudBlockCount, chkGlow, chkFog, chkDevelopment, btnKeyAssign, btnJoystick, btnOk, btnCancel})
        Me.AcceptButton = btnOk
        Me.CancelButton = btnCancel
    End Sub

    ''' <summary>
    ''' Labels fill the left column; the 3-pixel drop lines the text up with the 21-pixel-high
    ''' control placed at x 150 on the same row.
    ''' </summary>
    Private Sub addLabel(ByVal text As String, ByVal y As Integer)
        Dim l As New Label
        l.Text = text
        l.SetBounds(10, y + 3, 140, 18)
        Me.Controls.Add(l)
    End Sub

    ' Each showing starts from the kept values, so a cancelled edit is dropped.
    Private Sub COption_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The kept values must fit the controls (index 0 to 2, port 1 to 16, blocks 1 to 24),
        ' otherwise these assignments throw ArgumentOutOfRangeException.
        cbController.SelectedIndex = _controller
        nudPort.Value = _port
        nudBlockCount.Value = _blockCount
        chkGlow.Checked = _enableGlow
        chkFog.Checked = _enableFog
        chkDevelopment.Checked = _developmentMode
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' The fields take the new values before saving, so the read-only properties report them
        ' for this run even when the write below cannot open StateInfo.
        _controller = cbController.SelectedIndex
        _port = CInt(nudPort.Value)
        _blockCount = CInt(nudBlockCount.Value)
        _enableGlow = chkGlow.Checked
        _enableFog = chkFog.Checked
        _developmentMode = chkDevelopment.Checked

        If StateInfo.OpenWritable = False Then Return
        StateInfo.SetValue("Controller", _controller)
        StateInfo.SetValue("Port", _port)
        StateInfo.SetValue("BlockCount", _blockCount)
        ' Flags are written as 1 or 0 so that the constructor's nonzero test reads them back the
        ' same way.
        StateInfo.SetValue("EnableGlow", CInt(IIf(_enableGlow, 1, 0)))
        StateInfo.SetValue("EnableFog", CInt(IIf(_enableFog, 1, 0)))
        StateInfo.SetValue("DevelopmentMode", CInt(IIf(_developmentMode, 1, 0)))
        StateInfo.Close()
    End Sub

    Private Sub btnKeyAssign_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnKeyAssign.Click
        ' The child dialog copies this form's TopMost setting so both windows share the same
        ' stacking level while it is shown.
        _keyAssign.TopMost = Me.TopMost
        _keyAssign.ShowDialog()
    End Sub

    Private Sub btnJoystick_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnJoystick.Click
        _joystick.TopMost = Me.TopMost
        _joystick.ShowDialog()
    End Sub

    ''' <summary>The main form's key-assignment dialog, opened by the Keys button.</summary>
    Public WriteOnly Property KeyAssign() As CKeyAssign
        Set(ByVal Value As CKeyAssign)
            _keyAssign = Value
        End Set
    End Property

    ''' <summary>The main form's joystick dialog, opened by the Joystick button.</summary>
    Public WriteOnly Property JoystickSettings() As Joystick
        Set(ByVal Value As Joystick)
            _joystick = Value
        End Set
    End Property

    ''' <summary>
    ''' Each property returns the value last loaded or confirmed with OK, never an unconfirmed edit
    ''' still held in the controls.
    ''' </summary>
    Public ReadOnly Property Controller() As Integer
        Get
            Return _controller
        End Get
    End Property

    Public ReadOnly Property Port() As Integer
        Get
            Return _port
        End Get
    End Property

    ''' <summary>Blocks of 25 m drawn ahead, 1 to 24.</summary>
    Public ReadOnly Property BlockCount() As Integer
        Get
            Return _blockCount
        End Get
    End Property

    Public ReadOnly Property EnableGlow() As Boolean
        Get
            Return _enableGlow
        End Get
    End Property

    Public ReadOnly Property EnableFog() As Boolean
        Get
            Return _enableFog
        End Get
    End Property

    Public ReadOnly Property IsDevelopmentMode() As Boolean
        Get
            Return _developmentMode
        End Get
    End Property
End Class
