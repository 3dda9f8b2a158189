Option Strict Off
Option Explicit On
Partial Class CKeyAssign
#Region " Windows フォーム デザイナで生成されたコード "
	Inherits System.Windows.Forms.Form
	
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CKeyAssign))
		Me.Label1 = New System.Windows.Forms.Label
		Me.btnPp = New System.Windows.Forms.Button
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.chkPw = New System.Windows.Forms.CheckBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.btnPn = New System.Windows.Forms.Button
		Me.BtnPh = New System.Windows.Forms.Button
		Me.Label3 = New System.Windows.Forms.Label
		Me.GroupBox2 = New System.Windows.Forms.GroupBox
		Me.Label4 = New System.Windows.Forms.Label
		Me.btnBr = New System.Windows.Forms.Button
		Me.Label5 = New System.Windows.Forms.Label
		Me.btnBa = New System.Windows.Forms.Button
		Me.btnBe = New System.Windows.Forms.Button
		Me.Label6 = New System.Windows.Forms.Label
		Me.GroupBox3 = New System.Windows.Forms.GroupBox
		Me.Label7 = New System.Windows.Forms.Label
		Me.btnOp = New System.Windows.Forms.Button
		Me.Label8 = New System.Windows.Forms.Label
		Me.btnOn = New System.Windows.Forms.Button
		Me.btnOs = New System.Windows.Forms.Button
		Me.Label9 = New System.Windows.Forms.Label
		Me.btnOe = New System.Windows.Forms.Button
		Me.Label10 = New System.Windows.Forms.Label
		Me.chkOne = New System.Windows.Forms.CheckBox
		Me.GroupBox4 = New System.Windows.Forms.GroupBox
		Me.chkRev = New System.Windows.Forms.CheckBox
		Me.Label11 = New System.Windows.Forms.Label
		Me.btnRf = New System.Windows.Forms.Button
		Me.Label12 = New System.Windows.Forms.Label
		Me.btnRn = New System.Windows.Forms.Button
		Me.btnRb = New System.Windows.Forms.Button
		Me.Label13 = New System.Windows.Forms.Label
		Me.chkRet = New System.Windows.Forms.CheckBox
		Me.GroupBox5 = New System.Windows.Forms.GroupBox
		Me.Label14 = New System.Windows.Forms.Label
		Me.Label15 = New System.Windows.Forms.Label
		Me.btnHorn1 = New System.Windows.Forms.Button
		Me.btnHorn0 = New System.Windows.Forms.Button
		Me.Label16 = New System.Windows.Forms.Label
		Me.btnHorn2 = New System.Windows.Forms.Button
		Me.Label17 = New System.Windows.Forms.Label
		Me.btnConst = New System.Windows.Forms.Button
		Me.TabControl1 = New System.Windows.Forms.TabControl
		Me.tabMascon = New System.Windows.Forms.TabPage
		Me.tabSw = New System.Windows.Forms.TabPage
		Me.GroupBox6 = New System.Windows.Forms.GroupBox
		Me.Label18 = New System.Windows.Forms.Label
		Me.btnAts0 = New System.Windows.Forms.Button
		Me.Label19 = New System.Windows.Forms.Label
		Me.btnAts1 = New System.Windows.Forms.Button
		Me.btnAts2 = New System.Windows.Forms.Button
		Me.Label20 = New System.Windows.Forms.Label
		Me.btnAts4 = New System.Windows.Forms.Button
		Me.btnAts5 = New System.Windows.Forms.Button
		Me.btnAts3 = New System.Windows.Forms.Button
		Me.btnAts7 = New System.Windows.Forms.Button
		Me.btnAts6 = New System.Windows.Forms.Button
		Me.Label21 = New System.Windows.Forms.Label
		Me.Label22 = New System.Windows.Forms.Label
		Me.Label23 = New System.Windows.Forms.Label
		Me.Label24 = New System.Windows.Forms.Label
		Me.Label25 = New System.Windows.Forms.Label
		Me.Label26 = New System.Windows.Forms.Label
		Me.btnAts9 = New System.Windows.Forms.Button
		Me.Label27 = New System.Windows.Forms.Label
		Me.Label28 = New System.Windows.Forms.Label
		Me.btnAts12 = New System.Windows.Forms.Button
		Me.btnAts13 = New System.Windows.Forms.Button
		Me.btnAts14 = New System.Windows.Forms.Button
		Me.btnAts15 = New System.Windows.Forms.Button
		Me.btnAts8 = New System.Windows.Forms.Button
		Me.Label29 = New System.Windows.Forms.Label
		Me.Label30 = New System.Windows.Forms.Label
		Me.Label31 = New System.Windows.Forms.Label
		Me.Label32 = New System.Windows.Forms.Label
		Me.btnAts11 = New System.Windows.Forms.Button
		Me.Label33 = New System.Windows.Forms.Label
		Me.btnAts10 = New System.Windows.Forms.Button
		Me.tabView = New System.Windows.Forms.TabPage
		Me.GroupBox9 = New System.Windows.Forms.GroupBox
		Me.Label42 = New System.Windows.Forms.Label
		Me.btnZoomTable = New System.Windows.Forms.Button
		Me.Label43 = New System.Windows.Forms.Label
		Me.btnHideTable = New System.Windows.Forms.Button
		Me.GroupBox7 = New System.Windows.Forms.GroupBox
		Me.Label37 = New System.Windows.Forms.Label
		Me.btnHome = New System.Windows.Forms.Button
		Me.btnUp = New System.Windows.Forms.Button
		Me.btnDown = New System.Windows.Forms.Button
		Me.btnRight = New System.Windows.Forms.Button
		Me.btnLeft = New System.Windows.Forms.Button
		Me.Label38 = New System.Windows.Forms.Label
		Me.Label39 = New System.Windows.Forms.Label
		Me.Label40 = New System.Windows.Forms.Label
		Me.Label41 = New System.Windows.Forms.Label
		Me.GroupBox8 = New System.Windows.Forms.GroupBox
		Me.Label35 = New System.Windows.Forms.Label
		Me.btnZoomin = New System.Windows.Forms.Button
		Me.btnZoomout = New System.Windows.Forms.Button
		Me.Label36 = New System.Windows.Forms.Label
		Me.GroupBox10 = New System.Windows.Forms.GroupBox
		Me.Label44 = New System.Windows.Forms.Label
		Me.btnSwNum = New System.Windows.Forms.Button
		Me.Label34 = New System.Windows.Forms.Label
		Me.cbProfile = New System.Windows.Forms.ComboBox
		Me.btnExport = New System.Windows.Forms.Button
		Me.btnDelete = New System.Windows.Forms.Button
		Me.btnOk = New System.Windows.Forms.Button
		Me.btnCansel = New System.Windows.Forms.Button
		Me.GroupBox1.SuspendLayout()
		Me.GroupBox2.SuspendLayout()
		Me.GroupBox3.SuspendLayout()
		Me.GroupBox4.SuspendLayout()
		Me.GroupBox5.SuspendLayout()
		Me.TabControl1.SuspendLayout()
		Me.tabMascon.SuspendLayout()
		Me.tabSw.SuspendLayout()
		Me.GroupBox6.SuspendLayout()
		Me.tabView.SuspendLayout()
		Me.GroupBox9.SuspendLayout()
		Me.GroupBox7.SuspendLayout()
		Me.GroupBox8.SuspendLayout()
		Me.GroupBox10.SuspendLayout()
		Me.SuspendLayout()
		'
		'Label1
		'
		Me.Label1.AccessibleDescription = CType(resources.GetObject("Label1.AccessibleDescription"), String)
		Me.Label1.AccessibleName = CType(resources.GetObject("Label1.AccessibleName"), String)
		Me.Label1.Anchor = CType(resources.GetObject("Label1.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.Label1.AutoSize = CType(resources.GetObject("Label1.AutoSize"), Boolean)
		Me.Label1.Dock = CType(resources.GetObject("Label1.Dock"), System.Windows.Forms.DockStyle)
		Me.Label1.Enabled = CType(resources.GetObject("Label1.Enabled"), Boolean)
		Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label1.Font = CType(resources.GetObject("Label1.Font"), System.Drawing.Font)
		Me.Label1.Image = CType(resources.GetObject("Label1.Image"), System.Drawing.Image)
		Me.Label1.ImageAlign = CType(resources.GetObject("Label1.ImageAlign"), System.Drawing.ContentAlignment)
		Me.Label1.ImageIndex = CType(resources.GetObject("Label1.ImageIndex"), Integer)
		Me.Label1.ImeMode = CType(resources.GetObject("Label1.ImeMode"), System.Windows.Forms.ImeMode)
		Me.Label1.Location = CType(resources.GetObject("Label1.Location"), System.Drawing.Point)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = CType(resources.GetObject("Label1.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.Label1.Size = CType(resources.GetObject("Label1.Size"), System.Drawing.Size)
		Me.Label1.TabIndex = CType(resources.GetObject("Label1.TabIndex"), Integer)
		Me.Label1.Text = resources.GetString("Label1.Text")
		Me.Label1.TextAlign = CType(resources.GetObject("Label1.TextAlign"), System.Drawing.ContentAlignment)
		Me.Label1.Visible = CType(resources.GetObject("Label1.Visible"), Boolean)
		'
		'btnPp
		'
		Me.btnPp.AccessibleDescription = CType(resources.GetObject("btnPp.AccessibleDescription"), String)
		Me.btnPp.AccessibleName = CType(resources.GetObject("btnPp.AccessibleName"), String)
		Me.btnPp.Anchor = CType(resources.GetObject("btnPp.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.btnPp.BackgroundImage = CType(resources.GetObject("btnPp.BackgroundImage"), System.Drawing.Image)
		Me.btnPp.Dock = CType(resources.GetObject("btnPp.Dock"), System.Windows.Forms.DockStyle)
		Me.btnPp.Enabled = CType(resources.GetObject("btnPp.Enabled"), Boolean)
		Me.btnPp.FlatStyle = CType(resources.GetObject("btnPp.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.btnPp.Font = CType(resources.GetObject("btnPp.Font"), System.Drawing.Font)
		Me.btnPp.Image = CType(resources.GetObject("btnPp.Image"), System.Drawing.Image)
		Me.btnPp.ImageAlign = CType(resources.GetObject("btnPp.ImageAlign"), System.Drawing.ContentAlignment)
		Me.btnPp.ImageIndex = CType(resources.GetObject("btnPp.ImageIndex"), Integer)
		Me.btnPp.ImeMode = CType(resources.GetObject("btnPp.ImeMode"), System.Windows.Forms.ImeMode)
		Me.btnPp.Location = CType(resources.GetObject("btnPp.Location"), System.Drawing.Point)
		Me.btnPp.Name = "btnPp"
		Me.btnPp.RightToLeft = CType(resources.GetObject("btnPp.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.btnPp.Size = CType(resources.GetObject("btnPp.Size"), System.Drawing.Size)
		Me.btnPp.TabIndex = CType(resources.GetObject("btnPp.TabIndex"), Integer)
		Me.btnPp.Tag = "p_p"
		Me.btnPp.Text = resources.GetString("btnPp.Text")
		Me.btnPp.TextAlign = CType(resources.GetObject("btnPp.TextAlign"), System.Drawing.ContentAlignment)
		Me.btnPp.Visible = CType(resources.GetObject("btnPp.Visible"), Boolean)
		'
		'GroupBox1
		'
		Me.GroupBox1.AccessibleDescription = CType(resources.GetObject("GroupBox1.AccessibleDescription"), String)
		Me.GroupBox1.AccessibleName = CType(resources.GetObject("GroupBox1.AccessibleName"), String)
		Me.GroupBox1.Anchor = CType(resources.GetObject("GroupBox1.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.GroupBox1.BackgroundImage = CType(resources.GetObject("GroupBox1.BackgroundImage"), System.Drawing.Image)
		Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkPw, Me.Label1, Me.btnPp, Me.Label2, Me.btnPn, Me.BtnPh, Me.Label3})
		Me.GroupBox1.Dock = CType(resources.GetObject("GroupBox1.Dock"), System.Windows.Forms.DockStyle)
		Me.GroupBox1.Enabled = CType(resources.GetObject("GroupBox1.Enabled"), Boolean)
		Me.GroupBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.GroupBox1.Font = CType(resources.GetObject("GroupBox1.Font"), System.Drawing.Font)
		Me.GroupBox1.ImeMode = CType(resources.GetObject("GroupBox1.ImeMode"), System.Windows.Forms.ImeMode)
		Me.GroupBox1.Location = CType(resources.GetObject("GroupBox1.Location"), System.Drawing.Point)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.RightToLeft = CType(resources.GetObject("GroupBox1.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.GroupBox1.Size = CType(resources.GetObject("GroupBox1.Size"), System.Drawing.Size)
		Me.GroupBox1.TabIndex = CType(resources.GetObject("GroupBox1.TabIndex"), Integer)
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = resources.GetString("GroupBox1.Text")
		Me.GroupBox1.Visible = CType(resources.GetObject("GroupBox1.Visible"), Boolean)
		'
		'chkPw
		'
		Me.chkPw.AccessibleDescription = CType(resources.GetObject("chkPw.AccessibleDescription"), String)
		Me.chkPw.AccessibleName = CType(resources.GetObject("chkPw.AccessibleName"), String)
		Me.chkPw.Anchor = CType(resources.GetObject("chkPw.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.chkPw.Appearance = CType(resources.GetObject("chkPw.Appearance"), System.Windows.Forms.Appearance)
		Me.chkPw.BackgroundImage = CType(resources.GetObject("chkPw.BackgroundImage"), System.Drawing.Image)
		Me.chkPw.CheckAlign = CType(resources.GetObject("chkPw.CheckAlign"), System.Drawing.ContentAlignment)
		Me.chkPw.Dock = CType(resources.GetObject("chkPw.Dock"), System.Windows.Forms.DockStyle)
		Me.chkPw.Enabled = CType(resources.GetObject("chkPw.Enabled"), Boolean)
		Me.chkPw.FlatStyle = CType(resources.GetObject("chkPw.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.chkPw.Font = CType(resources.GetObject("chkPw.Font"), System.Drawing.Font)
		Me.chkPw.Image = CType(resources.GetObject("chkPw.Image"), System.Drawing.Image)
		Me.chkPw.ImageAlign = CType(resources.GetObject("chkPw.ImageAlign"), System.Drawing.ContentAlignment)
		Me.chkPw.ImageIndex = CType(resources.GetObject("chkPw.ImageIndex"), Integer)
		Me.chkPw.ImeMode = CType(resources.GetObject("chkPw.ImeMode"), System.Windows.Forms.ImeMode)
		Me.chkPw.Location = CType(resources.GetObject("chkPw.Location"), System.Drawing.Point)
		Me.chkPw.Name = "chkPw"
		Me.chkPw.RightToLeft = CType(resources.GetObject("chkPw.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.chkPw.Size = CType(resources.GetObject("chkPw.Size"), System.Drawing.Size)
		Me.chkPw.TabIndex = CType(resources.GetObject("chkPw.TabIndex"), Integer)
		Me.chkPw.Tag = "p_j"
		Me.chkPw.Text = resources.GetString("chkPw.Text")
		Me.chkPw.TextAlign = CType(resources.GetObject("chkPw.TextAlign"), System.Drawing.ContentAlignment)
		Me.chkPw.Visible = CType(resources.GetObject("chkPw.Visible"), Boolean)
		'
		'Label2
		'
		Me.Label2.AccessibleDescription = CType(resources.GetObject("Label2.AccessibleDescription"), String)
		Me.Label2.AccessibleName = CType(resources.GetObject("Label2.AccessibleName"), String)
		Me.Label2.Anchor = CType(resources.GetObject("Label2.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.Label2.AutoSize = CType(resources.GetObject("Label2.AutoSize"), Boolean)
		Me.Label2.Dock = CType(resources.GetObject("Label2.Dock"), System.Windows.Forms.DockStyle)
		Me.Label2.Enabled = CType(resources.GetObject("Label2.Enabled"), Boolean)
		Me.Label2.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label2.Font = CType(resources.GetObject("Label2.Font"), System.Drawing.Font)
		Me.Label2.Image = CType(resources.GetObject("Label2.Image"), System.Drawing.Image)
		Me.Label2.ImageAlign = CType(resources.GetObject("Label2.ImageAlign"), System.Drawing.ContentAlignment)
		Me.Label2.ImageIndex = CType(resources.GetObject("Label2.ImageIndex"), Integer)
		Me.Label2.ImeMode = CType(resources.GetObject("Label2.ImeMode"), System.Windows.Forms.ImeMode)
		Me.Label2.Location = CType(resources.GetObject("Label2.Location"), System.Drawing.Point)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = CType(resources.GetObject("Label2.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.Label2.Size = CType(resources.GetObject("Label2.Size"), System.Drawing.Size)
		Me.Label2.TabIndex = CType(resources.GetObject("Label2.TabIndex"), Integer)
		Me.Label2.Text = resources.GetString("Label2.Text")
		Me.Label2.TextAlign = CType(resources.GetObject("Label2.TextAlign"), System.Drawing.ContentAlignment)
		Me.Label2.Visible = CType(resources.GetObject("Label2.Visible"), Boolean)
		'
		'btnPn
		'
		Me.btnPn.AccessibleDescription = CType(resources.GetObject("btnPn.AccessibleDescription"), String)
		Me.btnPn.AccessibleName = CType(resources.GetObject("btnPn.AccessibleName"), String)
		Me.btnPn.Anchor = CType(resources.GetObject("btnPn.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.btnPn.BackgroundImage = CType(resources.GetObject("btnPn.BackgroundImage"), System.Drawing.Image)
		Me.btnPn.Dock = CType(resources.GetObject("btnPn.Dock"), System.Windows.Forms.DockStyle)
		Me.btnPn.Enabled = CType(resources.GetObject("btnPn.Enabled"), Boolean)
		Me.btnPn.FlatStyle = CType(resources.GetObject("btnPn.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.btnPn.Font = CType(resources.GetObject("btnPn.Font"), System.Drawing.Font)
		Me.btnPn.Image = CType(resources.GetObject("btnPn.Image"), System.Drawing.Image)
		Me.btnPn.ImageAlign = CType(resources.GetObject("btnPn.ImageAlign"), System.Drawing.ContentAlignment)
		Me.btnPn.ImageIndex = CType(resources.GetObject("btnPn.ImageIndex"), Integer)
		Me.btnPn.ImeMode = CType(resources.GetObject("btnPn.ImeMode"), System.Windows.Forms.ImeMode)
		Me.btnPn.Location = CType(resources.GetObject("btnPn.Location"), System.Drawing.Point)
		Me.btnPn.Name = "btnPn"
		Me.btnPn.RightToLeft = CType(resources.GetObject("btnPn.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.btnPn.Size = CType(resources.GetObject("btnPn.Size"), System.Drawing.Size)
		Me.btnPn.TabIndex = CType(resources.GetObject("btnPn.TabIndex"), Integer)
		Me.btnPn.Tag = "p_n"
		Me.btnPn.Text = resources.GetString("btnPn.Text")
		Me.btnPn.TextAlign = CType(resources.GetObject("btnPn.TextAlign"), System.Drawing.ContentAlignment)
		Me.btnPn.Visible = CType(resources.GetObject("btnPn.Visible"), Boolean)
		'
		'BtnPh
		'
		Me.BtnPh.AccessibleDescription = CType(resources.GetObject("BtnPh.AccessibleDescription"), String)
		Me.BtnPh.AccessibleName = CType(resources.GetObject("BtnPh.AccessibleName"), String)
		Me.BtnPh.Anchor = CType(resources.GetObject("BtnPh.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.BtnPh.BackgroundImage = CType(resources.GetObject("BtnPh.BackgroundImage"), System.Drawing.Image)
		Me.BtnPh.Dock = CType(resources.GetObject("BtnPh.Dock"), System.Windows.Forms.DockStyle)
		Me.BtnPh.Enabled = CType(resources.GetObject("BtnPh.Enabled"), Boolean)
		Me.BtnPh.FlatStyle = CType(resources.GetObject("BtnPh.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.BtnPh.Font = CType(resources.GetObject("BtnPh.Font"), System.Drawing.Font)
		Me.BtnPh.Image = CType(resources.GetObject("BtnPh.Image"), System.Drawing.Image)
		Me.BtnPh.ImageAlign = CType(resources.GetObject("BtnPh.ImageAlign"), System.Drawing.ContentAlignment)
		Me.BtnPh.ImageIndex = CType(resources.GetObject("BtnPh.ImageIndex"), Integer)
		Me.BtnPh.ImeMode = CType(resources.GetObject("BtnPh.ImeMode"), System.Windows.Forms.ImeMode)
		Me.BtnPh.Location = CType(resources.GetObject("BtnPh.Location"), System.Drawing.Point)
		Me.BtnPh.Name = "BtnPh"
		Me.BtnPh.RightToLeft = CType(resources.GetObject("BtnPh.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.BtnPh.Size = CType(resources.GetObject("BtnPh.Size"), System.Drawing.Size)
		Me.BtnPh.TabIndex = CType(resources.GetObject("BtnPh.TabIndex"), Integer)
		Me.BtnPh.Tag = "p_h"
		Me.BtnPh.Text = resources.GetString("BtnPh.Text")
		Me.BtnPh.TextAlign = CType(resources.GetObject("BtnPh.TextAlign"), System.Drawing.ContentAlignment)
		Me.BtnPh.Visible = CType(resources.GetObject("BtnPh.Visible"), Boolean)
		'
		'Label3
		'
		Me.Label3.AccessibleDescription = CType(resources.GetObject("Label3.AccessibleDescription"), String)
		Me.Label3.AccessibleName = CType(resources.GetObject("Label3.AccessibleName"), String)
		Me.Label3.Anchor = CType(resources.GetObject("Label3.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.Label3.AutoSize = CType(resources.GetObject("Label3.AutoSize"), Boolean)
		Me.Label3.Dock = CType(resources.GetObject("Label3.Dock"), System.Windows.Forms.DockStyle)
		Me.Label3.Enabled = CType(resources.GetObject("Label3.Enabled"), Boolean)
		Me.Label3.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label3.Font = CType(resources.GetObject("Label3.Font"), System.Drawing.Font)
		Me.Label3.Image = CType(resources.GetObject("Label3.Image"), System.Drawing.Image)
		Me.Label3.ImageAlign = CType(resources.GetObject("Label3.ImageAlign"), System.Drawing.ContentAlignment)
		Me.Label3.ImageIndex = CType(resources.GetObject("Label3.ImageIndex"), Integer)
		Me.Label3.ImeMode = CType(resources.GetObject("Label3.ImeMode"), System.Windows.Forms.ImeMode)
		Me.Label3.Location = CType(resources.GetObject("Label3.Location"), System.Drawing.Point)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = CType(resources.GetObject("Label3.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.Label3.Size = CType(resources.GetObject("Label3.Size"), System.Drawing.Size)
		Me.Label3.TabIndex = CType(resources.GetObject("Label3.TabIndex"), Integer)
		Me.Label3.Text = resources.GetString("Label3.Text")
		Me.Label3.TextAlign = CType(resources.GetObject("Label3.TextAlign"), System.Drawing.ContentAlignment)
		Me.Label3.Visible = CType(resources.GetObject("Label3.Visible"), Boolean)
		'
		'GroupBox2
		'
		Me.GroupBox2.AccessibleDescription = CType(resources.GetObject("GroupBox2.AccessibleDescription"), String)
		Me.GroupBox2.AccessibleName = CType(resources.GetObject("GroupBox2.AccessibleName"), String)
		Me.GroupBox2.Anchor = CType(resources.GetObject("GroupBox2.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.GroupBox2.BackgroundImage = CType(resources.GetObject("GroupBox2.BackgroundImage"), System.Drawing.Image)
		Me.GroupBox2.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label4, Me.btnBr, Me.Label5, Me.btnBa, Me.btnBe, Me.Label6})
		Me.GroupBox2.Dock = CType(resources.GetObject("GroupBox2.Dock"), System.Windows.Forms.DockStyle)
		Me.GroupBox2.Enabled = CType(resources.GetObject("GroupBox2.Enabled"), Boolean)
		Me.GroupBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.GroupBox2.Font = CType(resources.GetObject("GroupBox2.Font"), System.Drawing.Font)
		Me.GroupBox2.ImeMode = CType(resources.GetObject("GroupBox2.ImeMode"), System.Windows.Forms.ImeMode)
		Me.GroupBox2.Location = CType(resources.GetObject("GroupBox2.Location"), System.Drawing.Point)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.RightToLeft = CType(resources.GetObject("GroupBox2.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.GroupBox2.Size = CType(resources.GetObject("GroupBox2.Size"), System.Drawing.Size)
		Me.GroupBox2.TabIndex = CType(resources.GetObject("GroupBox2.TabIndex"), Integer)
		Me.GroupBox2.TabStop = False
		Me.GroupBox2.Text = resources.GetString("GroupBox2.Text")
		Me.GroupBox2.Visible = CType(resources.GetObject("GroupBox2.Visible"), Boolean)
		'
		'Label4
		'
		Me.Label4.AccessibleDescription = CType(resources.GetObject("Label4.AccessibleDescription"), String)
		Me.Label4.AccessibleName = CType(resources.GetObject("Label4.AccessibleName"), String)
		Me.Label4.Anchor = CType(resources.GetObject("Label4.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.Label4.AutoSize = CType(resources.GetObject("Label4.AutoSize"), Boolean)
		Me.Label4.Dock = CType(resources.GetObject("Label4.Dock"), System.Windows.Forms.DockStyle)
		Me.Label4.Enabled = CType(resources.GetObject("Label4.Enabled"), Boolean)
		Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label4.Font = CType(resources.GetObject("Label4.Font"), System.Drawing.Font)
		Me.Label4.Image = CType(resources.GetObject("Label4.Image"), System.Drawing.Image)
		Me.Label4.ImageAlign = CType(resources.GetObject("Label4.ImageAlign"), System.Drawing.ContentAlignment)
		Me.Label4.ImageIndex = CType(resources.GetObject("Label4.ImageIndex"), Integer)
		Me.Label4.ImeMode = CType(resources.GetObject("Label4.ImeMode"), System.Windows.Forms.ImeMode)
		Me.Label4.Location = CType(resources.GetObject("Label4.Location"), System.Drawing.Point)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = CType(resources.GetObject("Label4.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.Label4.Size = CType(resources.GetObject("Label4.Size"), System.Drawing.Size)
		Me.Label4.TabIndex = CType(resources.GetObject("Label4.TabIndex"), Integer)
		Me.Label4.Text = resources.GetString("Label4.Text")
		Me.Label4.TextAlign = CType(resources.GetObject("Label4.TextAlign"), System.Drawing.ContentAlignment)
		Me.Label4.Visible = CType(resources.GetObject("Label4.Visible"), Boolean)
		'
		'btnBr
		'
		Me.btnBr.AccessibleDescription = CType(resources.GetObject("btnBr.AccessibleDescription"), String)
		Me.btnBr.AccessibleName = CType(resources.GetObject("btnBr.AccessibleName"), String)
		Me.btnBr.Anchor = CType(resources.GetObject("btnBr.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.btnBr.BackgroundImage = CType(resources.GetObject("btnBr.BackgroundImage"), System.Drawing.Image)
		Me.btnBr.Dock = CType(resources.GetObject("btnBr.Dock"), System.Windows.Forms.DockStyle)
		Me.btnBr.Enabled = CType(resources.GetObject("btnBr.Enabled"), Boolean)
		Me.btnBr.FlatStyle = CType(resources.GetObject("btnBr.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.btnBr.Font = CType(resources.GetObject("btnBr.Font"), System.Drawing.Font)
		Me.btnBr.Image = CType(resources.GetObject("btnBr.Image"), System.Drawing.Image)
		Me.btnBr.ImageAlign = CType(resources.GetObject("btnBr.ImageAlign"), System.Drawing.ContentAlignment)
		Me.btnBr.ImageIndex = CType(resources.GetObject("btnBr.ImageIndex"), Integer)
		Me.btnBr.ImeMode = CType(resources.GetObject("btnBr.ImeMode"), System.Windows.Forms.ImeMode)
		Me.btnBr.Location = CType(resources.GetObject("btnBr.Location"), System.Drawing.Point)
		Me.btnBr.Name = "btnBr"
		Me.btnBr.RightToLeft = CType(resources.GetObject("btnBr.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.btnBr.Size = CType(resources.GetObject("btnBr.Size"), System.Drawing.Size)
		Me.btnBr.TabIndex = CType(resources.GetObject("btnBr.TabIndex"), Integer)
		Me.btnBr.Tag = "b_r"
		Me.btnBr.Text = resources.GetString("btnBr.Text")
		Me.btnBr.TextAlign = CType(resources.GetObject("btnBr.TextAlign"), System.Drawing.ContentAlignment)
		Me.btnBr.Visible = CType(resources.GetObject("btnBr.Visible"), Boolean)
		'
		'Label5
		'
		Me.Label5.AccessibleDescription = CType(resources.GetObject("Label5.AccessibleDescription"), String)
		Me.Label5.AccessibleName = CType(resources.GetObject("Label5.AccessibleName"), String)
		Me.Label5.Anchor = CType(resources.GetObject("Label5.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.Label5.AutoSize = CType(resources.GetObject("Label5.AutoSize"), Boolean)
		Me.Label5.Dock = CType(resources.GetObject("Label5.Dock"), System.Windows.Forms.DockStyle)
		Me.Label5.Enabled = CType(resources.GetObject("Label5.Enabled"), Boolean)
		Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label5.Font = CType(resources.GetObject("Label5.Font"), System.Drawing.Font)
		Me.Label5.Image = CType(resources.GetObject("Label5.Image"), System.Drawing.Image)
		Me.Label5.ImageAlign = CType(resources.GetObject("Label5.ImageAlign"), System.Drawing.ContentAlignment)
		Me.Label5.ImageIndex = CType(resources.GetObject("Label5.ImageIndex"), Integer)
		Me.Label5.ImeMode = CType(resources.GetObject("Label5.ImeMode"), System.Windows.Forms.ImeMode)
		Me.Label5.Location = CType(resources.GetObject("Label5.Location"), System.Drawing.Point)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = CType(resources.GetObject("Label5.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.Label5.Size = CType(resources.GetObject("Label5.Size"), System.Drawing.Size)
		Me.Label5.TabIndex = CType(resources.GetObject("Label5.TabIndex"), Integer)
		Me.Label5.Text = resources.GetString("Label5.Text")
		Me.Label5.TextAlign = CType(resources.GetObject("Label5.TextAlign"), System.Drawing.ContentAlignment)
		Me.Label5.Visible = CType(resources.GetObject("Label5.Visible"), Boolean)
		'
		'btnBa
		'
		Me.btnBa.AccessibleDescription = CType(resources.GetObject("btnBa.AccessibleDescription"), String)
		Me.btnBa.AccessibleName = CType(resources.GetObject("btnBa.AccessibleName"), String)
		Me.btnBa.Anchor = CType(resources.GetObject("btnBa.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.btnBa.BackgroundImage = CType(resources.GetObject("btnBa.BackgroundImage"), System.Drawing.Image)
		Me.btnBa.Dock = CType(resources.GetObject("btnBa.Dock"), System.Windows.Forms.DockStyle)
		Me.btnBa.Enabled = CType(resources.GetObject("btnBa.Enabled"), Boolean)
		Me.btnBa.FlatStyle = CType(resources.GetObject("btnBa.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.btnBa.Font = CType(resources.GetObject("btnBa.Font"), System.Drawing.Font)
		Me.btnBa.Image = CType(resources.GetObject("btnBa.Image"), System.Drawing.Image)
		Me.btnBa.ImageAlign = CType(resources.GetObject("btnBa.ImageAlign"), System.Drawing.ContentAlignment)
		Me.btnBa.ImageIndex = CType(resources.GetObject("btnBa.ImageIndex"), Integer)
		Me.btnBa.ImeMode = CType(resources.GetObject("btnBa.ImeMode"), System.Windows.Forms.ImeMode)
		Me.btnBa.Location = CType(resources.GetObject("btnBa.Location"), System.Drawing.Point)
		Me.btnBa.Name = "btnBa"
		Me.btnBa.RightToLeft = CType(resources.GetObject("btnBa.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.btnBa.Size = CType(resources.GetObject("btnBa.Size"), System.Drawing.Size)
		Me.btnBa.TabIndex = CType(resources.GetObject("btnBa.TabIndex"), Integer)
		Me.btnBa.Tag = "b_a"
		Me.btnBa.Text = resources.GetString("btnBa.Text")
		Me.btnBa.TextAlign = CType(resources.GetObject("btnBa.TextAlign"), System.Drawing.ContentAlignment)
		Me.btnBa.Visible = CType(resources.GetObject("btnBa.Visible"), Boolean)
		'
		'btnBe
		'
		Me.btnBe.AccessibleDescription = CType(resources.GetObject("btnBe.AccessibleDescription"), String)
		Me.btnBe.AccessibleName = CType(resources.GetObject("btnBe.AccessibleName"), String)
		Me.btnBe.Anchor = CType(resources.GetObject("btnBe.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.btnBe.BackgroundImage = CType(resources.GetObject("btnBe.BackgroundImage"), System.Drawing.Image)
		Me.btnBe.Dock = CType(resources.GetObject("btnBe.Dock"), System.Windows.Forms.DockStyle)
		Me.btnBe.Enabled = CType(resources.GetObject("btnBe.Enabled"), Boolean)
		Me.btnBe.FlatStyle = CType(resources.GetObject("btnBe.FlatStyle"), System.Windows.Forms.FlatStyle)
		Me.btnBe.Font = CType(resources.GetObject("btnBe.Font"), System.Drawing.Font)
		Me.btnBe.Image = CType(resources.GetObject("btnBe.Image"), System.Drawing.Image)
		Me.btnBe.ImageAlign = CType(resources.GetObject("btnBe.ImageAlign"), System.Drawing.ContentAlignment)
		Me.btnBe.ImageIndex = CType(resources.GetObject("btnBe.ImageIndex"), Integer)
		Me.btnBe.ImeMode = CType(resources.GetObject("btnBe.ImeMode"), System.Windows.Forms.ImeMode)
		Me.btnBe.Location = CType(resources.GetObject("btnBe.Location"), System.Drawing.Point)
		Me.btnBe.Name = "btnBe"
		Me.btnBe.RightToLeft = CType(resources.GetObject("btnBe.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.btnBe.Size = CType(resources.GetObject("btnBe.Size"), System.Drawing.Size)
		Me.btnBe.TabIndex = CType(resources.GetObject("btnBe.TabIndex"), Integer)
		Me.btnBe.Tag = "b_e"
		Me.btnBe.Text = resources.GetString("btnBe.Text")
		Me.btnBe.TextAlign = CType(resources.GetObject("btnBe.TextAlign"), System.Drawing.ContentAlignment)
		Me.btnBe.Visible = CType(resources.GetObject("btnBe.Visible"), Boolean)
		'
		'Label6
		'
		Me.Label6.AccessibleDescription = CType(resources.GetObject("Label6.AccessibleDescription"), String)
		Me.Label6.AccessibleName = CType(resources.GetObject("Label6.AccessibleName"), String)
		Me.Label6.Anchor = CType(resources.GetObject("Label6.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.Label6.AutoSize = CType(resources.GetObject("Label6.AutoSize"), Boolean)
		Me.Label6.Dock = CType(resources.GetObject("Label6.Dock"), System.Windows.Forms.DockStyle)
		Me.Label6.Enabled = CType(resources.GetObject("Label6.Enabled"), Boolean)
		Me.Label6.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label6.Font = CType(resources.GetObject("Label6.Font"), System.Drawing.Font)
		Me.Label6.Image = CType(resources.GetObject("Label6.Image"), System.Drawing.Image)
		Me.Label6.ImageAlign = CType(resources.GetObject("Label6.ImageAlign"), System.Drawing.ContentAlignment)
		Me.Label6.ImageIndex = CType(resources.GetObject("Label6.ImageIndex"), Integer)
		Me.Label6.ImeMode = CType(resources.GetObject("Label6.ImeMode"), System.Windows.Forms.ImeMode)
		Me.Label6.Location = CType(resources.GetObject("Label6.Location"), System.Drawing.Point)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = CType(resources.GetObject("Label6.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.Label6.Size = CType(resources.GetObject("Label6.Size"), System.Drawing.Size)
		Me.Label6.TabIndex = CType(resources.GetObject("Label6.TabIndex"), Integer)
		Me.Label6.Text = resources.GetString("Label6.Text")
		Me.Label6.TextAlign = CType(resources.GetObject("Label6.TextAlign"), System.Drawing.ContentAlignment)
		Me.Label6.Visible = CType(resources.GetObject("Label6.Visible"), Boolean)
		'
		'GroupBox3
		'
		Me.GroupBox3.AccessibleDescription = CType(resources.GetObject("GroupBox3.AccessibleDescription"), String)
		Me.GroupBox3.AccessibleName = CType(resources.GetObject("GroupBox3.AccessibleName"), String)
		Me.GroupBox3.Anchor = CType(resources.GetObject("GroupBox3.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.GroupBox3.BackgroundImage = CType(resources.GetObject("GroupBox3.BackgroundImage"), System.Drawing.Image)
		Me.GroupBox3.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label7, Me.btnOp, Me.Label8, Me.btnOn, Me.btnOs, Me.Label9, Me.btnOe, Me.Label10, Me.chkOne})
		Me.GroupBox3.Dock = CType(resources.GetObject("GroupBox3.Dock"), System.Windows.Forms.DockStyle)
		Me.GroupBox3.Enabled = CType(resources.GetObject("GroupBox3.Enabled"), Boolean)
		Me.GroupBox3.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.GroupBox3.Font = CType(resources.GetObject("GroupBox3.Font"), System.Drawing.Font)
		Me.GroupBox3.ImeMode = CType(resources.GetObject("GroupBox3.ImeMode"), System.Windows.Forms.ImeMode)
		Me.GroupBox3.Location = CType(resources.GetObject("GroupBox3.Location"), System.Drawing.Point)
		Me.GroupBox3.Name = "GroupBox3"
		Me.GroupBox3.RightToLeft = CType(resources.GetObject("GroupBox3.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.GroupBox3.Size = CType(resources.GetObject("GroupBox3.Size"), System.Drawing.Size)
		Me.GroupBox3.TabIndex = CType(resources.GetObject("GroupBox3.TabIndex"), Integer)
		Me.GroupBox3.TabStop = False
		Me.GroupBox3.Text = resources.GetString("GroupBox3.Text")
		Me.GroupBox3.Visible = CType(resources.GetObject("GroupBox3.Visible"), Boolean)
		'
		'Label7
		'
		Me.Label7.AccessibleDescription = CType(resources.GetObject("Label7.AccessibleDescription"), String)
		Me.Label7.AccessibleName = CType(resources.GetObject("Label7.AccessibleName"), String)
		Me.Label7.Anchor = CType(resources.GetObject("Label7.Anchor"), System.Windows.Forms.AnchorStyles)
		Me.Label7.AutoSize = CType(resources.GetObject("Label7.AutoSize"), Boolean)
		Me.Label7.Dock = CType(resources.GetObject("Label7.Dock"), System.Windows.Forms.DockStyle)
		Me.Label7.Enabled = CType(resources.GetObject("Label7.Enabled"), Boolean)
		Me.Label7.FlatStyle = System.Windows.Forms.FlatStyle.System
		Me.Label7.Font = CType(resources.GetObject("Label7.Font"), System.Drawing.Font)
		Me.Label7.Image = CType(resources.GetObject("Label7.Image"), System.Drawing.Image)
		Me.Label7.ImageAlign = CType(resources.GetObject("Label7.ImageAlign"), System.Drawing.ContentAlignment)
		Me.Label7.ImageIndex = CType(resources.GetObject("Label7.ImageIndex"), Integer)
		Me.Label7.ImeMode = CType(resources.GetObject("Label7.ImeMode"), System.Windows.Forms.ImeMode)
		Me.Label7.Location = CType(resources.GetObject("Label7.Location"), System.Drawing.Point)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = CType(resources.GetObject("Label7.RightToLeft"), System.Windows.Forms.RightToLeft)
		Me.Label7.Size = CType(resources.GetObject("Label7.Size"), System.Drawing.Size)
		Me.InitializeComponentPart2()
		Me.InitializeComponentPart3()
		Me.InitializeComponentPart4()
		Me.InitializeComponentPart5()
		Me.InitializeComponentPart6()
		Me.InitializeComponentPart7()
	End Sub
#End Region
	
End Class
