Partial Public Class CKeyAssign
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart3()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CKeyAssign))
        '
        'Label14
        '
        Me.Label14.ImeMode = CType(resources.GetObject("Label14.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label14.Location = CType(resources.GetObject("Label14.Location"), System.Drawing.Point)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = CType(resources.GetObject("Label14.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label14.Size = CType(resources.GetObject("Label14.Size"), System.Drawing.Size)
        Me.Label14.TabIndex = CType(resources.GetObject("Label14.TabIndex"), Integer)
        Me.Label14.Text = resources.GetString("Label14.Text")
        Me.Label14.TextAlign = CType(resources.GetObject("Label14.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label14.Visible = CType(resources.GetObject("Label14.Visible"), Boolean)
        '
        'Label15
        '
        Me.Label15.AccessibleDescription = CType(resources.GetObject("Label15.AccessibleDescription"), String)
        Me.Label15.AccessibleName = CType(resources.GetObject("Label15.AccessibleName"), String)
        Me.Label15.Anchor = CType(resources.GetObject("Label15.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label15.AutoSize = CType(resources.GetObject("Label15.AutoSize"), Boolean)
        Me.Label15.Dock = CType(resources.GetObject("Label15.Dock"), System.Windows.Forms.DockStyle)
        Me.Label15.Enabled = CType(resources.GetObject("Label15.Enabled"), Boolean)
        Me.Label15.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label15.Font = CType(resources.GetObject("Label15.Font"), System.Drawing.Font)
        Me.Label15.Image = CType(resources.GetObject("Label15.Image"), System.Drawing.Image)
        Me.Label15.ImageAlign = CType(resources.GetObject("Label15.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label15.ImageIndex = CType(resources.GetObject("Label15.ImageIndex"), Integer)
        Me.Label15.ImeMode = CType(resources.GetObject("Label15.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label15.Location = CType(resources.GetObject("Label15.Location"), System.Drawing.Point)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = CType(resources.GetObject("Label15.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label15.Size = CType(resources.GetObject("Label15.Size"), System.Drawing.Size)
        Me.Label15.TabIndex = CType(resources.GetObject("Label15.TabIndex"), Integer)
        Me.Label15.Text = resources.GetString("Label15.Text")
        Me.Label15.TextAlign = CType(resources.GetObject("Label15.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label15.Visible = CType(resources.GetObject("Label15.Visible"), Boolean)
        '
        'btnHorn1
        '
        Me.btnHorn1.AccessibleDescription = CType(resources.GetObject("btnHorn1.AccessibleDescription"), String)
        Me.btnHorn1.AccessibleName = CType(resources.GetObject("btnHorn1.AccessibleName"), String)
        Me.btnHorn1.Anchor = CType(resources.GetObject("btnHorn1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnHorn1.BackgroundImage = CType(resources.GetObject("btnHorn1.BackgroundImage"), System.Drawing.Image)
        Me.btnHorn1.Dock = CType(resources.GetObject("btnHorn1.Dock"), System.Windows.Forms.DockStyle)
        Me.btnHorn1.Enabled = CType(resources.GetObject("btnHorn1.Enabled"), Boolean)
        Me.btnHorn1.FlatStyle = CType(resources.GetObject("btnHorn1.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.btnHorn1.Font = CType(resources.GetObject("btnHorn1.Font"), System.Drawing.Font)
        Me.btnHorn1.Image = CType(resources.GetObject("btnHorn1.Image"), System.Drawing.Image)
        Me.btnHorn1.ImageAlign = CType(resources.GetObject("btnHorn1.ImageAlign"), System.Drawing.ContentAlignment)
        Me.btnHorn1.ImageIndex = CType(resources.GetObject("btnHorn1.ImageIndex"), Integer)
        Me.btnHorn1.ImeMode = CType(resources.GetObject("btnHorn1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.btnHorn1.Location = CType(resources.GetObject("btnHorn1.Location"), System.Drawing.Point)
        Me.btnHorn1.Name = "btnHorn1"
        Me.btnHorn1.RightToLeft = CType(resources.GetObject("btnHorn1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.btnHorn1.Size = CType(resources.GetObject("btnHorn1.Size"), System.Drawing.Size)
        Me.btnHorn1.TabIndex = CType(resources.GetObject("btnHorn1.TabIndex"), Integer)
        Me.btnHorn1.Tag = "horn1"
        Me.btnHorn1.Text = resources.GetString("btnHorn1.Text")
        Me.btnHorn1.TextAlign = CType(resources.GetObject("btnHorn1.TextAlign"), System.Drawing.ContentAlignment)
        Me.btnHorn1.Visible = CType(resources.GetObject("btnHorn1.Visible"), Boolean)
        '
        'btnHorn0
        '
        Me.btnHorn0.AccessibleDescription = CType(resources.GetObject("btnHorn0.AccessibleDescription"), String)
        Me.btnHorn0.AccessibleName = CType(resources.GetObject("btnHorn0.AccessibleName"), String)
        Me.btnHorn0.Anchor = CType(resources.GetObject("btnHorn0.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnHorn0.BackgroundImage = CType(resources.GetObject("btnHorn0.BackgroundImage"), System.Drawing.Image)
        Me.btnHorn0.Dock = CType(resources.GetObject("btnHorn0.Dock"), System.Windows.Forms.DockStyle)
        Me.btnHorn0.Enabled = CType(resources.GetObject("btnHorn0.Enabled"), Boolean)
        Me.btnHorn0.FlatStyle = CType(resources.GetObject("btnHorn0.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.btnHorn0.Font = CType(resources.GetObject("btnHorn0.Font"), System.Drawing.Font)
        Me.btnHorn0.Image = CType(resources.GetObject("btnHorn0.Image"), System.Drawing.Image)
        Me.btnHorn0.ImageAlign = CType(resources.GetObject("btnHorn0.ImageAlign"), System.Drawing.ContentAlignment)
        Me.btnHorn0.ImageIndex = CType(resources.GetObject("btnHorn0.ImageIndex"), Integer)
        Me.btnHorn0.ImeMode = CType(resources.GetObject("btnHorn0.ImeMode"), System.Windows.Forms.ImeMode)
        Me.btnHorn0.Location = CType(resources.GetObject("btnHorn0.Location"), System.Drawing.Point)
        Me.btnHorn0.Name = "btnHorn0"
        Me.btnHorn0.RightToLeft = CType(resources.GetObject("btnHorn0.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.btnHorn0.Size = CType(resources.GetObject("btnHorn0.Size"), System.Drawing.Size)
        Me.btnHorn0.TabIndex = CType(resources.GetObject("btnHorn0.TabIndex"), Integer)
        Me.btnHorn0.Tag = "horn0"
        Me.btnHorn0.Text = resources.GetString("btnHorn0.Text")
        Me.btnHorn0.TextAlign = CType(resources.GetObject("btnHorn0.TextAlign"), System.Drawing.ContentAlignment)
        Me.btnHorn0.Visible = CType(resources.GetObject("btnHorn0.Visible"), Boolean)
        '
        'Label16
        '
        Me.Label16.AccessibleDescription = CType(resources.GetObject("Label16.AccessibleDescription"), String)
        Me.Label16.AccessibleName = CType(resources.GetObject("Label16.AccessibleName"), String)
        Me.Label16.Anchor = CType(resources.GetObject("Label16.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label16.AutoSize = CType(resources.GetObject("Label16.AutoSize"), Boolean)
        Me.Label16.Dock = CType(resources.GetObject("Label16.Dock"), System.Windows.Forms.DockStyle)
        Me.Label16.Enabled = CType(resources.GetObject("Label16.Enabled"), Boolean)
        Me.Label16.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label16.Font = CType(resources.GetObject("Label16.Font"), System.Drawing.Font)
        Me.Label16.Image = CType(resources.GetObject("Label16.Image"), System.Drawing.Image)
        Me.Label16.ImageAlign = CType(resources.GetObject("Label16.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label16.ImageIndex = CType(resources.GetObject("Label16.ImageIndex"), Integer)
        Me.Label16.ImeMode = CType(resources.GetObject("Label16.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label16.Location = CType(resources.GetObject("Label16.Location"), System.Drawing.Point)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = CType(resources.GetObject("Label16.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label16.Size = CType(resources.GetObject("Label16.Size"), System.Drawing.Size)
        Me.Label16.TabIndex = CType(resources.GetObject("Label16.TabIndex"), Integer)
        Me.Label16.Text = resources.GetString("Label16.Text")
        Me.Label16.TextAlign = CType(resources.GetObject("Label16.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label16.Visible = CType(resources.GetObject("Label16.Visible"), Boolean)
        '
        'btnHorn2
        '
        Me.btnHorn2.AccessibleDescription = CType(resources.GetObject("btnHorn2.AccessibleDescription"), String)
        Me.btnHorn2.AccessibleName = CType(resources.GetObject("btnHorn2.AccessibleName"), String)
        Me.btnHorn2.Anchor = CType(resources.GetObject("btnHorn2.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnHorn2.BackgroundImage = CType(resources.GetObject("btnHorn2.BackgroundImage"), System.Drawing.Image)
        Me.btnHorn2.Dock = CType(resources.GetObject("btnHorn2.Dock"), System.Windows.Forms.DockStyle)
        Me.btnHorn2.Enabled = CType(resources.GetObject("btnHorn2.Enabled"), Boolean)
        Me.btnHorn2.FlatStyle = CType(resources.GetObject("btnHorn2.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.btnHorn2.Font = CType(resources.GetObject("btnHorn2.Font"), System.Drawing.Font)
        Me.btnHorn2.Image = CType(resources.GetObject("btnHorn2.Image"), System.Drawing.Image)
        Me.btnHorn2.ImageAlign = CType(resources.GetObject("btnHorn2.ImageAlign"), System.Drawing.ContentAlignment)
        Me.btnHorn2.ImageIndex = CType(resources.GetObject("btnHorn2.ImageIndex"), Integer)
        Me.btnHorn2.ImeMode = CType(resources.GetObject("btnHorn2.ImeMode"), System.Windows.Forms.ImeMode)
        Me.btnHorn2.Location = CType(resources.GetObject("btnHorn2.Location"), System.Drawing.Point)
        Me.btnHorn2.Name = "btnHorn2"
        Me.btnHorn2.RightToLeft = CType(resources.GetObject("btnHorn2.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.btnHorn2.Size = CType(resources.GetObject("btnHorn2.Size"), System.Drawing.Size)
        Me.btnHorn2.TabIndex = CType(resources.GetObject("btnHorn2.TabIndex"), Integer)
        Me.btnHorn2.Tag = "horn2"
        Me.btnHorn2.Text = resources.GetString("btnHorn2.Text")
        Me.btnHorn2.TextAlign = CType(resources.GetObject("btnHorn2.TextAlign"), System.Drawing.ContentAlignment)
        Me.btnHorn2.Visible = CType(resources.GetObject("btnHorn2.Visible"), Boolean)
        '
        'Label17
        '
        Me.Label17.AccessibleDescription = CType(resources.GetObject("Label17.AccessibleDescription"), String)
        Me.Label17.AccessibleName = CType(resources.GetObject("Label17.AccessibleName"), String)
        Me.Label17.Anchor = CType(resources.GetObject("Label17.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label17.AutoSize = CType(resources.GetObject("Label17.AutoSize"), Boolean)
        Me.Label17.Dock = CType(resources.GetObject("Label17.Dock"), System.Windows.Forms.DockStyle)
        Me.Label17.Enabled = CType(resources.GetObject("Label17.Enabled"), Boolean)
        Me.Label17.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label17.Font = CType(resources.GetObject("Label17.Font"), System.Drawing.Font)
        Me.Label17.Image = CType(resources.GetObject("Label17.Image"), System.Drawing.Image)
        Me.Label17.ImageAlign = CType(resources.GetObject("Label17.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label17.ImageIndex = CType(resources.GetObject("Label17.ImageIndex"), Integer)
        Me.Label17.ImeMode = CType(resources.GetObject("Label17.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label17.Location = CType(resources.GetObject("Label17.Location"), System.Drawing.Point)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = CType(resources.GetObject("Label17.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label17.Size = CType(resources.GetObject("Label17.Size"), System.Drawing.Size)
        Me.Label17.TabIndex = CType(resources.GetObject("Label17.TabIndex"), Integer)
        Me.Label17.Text = resources.GetString("Label17.Text")
        Me.Label17.TextAlign = CType(resources.GetObject("Label17.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label17.Visible = CType(resources.GetObject("Label17.Visible"), Boolean)
        '
        'btnConst
        '
        Me.btnConst.AccessibleDescription = CType(resources.GetObject("btnConst.AccessibleDescription"), String)
        Me.btnConst.AccessibleName = CType(resources.GetObject("btnConst.AccessibleName"), String)
        Me.btnConst.Anchor = CType(resources.GetObject("btnConst.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnConst.BackgroundImage = CType(resources.GetObject("btnConst.BackgroundImage"), System.Drawing.Image)
        Me.btnConst.Dock = CType(resources.GetObject("btnConst.Dock"), System.Windows.Forms.DockStyle)
        Me.btnConst.Enabled = CType(resources.GetObject("btnConst.Enabled"), Boolean)
        Me.btnConst.FlatStyle = CType(resources.GetObject("btnConst.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.btnConst.Font = CType(resources.GetObject("btnConst.Font"), System.Drawing.Font)
        Me.btnConst.Image = CType(resources.GetObject("btnConst.Image"), System.Drawing.Image)
        Me.btnConst.ImageAlign = CType(resources.GetObject("btnConst.ImageAlign"), System.Drawing.ContentAlignment)
        Me.btnConst.ImageIndex = CType(resources.GetObject("btnConst.ImageIndex"), Integer)
        Me.btnConst.ImeMode = CType(resources.GetObject("btnConst.ImeMode"), System.Windows.Forms.ImeMode)
        Me.btnConst.Location = CType(resources.GetObject("btnConst.Location"), System.Drawing.Point)
        Me.btnConst.Name = "btnConst"
        Me.btnConst.RightToLeft = CType(resources.GetObject("btnConst.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.btnConst.Size = CType(resources.GetObject("btnConst.Size"), System.Drawing.Size)
        Me.btnConst.TabIndex = CType(resources.GetObject("btnConst.TabIndex"), Integer)
        Me.btnConst.Tag = "constspd"
        Me.btnConst.Text = resources.GetString("btnConst.Text")
        Me.btnConst.TextAlign = CType(resources.GetObject("btnConst.TextAlign"), System.Drawing.ContentAlignment)
        Me.btnConst.Visible = CType(resources.GetObject("btnConst.Visible"), Boolean)
        '
        'TabControl1
        '
        Me.TabControl1.AccessibleDescription = CType(resources.GetObject("TabControl1.AccessibleDescription"), String)
        Me.TabControl1.AccessibleName = CType(resources.GetObject("TabControl1.AccessibleName"), String)
        Me.TabControl1.Alignment = CType(resources.GetObject("TabControl1.Alignment"), System.Windows.Forms.TabAlignment)
        Me.TabControl1.Anchor = CType(resources.GetObject("TabControl1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Appearance = CType(resources.GetObject("TabControl1.Appearance"), System.Windows.Forms.TabAppearance)
        Me.TabControl1.BackgroundImage = CType(resources.GetObject("TabControl1.BackgroundImage"), System.Drawing.Image)
        Me.TabControl1.Controls.AddRange(New System.Windows.Forms.Control() {Me.tabMascon, Me.tabSw, Me.tabView})
        Me.TabControl1.Dock = CType(resources.GetObject("TabControl1.Dock"), System.Windows.Forms.DockStyle)
        Me.TabControl1.Enabled = CType(resources.GetObject("TabControl1.Enabled"), Boolean)
        Me.TabControl1.Font = CType(resources.GetObject("TabControl1.Font"), System.Drawing.Font)
        Me.TabControl1.ImeMode = CType(resources.GetObject("TabControl1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TabControl1.ItemSize = CType(resources.GetObject("TabControl1.ItemSize"), System.Drawing.Size)
        Me.TabControl1.Location = CType(resources.GetObject("TabControl1.Location"), System.Drawing.Point)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.Padding = CType(resources.GetObject("TabControl1.Padding"), System.Drawing.Point)
        Me.TabControl1.RightToLeft = CType(resources.GetObject("TabControl1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.ShowToolTips = CType(resources.GetObject("TabControl1.ShowToolTips"), Boolean)
        Me.TabControl1.Size = CType(resources.GetObject("TabControl1.Size"), System.Drawing.Size)
        Me.TabControl1.TabIndex = CType(resources.GetObject("TabControl1.TabIndex"), Integer)
        Me.TabControl1.Text = resources.GetString("TabControl1.Text")
        Me.TabControl1.Visible = CType(resources.GetObject("TabControl1.Visible"), Boolean)
        '
        'tabMascon
        '
        Me.tabMascon.AccessibleDescription = CType(resources.GetObject("tabMascon.AccessibleDescription"), String)
        Me.tabMascon.AccessibleName = CType(resources.GetObject("tabMascon.AccessibleName"), String)
        Me.tabMascon.Anchor = CType(resources.GetObject("tabMascon.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.tabMascon.AutoScroll = CType(resources.GetObject("tabMascon.AutoScroll"), Boolean)
        Me.tabMascon.AutoScrollMargin = CType(resources.GetObject("tabMascon.AutoScrollMargin"), System.Drawing.Size)
        Me.tabMascon.AutoScrollMinSize = CType(resources.GetObject("tabMascon.AutoScrollMinSize"), System.Drawing.Size)
        Me.tabMascon.BackgroundImage = CType(resources.GetObject("tabMascon.BackgroundImage"), System.Drawing.Image)
        Me.tabMascon.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox2, Me.GroupBox4, Me.GroupBox3, Me.chkRet, Me.GroupBox1})
        Me.tabMascon.Dock = CType(resources.GetObject("tabMascon.Dock"), System.Windows.Forms.DockStyle)
        Me.tabMascon.Enabled = CType(resources.GetObject("tabMascon.Enabled"), Boolean)
        Me.tabMascon.Font = CType(resources.GetObject("tabMascon.Font"), System.Drawing.Font)
        Me.tabMascon.ImageIndex = CType(resources.GetObject("tabMascon.ImageIndex"), Integer)
        Me.tabMascon.ImeMode = CType(resources.GetObject("tabMascon.ImeMode"), System.Windows.Forms.ImeMode)
        Me.tabMascon.Location = CType(resources.GetObject("tabMascon.Location"), System.Drawing.Point)
        Me.tabMascon.Name = "tabMascon"
        Me.tabMascon.RightToLeft = CType(resources.GetObject("tabMascon.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.tabMascon.Size = CType(resources.GetObject("tabMascon.Size"), System.Drawing.Size)
        Me.tabMascon.TabIndex = CType(resources.GetObject("tabMascon.TabIndex"), Integer)
        Me.tabMascon.Text = resources.GetString("tabMascon.Text")
        Me.tabMascon.ToolTipText = resources.GetString("tabMascon.ToolTipText")
        Me.tabMascon.Visible = CType(resources.GetObject("tabMascon.Visible"), Boolean)
        '
        'tabSw
        '
        Me.tabSw.AccessibleDescription = CType(resources.GetObject("tabSw.AccessibleDescription"), String)
        Me.tabSw.AccessibleName = CType(resources.GetObject("tabSw.AccessibleName"), String)
        Me.tabSw.Anchor = CType(resources.GetObject("tabSw.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.tabSw.AutoScroll = CType(resources.GetObject("tabSw.AutoScroll"), Boolean)
        Me.tabSw.AutoScrollMargin = CType(resources.GetObject("tabSw.AutoScrollMargin"), System.Drawing.Size)
        Me.tabSw.AutoScrollMinSize = CType(resources.GetObject("tabSw.AutoScrollMinSize"), System.Drawing.Size)
        Me.tabSw.BackgroundImage = CType(resources.GetObject("tabSw.BackgroundImage"), System.Drawing.Image)
        Me.tabSw.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox5, Me.GroupBox6})
        Me.tabSw.Dock = CType(resources.GetObject("tabSw.Dock"), System.Windows.Forms.DockStyle)
        Me.tabSw.Enabled = CType(resources.GetObject("tabSw.Enabled"), Boolean)
        Me.tabSw.Font = CType(resources.GetObject("tabSw.Font"), System.Drawing.Font)
        Me.tabSw.ImageIndex = CType(resources.GetObject("tabSw.ImageIndex"), Integer)
        Me.tabSw.ImeMode = CType(resources.GetObject("tabSw.ImeMode"), System.Windows.Forms.ImeMode)
        Me.tabSw.Location = CType(resources.GetObject("tabSw.Location"), System.Drawing.Point)
        Me.tabSw.Name = "tabSw"
        Me.tabSw.RightToLeft = CType(resources.GetObject("tabSw.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.tabSw.Size = CType(resources.GetObject("tabSw.Size"), System.Drawing.Size)
        Me.tabSw.TabIndex = CType(resources.GetObject("tabSw.TabIndex"), Integer)
        Me.tabSw.Text = resources.GetString("tabSw.Text")
        Me.tabSw.ToolTipText = resources.GetString("tabSw.ToolTipText")
        Me.tabSw.Visible = CType(resources.GetObject("tabSw.Visible"), Boolean)
        '
        'GroupBox6
        '
        Me.GroupBox6.AccessibleDescription = CType(resources.GetObject("GroupBox6.AccessibleDescription"), String)
        Me.GroupBox6.AccessibleName = CType(resources.GetObject("GroupBox6.AccessibleName"), String)
        Me.GroupBox6.Anchor = CType(resources.GetObject("GroupBox6.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.GroupBox6.BackgroundImage = CType(resources.GetObject("GroupBox6.BackgroundImage"), System.Drawing.Image)
        Me.GroupBox6.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label18, Me.btnAts0, Me.Label19, Me.btnAts1, Me.btnAts2, Me.Label20, Me.btnAts4, Me.btnAts5, Me.btnAts3, Me.btnAts7, Me.btnAts6, Me.Label21, Me.Label22, Me.Label23, Me.Label24, Me.Label25, Me.Label26, Me.btnAts9, Me.Label27, Me.Label28, Me.btnAts12, Me.btnAts13, Me.btnAts14, Me.btnAts15, Me.btnAts8, Me.Label29, Me.Label30, Me.Label31, Me.Label32, Me.btnAts11, Me.Label33, Me.btnAts10})
        Me.GroupBox6.Dock = CType(resources.GetObject("GroupBox6.Dock"), System.Windows.Forms.DockStyle)
        Me.GroupBox6.Enabled = CType(resources.GetObject("GroupBox6.Enabled"), Boolean)
        Me.GroupBox6.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.GroupBox6.Font = CType(resources.GetObject("GroupBox6.Font"), System.Drawing.Font)
        Me.GroupBox6.ImeMode = CType(resources.GetObject("GroupBox6.ImeMode"), System.Windows.Forms.ImeMode)
        Me.GroupBox6.Location = CType(resources.GetObject("GroupBox6.Location"), System.Drawing.Point)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.RightToLeft = CType(resources.GetObject("GroupBox6.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.GroupBox6.Size = CType(resources.GetObject("GroupBox6.Size"), System.Drawing.Size)
        Me.GroupBox6.TabIndex = CType(resources.GetObject("GroupBox6.TabIndex"), Integer)
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = resources.GetString("GroupBox6.Text")
        Me.GroupBox6.Visible = CType(resources.GetObject("GroupBox6.Visible"), Boolean)
        '
        'Label18
        '
        Me.Label18.AccessibleDescription = CType(resources.GetObject("Label18.AccessibleDescription"), String)
        Me.Label18.AccessibleName = CType(resources.GetObject("Label18.AccessibleName"), String)
        Me.Label18.Anchor = CType(resources.GetObject("Label18.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label18.AutoSize = CType(resources.GetObject("Label18.AutoSize"), Boolean)
        Me.Label18.Dock = CType(resources.GetObject("Label18.Dock"), System.Windows.Forms.DockStyle)
        Me.Label18.Enabled = CType(resources.GetObject("Label18.Enabled"), Boolean)
        Me.Label18.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label18.Font = CType(resources.GetObject("Label18.Font"), System.Drawing.Font)
        Me.Label18.Image = CType(resources.GetObject("Label18.Image"), System.Drawing.Image)
        Me.Label18.ImageAlign = CType(resources.GetObject("Label18.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label18.ImageIndex = CType(resources.GetObject("Label18.ImageIndex"), Integer)
        Me.Label18.ImeMode = CType(resources.GetObject("Label18.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label18.Location = CType(resources.GetObject("Label18.Location"), System.Drawing.Point)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = CType(resources.GetObject("Label18.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label18.Size = CType(resources.GetObject("Label18.Size"), System.Drawing.Size)
        Me.Label18.TabIndex = CType(resources.GetObject("Label18.TabIndex"), Integer)
        Me.Label18.Text = resources.GetString("Label18.Text")
        Me.Label18.TextAlign = CType(resources.GetObject("Label18.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label18.Visible = CType(resources.GetObject("Label18.Visible"), Boolean)
        '
        'btnAts0
        '
        Me.btnAts0.AccessibleDescription = CType(resources.GetObject("btnAts0.AccessibleDescription"), String)
        Me.btnAts0.AccessibleName = CType(resources.GetObject("btnAts0.AccessibleName"), String)
        Me.btnAts0.Anchor = CType(resources.GetObject("btnAts0.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnAts0.BackgroundImage = CType(resources.GetObject("btnAts0.BackgroundImage"), System.Drawing.Image)
        Me.btnAts0.Dock = CType(resources.GetObject("btnAts0.Dock"), System.Windows.Forms.DockStyle)
        Me.btnAts0.Enabled = CType(resources.GetObject("btnAts0.Enabled"), Boolean)
        Me.btnAts0.FlatStyle = CType(resources.GetObject("btnAts0.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.btnAts0.Font = CType(resources.GetObject("btnAts0.Font"), System.Drawing.Font)
        Me.btnAts0.Image = CType(resources.GetObject("btnAts0.Image"), System.Drawing.Image)
        Me.btnAts0.ImageAlign = CType(resources.GetObject("btnAts0.ImageAlign"), System.Drawing.ContentAlignment)
        Me.btnAts0.ImageIndex = CType(resources.GetObject("btnAts0.ImageIndex"), Integer)
        Me.btnAts0.ImeMode = CType(resources.GetObject("btnAts0.ImeMode"), System.Windows.Forms.ImeMode)
        Me.btnAts0.Location = CType(resources.GetObject("btnAts0.Location"), System.Drawing.Point)
        Me.btnAts0.Name = "btnAts0"
        Me.btnAts0.RightToLeft = CType(resources.GetObject("btnAts0.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.btnAts0.Size = CType(resources.GetObject("btnAts0.Size"), System.Drawing.Size)
        Me.btnAts0.TabIndex = CType(resources.GetObject("btnAts0.TabIndex"), Integer)
        Me.btnAts0.Tag = "atp0"
        Me.btnAts0.Text = resources.GetString("btnAts0.Text")
        Me.btnAts0.TextAlign = CType(resources.GetObject("btnAts0.TextAlign"), System.Drawing.ContentAlignment)
        Me.btnAts0.Visible = CType(resources.GetObject("btnAts0.Visible"), Boolean)
        '
        'Label19
        '
        Me.Label19.AccessibleDescription = CType(resources.GetObject("Label19.AccessibleDescription"), String)
        Me.Label19.AccessibleName = CType(resources.GetObject("Label19.AccessibleName"), String)
        Me.Label19.Anchor = CType(resources.GetObject("Label19.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label19.AutoSize = CType(resources.GetObject("Label19.AutoSize"), Boolean)
        Me.Label19.Dock = CType(resources.GetObject("Label19.Dock"), System.Windows.Forms.DockStyle)
        Me.Label19.Enabled = CType(resources.GetObject("Label19.Enabled"), Boolean)
        Me.Label19.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label19.Font = CType(resources.GetObject("Label19.Font"), System.Drawing.Font)
        Me.Label19.Image = CType(resources.GetObject("Label19.Image"), System.Drawing.Image)
        Me.Label19.ImageAlign = CType(resources.GetObject("Label19.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label19.ImageIndex = CType(resources.GetObject("Label19.ImageIndex"), Integer)
        Me.Label19.ImeMode = CType(resources.GetObject("Label19.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label19.Location = CType(resources.GetObject("Label19.Location"), System.Drawing.Point)
        Me.Label19.Name = "Label19"
        Me.Label19.RightToLeft = CType(resources.GetObject("Label19.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label19.Size = CType(resources.GetObject("Label19.Size"), System.Drawing.Size)
        Me.Label19.TabIndex = CType(resources.GetObject("Label19.TabIndex"), Integer)
        Me.Label19.Text = resources.GetString("Label19.Text")
        Me.Label19.TextAlign = CType(resources.GetObject("Label19.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label19.Visible = CType(resources.GetObject("Label19.Visible"), Boolean)
        '
        'btnAts1
        '
        Me.btnAts1.AccessibleDescription = CType(resources.GetObject("btnAts1.AccessibleDescription"), String)
        Me.btnAts1.AccessibleName = CType(resources.GetObject("btnAts1.AccessibleName"), String)
        Me.btnAts1.Anchor = CType(resources.GetObject("btnAts1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnAts1.BackgroundImage = CType(resources.GetObject("btnAts1.BackgroundImage"), System.Drawing.Image)
        Me.btnAts1.Dock = CType(resources.GetObject("btnAts1.Dock"), System.Windows.Forms.DockStyle)
        Me.btnAts1.Enabled = CType(resources.GetObject("btnAts1.Enabled"), Boolean)
        Me.btnAts1.FlatStyle = CType(resources.GetObject("btnAts1.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.btnAts1.Font = CType(resources.GetObject("btnAts1.Font"), System.Drawing.Font)
        Me.btnAts1.Image = CType(resources.GetObject("btnAts1.Image"), System.Drawing.Image)
        Me.btnAts1.ImageAlign = CType(resources.GetObject("btnAts1.ImageAlign"), System.Drawing.ContentAlignment)
        Me.btnAts1.ImageIndex = CType(resources.GetObject("btnAts1.ImageIndex"), Integer)
        Me.btnAts1.ImeMode = CType(resources.GetObject("btnAts1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.btnAts1.Location = CType(resources.GetObject("btnAts1.Location"), System.Drawing.Point)
        Me.btnAts1.Name = "btnAts1"
        Me.btnAts1.RightToLeft = CType(resources.GetObject("btnAts1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.btnAts1.Size = CType(resources.GetObject("btnAts1.Size"), System.Drawing.Size)
        Me.btnAts1.TabIndex = CType(resources.GetObject("btnAts1.TabIndex"), Integer)
        Me.btnAts1.Tag = "atp1"
        Me.btnAts1.Text = resources.GetString("btnAts1.Text")
        Me.btnAts1.TextAlign = CType(resources.GetObject("btnAts1.TextAlign"), System.Drawing.ContentAlignment)
        Me.btnAts1.Visible = CType(resources.GetObject("btnAts1.Visible"), Boolean)
        '
        'btnAts2
        '
        Me.btnAts2.AccessibleDescription = CType(resources.GetObject("btnAts2.AccessibleDescription"), String)
        Me.btnAts2.AccessibleName = CType(resources.GetObject("btnAts2.AccessibleName"), String)
        Me.btnAts2.Anchor = CType(resources.GetObject("btnAts2.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnAts2.BackgroundImage = CType(resources.GetObject("btnAts2.BackgroundImage"), System.Drawing.Image)
        Me.btnAts2.Dock = CType(resources.GetObject("btnAts2.Dock"), System.Windows.Forms.DockStyle)
        Me.btnAts2.Enabled = CType(resources.GetObject("btnAts2.Enabled"), Boolean)
        Me.btnAts2.FlatStyle = CType(resources.GetObject("btnAts2.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.btnAts2.Font = CType(resources.GetObject("btnAts2.Font"), System.Drawing.Font)
        Me.btnAts2.Image = CType(resources.GetObject("btnAts2.Image"), System.Drawing.Image)
        Me.btnAts2.ImageAlign = CType(resources.GetObject("btnAts2.ImageAlign"), System.Drawing.ContentAlignment)
        Me.btnAts2.ImageIndex = CType(resources.GetObject("btnAts2.ImageIndex"), Integer)
        Me.btnAts2.ImeMode = CType(resources.GetObject("btnAts2.ImeMode"), System.Windows.Forms.ImeMode)
        Me.btnAts2.Location = CType(resources.GetObject("btnAts2.Location"), System.Drawing.Point)
        Me.btnAts2.Name = "btnAts2"
        Me.btnAts2.RightToLeft = CType(resources.GetObject("btnAts2.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.btnAts2.Size = CType(resources.GetObject("btnAts2.Size"), System.Drawing.Size)
        Me.btnAts2.TabIndex = CType(resources.GetObject("btnAts2.TabIndex"), Integer)
        Me.btnAts2.Tag = "atp2"
        Me.btnAts2.Text = resources.GetString("btnAts2.Text")
        Me.btnAts2.TextAlign = CType(resources.GetObject("btnAts2.TextAlign"), System.Drawing.ContentAlignment)
        Me.btnAts2.Visible = CType(resources.GetObject("btnAts2.Visible"), Boolean)
        '
        'Label20
        '
        Me.Label20.AccessibleDescription = CType(resources.GetObject("Label20.AccessibleDescription"), String)
        Me.Label20.AccessibleName = CType(resources.GetObject("Label20.AccessibleName"), String)
        Me.Label20.Anchor = CType(resources.GetObject("Label20.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label20.AutoSize = CType(resources.GetObject("Label20.AutoSize"), Boolean)
        Me.Label20.Dock = CType(resources.GetObject("Label20.Dock"), System.Windows.Forms.DockStyle)
        Me.Label20.Enabled = CType(resources.GetObject("Label20.Enabled"), Boolean)
        Me.Label20.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Label20.Font = CType(resources.GetObject("Label20.Font"), System.Drawing.Font)
        Me.Label20.Image = CType(resources.GetObject("Label20.Image"), System.Drawing.Image)
        Me.Label20.ImageAlign = CType(resources.GetObject("Label20.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label20.ImageIndex = CType(resources.GetObject("Label20.ImageIndex"), Integer)
        Me.Label20.ImeMode = CType(resources.GetObject("Label20.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label20.Location = CType(resources.GetObject("Label20.Location"), System.Drawing.Point)
        Me.Label20.Name = "Label20"
        Me.Label20.RightToLeft = CType(resources.GetObject("Label20.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label20.Size = CType(resources.GetObject("Label20.Size"), System.Drawing.Size)
        Me.Label20.TabIndex = CType(resources.GetObject("Label20.TabIndex"), Integer)
        Me.Label20.Text = resources.GetString("Label20.Text")
        Me.Label20.TextAlign = CType(resources.GetObject("Label20.TextAlign"), System.Drawing.ContentAlignment)
        Me.Label20.Visible = CType(resources.GetObject("Label20.Visible"), Boolean)
        '
        'btnAts4
        '
        Me.btnAts4.AccessibleDescription = CType(resources.GetObject("btnAts4.AccessibleDescription"), String)
        Me.btnAts4.AccessibleName = CType(resources.GetObject("btnAts4.AccessibleName"), String)
        Me.btnAts4.Anchor = CType(resources.GetObject("btnAts4.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnAts4.BackgroundImage = CType(resources.GetObject("btnAts4.BackgroundImage"), System.Drawing.Image)
        Me.btnAts4.Dock = CType(resources.GetObject("btnAts4.Dock"), System.Windows.Forms.DockStyle)
        Me.btnAts4.Enabled = CType(resources.GetObject("btnAts4.Enabled"), Boolean)
        Me.btnAts4.FlatStyle = CType(resources.GetObject("btnAts4.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.btnAts4.Font = CType(resources.GetObject("btnAts4.Font"), System.Drawing.Font)
        Me.btnAts4.Image = CType(resources.GetObject("btnAts4.Image"), System.Drawing.Image)
        Me.btnAts4.ImageAlign = CType(resources.GetObject("btnAts4.ImageAlign"), System.Drawing.ContentAlignment)
        Me.btnAts4.ImageIndex = CType(resources.GetObject("btnAts4.ImageIndex"), Integer)
        Me.btnAts4.ImeMode = CType(resources.GetObject("btnAts4.ImeMode"), System.Windows.Forms.ImeMode)
        Me.btnAts4.Location = CType(resources.GetObject("btnAts4.Location"), System.Drawing.Point)
        Me.btnAts4.Name = "btnAts4"
        Me.btnAts4.RightToLeft = CType(resources.GetObject("btnAts4.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.btnAts4.Size = CType(resources.GetObject("btnAts4.Size"), System.Drawing.Size)
        Me.btnAts4.TabIndex = CType(resources.GetObject("btnAts4.TabIndex"), Integer)
    End Sub

End Class
