Option Strict Off
Option Explicit On
Imports System.math
Imports System.Text
Partial Public Class CMainForm
    Inherits CD3dForm

#Region " Windows Form デザイナで生成されたコード "

    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CMainForm))
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu()
        Me.mnuFileOpen = New System.Windows.Forms.MenuItem()
        Me.mnuJump = New System.Windows.Forms.MenuItem()
        Me.mnuRestart = New System.Windows.Forms.MenuItem()
        Me.mnuFileColse = New System.Windows.Forms.MenuItem()
        Me.MenuItem2 = New System.Windows.Forms.MenuItem()
        Me.mnuViewer = New System.Windows.Forms.MenuItem()
        Me.MenuItem5 = New System.Windows.Forms.MenuItem()
        Me.mnuOption = New System.Windows.Forms.MenuItem()
        Me.mnuConfigDisplay = New System.Windows.Forms.MenuItem()
        Me.MenuItem10 = New System.Windows.Forms.MenuItem()
        Me.mnuAbout = New System.Windows.Forms.MenuItem()
        Me.MenuItem15 = New System.Windows.Forms.MenuItem()
        Me.mnuExit = New System.Windows.Forms.MenuItem()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.AxMSComm1 = New AxMSCommLib.AxMSComm()
        Me.lbNotch = New System.Windows.Forms.ListBox()
        Me.lbErrors = New System.Windows.Forms.ListBox()
        CType(Me.AxMSComm1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFileOpen, Me.mnuJump, Me.mnuRestart, Me.mnuFileColse, Me.MenuItem2, Me.mnuViewer, Me.MenuItem5, Me.mnuOption, Me.mnuConfigDisplay, Me.MenuItem10, Me.mnuAbout, Me.MenuItem15, Me.mnuExit})
        Me.ContextMenu1.RightToLeft = CType(resources.GetObject("ContextMenu1.RightToLeft"), System.Windows.Forms.RightToLeft)
        '
        'mnuFileOpen
        '
        Me.mnuFileOpen.Enabled = CType(resources.GetObject("mnuFileOpen.Enabled"), Boolean)
        Me.mnuFileOpen.Index = 0
        Me.mnuFileOpen.Shortcut = CType(resources.GetObject("mnuFileOpen.Shortcut"), System.Windows.Forms.Shortcut)
        Me.mnuFileOpen.ShowShortcut = CType(resources.GetObject("mnuFileOpen.ShowShortcut"), Boolean)
        Me.mnuFileOpen.Text = resources.GetString("mnuFileOpen.Text")
        Me.mnuFileOpen.Visible = CType(resources.GetObject("mnuFileOpen.Visible"), Boolean)
        '
        'mnuJump
        '
        Me.mnuJump.Enabled = CType(resources.GetObject("mnuJump.Enabled"), Boolean)
        Me.mnuJump.Index = 1
        Me.mnuJump.Shortcut = CType(resources.GetObject("mnuJump.Shortcut"), System.Windows.Forms.Shortcut)
        Me.mnuJump.ShowShortcut = CType(resources.GetObject("mnuJump.ShowShortcut"), Boolean)
        Me.mnuJump.Text = resources.GetString("mnuJump.Text")
        Me.mnuJump.Visible = CType(resources.GetObject("mnuJump.Visible"), Boolean)
        '
        'mnuRestart
        '
        Me.mnuRestart.Enabled = CType(resources.GetObject("mnuRestart.Enabled"), Boolean)
        Me.mnuRestart.Index = 2
        Me.mnuRestart.Shortcut = CType(resources.GetObject("mnuRestart.Shortcut"), System.Windows.Forms.Shortcut)
        Me.mnuRestart.ShowShortcut = CType(resources.GetObject("mnuRestart.ShowShortcut"), Boolean)
        Me.mnuRestart.Text = resources.GetString("mnuRestart.Text")
        Me.mnuRestart.Visible = CType(resources.GetObject("mnuRestart.Visible"), Boolean)
        '
        'mnuFileColse
        '
        Me.mnuFileColse.Enabled = CType(resources.GetObject("mnuFileColse.Enabled"), Boolean)
        Me.mnuFileColse.Index = 3
        Me.mnuFileColse.Shortcut = CType(resources.GetObject("mnuFileColse.Shortcut"), System.Windows.Forms.Shortcut)
        Me.mnuFileColse.ShowShortcut = CType(resources.GetObject("mnuFileColse.ShowShortcut"), Boolean)
        Me.mnuFileColse.Text = resources.GetString("mnuFileColse.Text")
        Me.mnuFileColse.Visible = CType(resources.GetObject("mnuFileColse.Visible"), Boolean)
        '
        'MenuItem2
        '
        Me.MenuItem2.Enabled = CType(resources.GetObject("MenuItem2.Enabled"), Boolean)
        Me.MenuItem2.Index = 4
        Me.MenuItem2.Shortcut = CType(resources.GetObject("MenuItem2.Shortcut"), System.Windows.Forms.Shortcut)
        Me.MenuItem2.ShowShortcut = CType(resources.GetObject("MenuItem2.ShowShortcut"), Boolean)
        Me.MenuItem2.Text = resources.GetString("MenuItem2.Text")
        Me.MenuItem2.Visible = CType(resources.GetObject("MenuItem2.Visible"), Boolean)
        '
        'mnuViewer
        '
        Me.mnuViewer.Enabled = CType(resources.GetObject("mnuViewer.Enabled"), Boolean)
        Me.mnuViewer.Index = 5
        Me.mnuViewer.Shortcut = CType(resources.GetObject("mnuViewer.Shortcut"), System.Windows.Forms.Shortcut)
        Me.mnuViewer.ShowShortcut = CType(resources.GetObject("mnuViewer.ShowShortcut"), Boolean)
        Me.mnuViewer.Text = resources.GetString("mnuViewer.Text")
        Me.mnuViewer.Visible = CType(resources.GetObject("mnuViewer.Visible"), Boolean)
        '
        'MenuItem5
        '
        Me.MenuItem5.Enabled = CType(resources.GetObject("MenuItem5.Enabled"), Boolean)
        Me.MenuItem5.Index = 6
        Me.MenuItem5.Shortcut = CType(resources.GetObject("MenuItem5.Shortcut"), System.Windows.Forms.Shortcut)
        Me.MenuItem5.ShowShortcut = CType(resources.GetObject("MenuItem5.ShowShortcut"), Boolean)
        Me.MenuItem5.Text = resources.GetString("MenuItem5.Text")
        Me.MenuItem5.Visible = CType(resources.GetObject("MenuItem5.Visible"), Boolean)
        '
        'mnuOption
        '
        Me.mnuOption.Enabled = CType(resources.GetObject("mnuOption.Enabled"), Boolean)
        Me.mnuOption.Index = 7
        Me.mnuOption.Shortcut = CType(resources.GetObject("mnuOption.Shortcut"), System.Windows.Forms.Shortcut)
        Me.mnuOption.ShowShortcut = CType(resources.GetObject("mnuOption.ShowShortcut"), Boolean)
        Me.mnuOption.Text = resources.GetString("mnuOption.Text")
        Me.mnuOption.Visible = CType(resources.GetObject("mnuOption.Visible"), Boolean)
        '
        'mnuConfigDisplay
        '
        Me.mnuConfigDisplay.Enabled = CType(resources.GetObject("mnuConfigDisplay.Enabled"), Boolean)
        Me.mnuConfigDisplay.Index = 8
        Me.mnuConfigDisplay.Shortcut = CType(resources.GetObject("mnuConfigDisplay.Shortcut"), System.Windows.Forms.Shortcut)
        Me.mnuConfigDisplay.ShowShortcut = CType(resources.GetObject("mnuConfigDisplay.ShowShortcut"), Boolean)
        Me.mnuConfigDisplay.Text = resources.GetString("mnuConfigDisplay.Text")
        Me.mnuConfigDisplay.Visible = CType(resources.GetObject("mnuConfigDisplay.Visible"), Boolean)
        '
        'MenuItem10
        '
        Me.MenuItem10.Enabled = CType(resources.GetObject("MenuItem10.Enabled"), Boolean)
        Me.MenuItem10.Index = 9
        Me.MenuItem10.Shortcut = CType(resources.GetObject("MenuItem10.Shortcut"), System.Windows.Forms.Shortcut)
        Me.MenuItem10.ShowShortcut = CType(resources.GetObject("MenuItem10.ShowShortcut"), Boolean)
        Me.MenuItem10.Text = resources.GetString("MenuItem10.Text")
        Me.MenuItem10.Visible = CType(resources.GetObject("MenuItem10.Visible"), Boolean)
        '
        'mnuAbout
        '
        Me.mnuAbout.Enabled = CType(resources.GetObject("mnuAbout.Enabled"), Boolean)
        Me.mnuAbout.Index = 10
        Me.mnuAbout.Shortcut = CType(resources.GetObject("mnuAbout.Shortcut"), System.Windows.Forms.Shortcut)
        Me.mnuAbout.ShowShortcut = CType(resources.GetObject("mnuAbout.ShowShortcut"), Boolean)
        Me.mnuAbout.Text = resources.GetString("mnuAbout.Text")
        Me.mnuAbout.Visible = CType(resources.GetObject("mnuAbout.Visible"), Boolean)
        '
        'MenuItem15
        '
        Me.MenuItem15.Enabled = CType(resources.GetObject("MenuItem15.Enabled"), Boolean)
        Me.MenuItem15.Index = 11
        Me.MenuItem15.Shortcut = CType(resources.GetObject("MenuItem15.Shortcut"), System.Windows.Forms.Shortcut)
        Me.MenuItem15.ShowShortcut = CType(resources.GetObject("MenuItem15.ShowShortcut"), Boolean)
        Me.MenuItem15.Text = resources.GetString("MenuItem15.Text")
        Me.MenuItem15.Visible = CType(resources.GetObject("MenuItem15.Visible"), Boolean)
        '
        'mnuExit
        '
        Me.mnuExit.Enabled = CType(resources.GetObject("mnuExit.Enabled"), Boolean)
        Me.mnuExit.Index = 12
        Me.mnuExit.Shortcut = CType(resources.GetObject("mnuExit.Shortcut"), System.Windows.Forms.Shortcut)
        Me.mnuExit.ShowShortcut = CType(resources.GetObject("mnuExit.ShowShortcut"), Boolean)
        Me.mnuExit.Text = resources.GetString("mnuExit.Text")
        Me.mnuExit.Visible = CType(resources.GetObject("mnuExit.Visible"), Boolean)
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = resources.GetString("OpenFileDialog1.Filter")
        Me.OpenFileDialog1.Title = resources.GetString("OpenFileDialog1.Title")
        '
        'AxMSComm1
        '
        Me.AxMSComm1.AccessibleDescription = CType(resources.GetObject("AxMSComm1.AccessibleDescription"), String)
        Me.AxMSComm1.AccessibleName = CType(resources.GetObject("AxMSComm1.AccessibleName"), String)
        Me.AxMSComm1.Anchor = CType(resources.GetObject("AxMSComm1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.AxMSComm1.BackgroundImage = CType(resources.GetObject("AxMSComm1.BackgroundImage"), System.Drawing.Image)
        Me.AxMSComm1.Dock = CType(resources.GetObject("AxMSComm1.Dock"), System.Windows.Forms.DockStyle)
        Me.AxMSComm1.Enabled = CType(resources.GetObject("AxMSComm1.Enabled"), Boolean)
        Me.AxMSComm1.Font = CType(resources.GetObject("AxMSComm1.Font"), System.Drawing.Font)
        Me.AxMSComm1.ImeMode = CType(resources.GetObject("AxMSComm1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.AxMSComm1.Location = CType(resources.GetObject("AxMSComm1.Location"), System.Drawing.Point)
        Me.AxMSComm1.Name = "AxMSComm1"
        Me.AxMSComm1.OcxState = CType(resources.GetObject("AxMSComm1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxMSComm1.RightToLeft = CType(resources.GetObject("AxMSComm1.RightToLeft"), Boolean)
        Me.AxMSComm1.Size = CType(resources.GetObject("AxMSComm1.Size"), System.Drawing.Size)
        Me.AxMSComm1.TabIndex = CType(resources.GetObject("AxMSComm1.TabIndex"), Integer)
        Me.AxMSComm1.Text = resources.GetString("AxMSComm1.Text")
        Me.AxMSComm1.Visible = CType(resources.GetObject("AxMSComm1.Visible"), Boolean)
        '
        'lbNotch
        '
        Me.lbNotch.AccessibleDescription = CType(resources.GetObject("lbNotch.AccessibleDescription"), String)
        Me.lbNotch.AccessibleName = CType(resources.GetObject("lbNotch.AccessibleName"), String)
        Me.lbNotch.Anchor = CType(resources.GetObject("lbNotch.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lbNotch.BackgroundImage = CType(resources.GetObject("lbNotch.BackgroundImage"), System.Drawing.Image)
        Me.lbNotch.ColumnWidth = CType(resources.GetObject("lbNotch.ColumnWidth"), Integer)
        Me.lbNotch.Dock = CType(resources.GetObject("lbNotch.Dock"), System.Windows.Forms.DockStyle)
        Me.lbNotch.Enabled = CType(resources.GetObject("lbNotch.Enabled"), Boolean)
        Me.lbNotch.Font = CType(resources.GetObject("lbNotch.Font"), System.Drawing.Font)
        Me.lbNotch.HorizontalExtent = CType(resources.GetObject("lbNotch.HorizontalExtent"), Integer)
        Me.lbNotch.HorizontalScrollbar = CType(resources.GetObject("lbNotch.HorizontalScrollbar"), Boolean)
        Me.lbNotch.ImeMode = CType(resources.GetObject("lbNotch.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lbNotch.IntegralHeight = CType(resources.GetObject("lbNotch.IntegralHeight"), Boolean)
        Me.lbNotch.ItemHeight = CType(resources.GetObject("lbNotch.ItemHeight"), Integer)
        Me.lbNotch.Items.AddRange(New Object() {resources.GetString("lbNotch.Items.Items"), resources.GetString("lbNotch.Items.Items1"), resources.GetString("lbNotch.Items.Items2"), resources.GetString("lbNotch.Items.Items3"), resources.GetString("lbNotch.Items.Items4"), resources.GetString("lbNotch.Items.Items5"), resources.GetString("lbNotch.Items.Items6"), resources.GetString("lbNotch.Items.Items7"), resources.GetString("lbNotch.Items.Items8"), resources.GetString("lbNotch.Items.Items9"), resources.GetString("lbNotch.Items.Items10")})
        Me.lbNotch.Location = CType(resources.GetObject("lbNotch.Location"), System.Drawing.Point)
        Me.lbNotch.Name = "lbNotch"
        Me.lbNotch.RightToLeft = CType(resources.GetObject("lbNotch.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lbNotch.ScrollAlwaysVisible = CType(resources.GetObject("lbNotch.ScrollAlwaysVisible"), Boolean)
        Me.lbNotch.Size = CType(resources.GetObject("lbNotch.Size"), System.Drawing.Size)
        Me.lbNotch.TabIndex = CType(resources.GetObject("lbNotch.TabIndex"), Integer)
        Me.lbNotch.Visible = CType(resources.GetObject("lbNotch.Visible"), Boolean)
        '
        'lbErrors
        '
        Me.lbErrors.AccessibleDescription = CType(resources.GetObject("lbErrors.AccessibleDescription"), String)
        Me.lbErrors.AccessibleName = CType(resources.GetObject("lbErrors.AccessibleName"), String)
        Me.lbErrors.Anchor = CType(resources.GetObject("lbErrors.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.lbErrors.BackgroundImage = CType(resources.GetObject("lbErrors.BackgroundImage"), System.Drawing.Image)
        Me.lbErrors.ColumnWidth = CType(resources.GetObject("lbErrors.ColumnWidth"), Integer)
        Me.lbErrors.Dock = CType(resources.GetObject("lbErrors.Dock"), System.Windows.Forms.DockStyle)
        Me.lbErrors.Enabled = CType(resources.GetObject("lbErrors.Enabled"), Boolean)
        Me.lbErrors.Font = CType(resources.GetObject("lbErrors.Font"), System.Drawing.Font)
        Me.lbErrors.HorizontalExtent = CType(resources.GetObject("lbErrors.HorizontalExtent"), Integer)
        Me.lbErrors.HorizontalScrollbar = CType(resources.GetObject("lbErrors.HorizontalScrollbar"), Boolean)
        Me.lbErrors.ImeMode = CType(resources.GetObject("lbErrors.ImeMode"), System.Windows.Forms.ImeMode)
        Me.lbErrors.IntegralHeight = CType(resources.GetObject("lbErrors.IntegralHeight"), Boolean)
        Me.lbErrors.ItemHeight = CType(resources.GetObject("lbErrors.ItemHeight"), Integer)
        Me.lbErrors.Items.AddRange(New Object() {resources.GetString("lbErrors.Items.Items"), resources.GetString("lbErrors.Items.Items1"), resources.GetString("lbErrors.Items.Items2"), resources.GetString("lbErrors.Items.Items3"), resources.GetString("lbErrors.Items.Items4"), resources.GetString("lbErrors.Items.Items5")})
        Me.lbErrors.Location = CType(resources.GetObject("lbErrors.Location"), System.Drawing.Point)
        Me.lbErrors.Name = "lbErrors"
        Me.lbErrors.RightToLeft = CType(resources.GetObject("lbErrors.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.lbErrors.ScrollAlwaysVisible = CType(resources.GetObject("lbErrors.ScrollAlwaysVisible"), Boolean)
        Me.lbErrors.Size = CType(resources.GetObject("lbErrors.Size"), System.Drawing.Size)
        Me.lbErrors.TabIndex = CType(resources.GetObject("lbErrors.TabIndex"), Integer)
        Me.lbErrors.Visible = CType(resources.GetObject("lbErrors.Visible"), Boolean)
        '
        'CMainForm
        '
        Me.AccessibleDescription = CType(resources.GetObject("$this.AccessibleDescription"), String)
        Me.AccessibleName = CType(resources.GetObject("$this.AccessibleName"), String)
        Me.AllowDrop = True
        Me.Anchor = CType(resources.GetObject("$this.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.AutoScaleBaseSize = CType(resources.GetObject("$this.AutoScaleBaseSize"), System.Drawing.Size)
        Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
        Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
        Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
        Me.BackColor = System.Drawing.Color.Black
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = CType(resources.GetObject("$this.ClientSize"), System.Drawing.Size)
        Me.ContextMenu = Me.ContextMenu1
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lbNotch, Me.lbErrors, Me.AxMSComm1})
        Me.Dock = CType(resources.GetObject("$this.Dock"), System.Windows.Forms.DockStyle)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.KeyPreview = True
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximizeBox = False
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "CMainForm"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.Visible = CType(resources.GetObject("$this.Visible"), Boolean)
        CType(Me.AxMSComm1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

    ''' <summary>
    ''' Stores the string in _reqestPath exactly as given, with no check, so Nothing or an empty
    ''' path is kept as is.
    ''' </summary>
    Public Property RoutePath() As String
        Get
            Return _reqestPath
        End Get
        Set(ByVal Value As String)
            _reqestPath = Value
        End Set
    End Property

    ''' <summary>
    ''' Chooses the border and the m_rc size from the display config, then creates the device on
    ''' this form's handle; a failed device shows a message and returns False.
    ''' </summary>
    Private Function InitD3d() As Boolean
        m_Fullscreen = SharedForm.DisplayConfig.Fullscreen

        If m_Fullscreen Then
            ' In fullscreen, m_rc takes the configured resolution but ClientSize is left
            ' unchanged.
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
            m_rc.Right = SharedForm.DisplayConfig.Resolution.X
            m_rc.Bottom = SharedForm.DisplayConfig.Resolution.Y
            m_bpp = SharedForm.DisplayConfig.ColorDepth
        Else
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
            ' The window is always 640x480. Only fullscreen uses the configured resolution and
            ' colour depth.
            m_rc.Right = 640
            m_rc.Bottom = 480
            Me.ClientSize = New System.Drawing.Size(m_rc.Right, m_rc.Bottom)
        End If

        If Not createDevice(Me.Handle) Then
            ' Error texts come from lbErrors items by index, so reordering those items changes
            ' which message appears.
            System.Windows.Forms.MessageBox.Show(CStr(lbErrors.Items.Item(DialogTexts.D3drmError)), APPTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        Return True

    End Function
    ''' <summary>
    ''' Startup runs in order: menu visibility, DirectDraw, the 3D device, the viewport, then
    ''' DirectSound.
    ''' </summary>
    Private Sub CMainForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        setupMenuVisible()

        ' createDirectDraw runs once, even when InitD3d is retried below.
        createDirectDraw()
        Dim b As Boolean
        Try
            ' If the device reports NotImplementedException, the form retries in a window and
            ' saves that choice, with ShowWhenStart set, so later starts do not try fullscreen
            ' again.
            b = InitD3d()
        Catch ex As NotImplementedException
            ' InitD3d reads Fullscreen from the config again, so the retry is windowed only
            ' because the config is changed to False below.
            m_Fullscreen = False
#If DEBUG Then
            ' Only debug builds show the full exception.
            System.Windows.Forms.MessageBox.Show(ex.ToString)
#End If
            System.Windows.Forms.MessageBox.Show(CStr(lbErrors.Items.Item(DialogTexts.InvalidResolution)), APPTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            SharedForm.DisplayConfig.Fullscreen = False
            SharedForm.DisplayConfig.ShowWhenStart = True
            ' This retry is outside the Try, so a second NotImplementedException leaves Load
            ' unhandled.
            b = InitD3d()
        End Try

        ' If no device was created, sound setup is skipped.
        If Not b Then
            Return
        End If

        ' Reached only when a device was created.
        m_rmViewport.SetBack(1200)


        'DirectSound初期化
        CDsWave.McDsLib = New CDirectSound(CD3dForm.Dx7)
        ' A zero result shows the error, but SetFormat still runs.
        If CDsWave.McDsLib.Init(Me.Handle, DxVBLib.CONST_DSSCLFLAGS.DSSCL_PRIORITY) = 0 Then
            System.Windows.Forms.MessageBox.Show(CStr(lbErrors.Items.Item(DialogTexts.DsoundError)), APPTITLE, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
        ' 44100 Hz, 16-bit, stereo.
        CDsWave.McDsLib.SetFormat(44100, 16, 2)



    End Sub

    ''' <summary>
    ''' Shutdown frees the visual, logo, text panel and sound before cleanUp, then closes the serial
    ''' port and deletes temporary files.
    ''' </summary>
    Private Sub CMainForm_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        m_trainFrame.DeleteVisual(_mbBack)

        bgLogo.Dispose()
        _textPanel.Dispose()

        CDsWave.McDsLib.CleanUp()
        cleanUp()

        ' The port is closed only if it is open.
        If AxMSComm1.PortOpen Then
            AxMSComm1.PortOpen = False
        End If
        deleteTempFiles()

        ' _working is cleared only after every release step above has run.
        _working = False

    End Sub

End Class
