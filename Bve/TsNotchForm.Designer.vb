Partial Public Class TsNotchForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer
    Friend WithEvents txtBrake As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtPower As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents txtGear As System.Windows.Forms.TextBox

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(TsNotchForm))
        Me.btnOk = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtGear = New System.Windows.Forms.TextBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtPower = New System.Windows.Forms.TextBox
        Me.txtBrake = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOk
        '
        Me.btnOk.AccessibleDescription = CType(resources.GetObject("btnOk.AccessibleDescription"), String)
        Me.btnOk.AccessibleName = CType(resources.GetObject("btnOk.AccessibleName"), String)
        Me.btnOk.Anchor = CType(resources.GetObject("btnOk.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnOk.BackgroundImage = CType(resources.GetObject("btnOk.BackgroundImage"), System.Drawing.Image)
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnOk.Dock = CType(resources.GetObject("btnOk.Dock"), System.Windows.Forms.DockStyle)
        Me.btnOk.Enabled = CType(resources.GetObject("btnOk.Enabled"), Boolean)
        Me.btnOk.FlatStyle = CType(resources.GetObject("btnOk.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.btnOk.Font = CType(resources.GetObject("btnOk.Font"), System.Drawing.Font)
        Me.btnOk.Image = CType(resources.GetObject("btnOk.Image"), System.Drawing.Image)
        Me.btnOk.ImageAlign = CType(resources.GetObject("btnOk.ImageAlign"), System.Drawing.ContentAlignment)
        Me.btnOk.ImageIndex = CType(resources.GetObject("btnOk.ImageIndex"), Integer)
        Me.btnOk.ImeMode = CType(resources.GetObject("btnOk.ImeMode"), System.Windows.Forms.ImeMode)
        Me.btnOk.Location = CType(resources.GetObject("btnOk.Location"), System.Drawing.Point)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.RightToLeft = CType(resources.GetObject("btnOk.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.btnOk.Size = CType(resources.GetObject("btnOk.Size"), System.Drawing.Size)
        Me.btnOk.TabIndex = CType(resources.GetObject("btnOk.TabIndex"), Integer)
        Me.btnOk.Text = resources.GetString("btnOk.Text")
        Me.btnOk.TextAlign = CType(resources.GetObject("btnOk.TextAlign"), System.Drawing.ContentAlignment)
        Me.btnOk.Visible = CType(resources.GetObject("btnOk.Visible"), Boolean)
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
        'GroupBox1
        '
        Me.GroupBox1.AccessibleDescription = CType(resources.GetObject("GroupBox1.AccessibleDescription"), String)
        Me.GroupBox1.AccessibleName = CType(resources.GetObject("GroupBox1.AccessibleName"), String)
        Me.GroupBox1.Anchor = CType(resources.GetObject("GroupBox1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackgroundImage = CType(resources.GetObject("GroupBox1.BackgroundImage"), System.Drawing.Image)
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.txtGear})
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
        'txtGear
        '
        Me.txtGear.AccessibleDescription = CType(resources.GetObject("txtGear.AccessibleDescription"), String)
        Me.txtGear.AccessibleName = CType(resources.GetObject("txtGear.AccessibleName"), String)
        Me.txtGear.Anchor = CType(resources.GetObject("txtGear.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.txtGear.AutoSize = CType(resources.GetObject("txtGear.AutoSize"), Boolean)
        Me.txtGear.BackgroundImage = CType(resources.GetObject("txtGear.BackgroundImage"), System.Drawing.Image)
        Me.txtGear.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtGear.Dock = CType(resources.GetObject("txtGear.Dock"), System.Windows.Forms.DockStyle)
        Me.txtGear.Enabled = CType(resources.GetObject("txtGear.Enabled"), Boolean)
        Me.txtGear.Font = CType(resources.GetObject("txtGear.Font"), System.Drawing.Font)
        Me.txtGear.ImeMode = CType(resources.GetObject("txtGear.ImeMode"), System.Windows.Forms.ImeMode)
        Me.txtGear.Location = CType(resources.GetObject("txtGear.Location"), System.Drawing.Point)
        Me.txtGear.MaxLength = CType(resources.GetObject("txtGear.MaxLength"), Integer)
        Me.txtGear.Multiline = CType(resources.GetObject("txtGear.Multiline"), Boolean)
        Me.txtGear.Name = "txtGear"
        Me.txtGear.PasswordChar = CType(resources.GetObject("txtGear.PasswordChar"), Char)
        Me.txtGear.ReadOnly = True
        Me.txtGear.RightToLeft = CType(resources.GetObject("txtGear.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.txtGear.ScrollBars = CType(resources.GetObject("txtGear.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.txtGear.Size = CType(resources.GetObject("txtGear.Size"), System.Drawing.Size)
        Me.txtGear.TabIndex = CType(resources.GetObject("txtGear.TabIndex"), Integer)
        Me.txtGear.Text = resources.GetString("txtGear.Text")
        Me.txtGear.TextAlign = CType(resources.GetObject("txtGear.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.txtGear.Visible = CType(resources.GetObject("txtGear.Visible"), Boolean)
        Me.txtGear.WordWrap = CType(resources.GetObject("txtGear.WordWrap"), Boolean)
        '
        'GroupBox2
        '
        Me.GroupBox2.AccessibleDescription = CType(resources.GetObject("GroupBox2.AccessibleDescription"), String)
        Me.GroupBox2.AccessibleName = CType(resources.GetObject("GroupBox2.AccessibleName"), String)
        Me.GroupBox2.Anchor = CType(resources.GetObject("GroupBox2.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.BackgroundImage = CType(resources.GetObject("GroupBox2.BackgroundImage"), System.Drawing.Image)
        Me.GroupBox2.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label2, Me.txtPower, Me.txtBrake, Me.Label3})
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
        'Label2
        '
        Me.Label2.AccessibleDescription = CType(resources.GetObject("Label2.AccessibleDescription"), String)
        Me.Label2.AccessibleName = CType(resources.GetObject("Label2.AccessibleName"), String)
        Me.Label2.Anchor = CType(resources.GetObject("Label2.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = CType(resources.GetObject("Label2.AutoSize"), Boolean)
        Me.Label2.Dock = CType(resources.GetObject("Label2.Dock"), System.Windows.Forms.DockStyle)
        Me.Label2.Enabled = CType(resources.GetObject("Label2.Enabled"), Boolean)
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
        'txtPower
        '
        Me.txtPower.AccessibleDescription = CType(resources.GetObject("txtPower.AccessibleDescription"), String)
        Me.txtPower.AccessibleName = CType(resources.GetObject("txtPower.AccessibleName"), String)
        Me.txtPower.Anchor = CType(resources.GetObject("txtPower.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.txtPower.AutoSize = CType(resources.GetObject("txtPower.AutoSize"), Boolean)
        Me.txtPower.BackgroundImage = CType(resources.GetObject("txtPower.BackgroundImage"), System.Drawing.Image)
        Me.txtPower.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtPower.Dock = CType(resources.GetObject("txtPower.Dock"), System.Windows.Forms.DockStyle)
        Me.txtPower.Enabled = CType(resources.GetObject("txtPower.Enabled"), Boolean)
        Me.txtPower.Font = CType(resources.GetObject("txtPower.Font"), System.Drawing.Font)
        Me.txtPower.ImeMode = CType(resources.GetObject("txtPower.ImeMode"), System.Windows.Forms.ImeMode)
        Me.txtPower.Location = CType(resources.GetObject("txtPower.Location"), System.Drawing.Point)
        Me.txtPower.MaxLength = CType(resources.GetObject("txtPower.MaxLength"), Integer)
        Me.txtPower.Multiline = CType(resources.GetObject("txtPower.Multiline"), Boolean)
        Me.txtPower.Name = "txtPower"
        Me.txtPower.PasswordChar = CType(resources.GetObject("txtPower.PasswordChar"), Char)
        Me.txtPower.ReadOnly = True
        Me.txtPower.RightToLeft = CType(resources.GetObject("txtPower.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.txtPower.ScrollBars = CType(resources.GetObject("txtPower.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.txtPower.Size = CType(resources.GetObject("txtPower.Size"), System.Drawing.Size)
        Me.txtPower.TabIndex = CType(resources.GetObject("txtPower.TabIndex"), Integer)
        Me.txtPower.Text = resources.GetString("txtPower.Text")
        Me.txtPower.TextAlign = CType(resources.GetObject("txtPower.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.txtPower.Visible = CType(resources.GetObject("txtPower.Visible"), Boolean)
        Me.txtPower.WordWrap = CType(resources.GetObject("txtPower.WordWrap"), Boolean)
        '
        'txtBrake
        '
        Me.txtBrake.AccessibleDescription = CType(resources.GetObject("txtBrake.AccessibleDescription"), String)
        Me.txtBrake.AccessibleName = CType(resources.GetObject("txtBrake.AccessibleName"), String)
        Me.txtBrake.Anchor = CType(resources.GetObject("txtBrake.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.txtBrake.AutoSize = CType(resources.GetObject("txtBrake.AutoSize"), Boolean)
        Me.txtBrake.BackgroundImage = CType(resources.GetObject("txtBrake.BackgroundImage"), System.Drawing.Image)
        Me.txtBrake.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtBrake.Dock = CType(resources.GetObject("txtBrake.Dock"), System.Windows.Forms.DockStyle)
        Me.txtBrake.Enabled = CType(resources.GetObject("txtBrake.Enabled"), Boolean)
        Me.txtBrake.Font = CType(resources.GetObject("txtBrake.Font"), System.Drawing.Font)
        Me.txtBrake.ImeMode = CType(resources.GetObject("txtBrake.ImeMode"), System.Windows.Forms.ImeMode)
        Me.txtBrake.Location = CType(resources.GetObject("txtBrake.Location"), System.Drawing.Point)
        Me.txtBrake.MaxLength = CType(resources.GetObject("txtBrake.MaxLength"), Integer)
        Me.txtBrake.Multiline = CType(resources.GetObject("txtBrake.Multiline"), Boolean)
        Me.txtBrake.Name = "txtBrake"
        Me.txtBrake.PasswordChar = CType(resources.GetObject("txtBrake.PasswordChar"), Char)
        Me.txtBrake.ReadOnly = True
        Me.txtBrake.RightToLeft = CType(resources.GetObject("txtBrake.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.txtBrake.ScrollBars = CType(resources.GetObject("txtBrake.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.txtBrake.Size = CType(resources.GetObject("txtBrake.Size"), System.Drawing.Size)
        Me.txtBrake.TabIndex = CType(resources.GetObject("txtBrake.TabIndex"), Integer)
        Me.txtBrake.Text = resources.GetString("txtBrake.Text")
        Me.txtBrake.TextAlign = CType(resources.GetObject("txtBrake.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.txtBrake.Visible = CType(resources.GetObject("txtBrake.Visible"), Boolean)
        Me.txtBrake.WordWrap = CType(resources.GetObject("txtBrake.WordWrap"), Boolean)
        '
        'Label3
        '
        Me.Label3.AccessibleDescription = CType(resources.GetObject("Label3.AccessibleDescription"), String)
        Me.Label3.AccessibleName = CType(resources.GetObject("Label3.AccessibleName"), String)
        Me.Label3.Anchor = CType(resources.GetObject("Label3.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = CType(resources.GetObject("Label3.AutoSize"), Boolean)
        Me.Label3.Dock = CType(resources.GetObject("Label3.Dock"), System.Windows.Forms.DockStyle)
        Me.Label3.Enabled = CType(resources.GetObject("Label3.Enabled"), Boolean)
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
        'TsNotchForm
        '
        Me.AcceptButton = Me.btnOk
        Me.AccessibleDescription = CType(resources.GetObject("$this.AccessibleDescription"), String)
        Me.AccessibleName = CType(resources.GetObject("$this.AccessibleName"), String)
        Me.Anchor = CType(resources.GetObject("$this.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.AutoScaleBaseSize = CType(resources.GetObject("$this.AutoScaleBaseSize"), System.Drawing.Size)
        Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
        Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
        Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.CancelButton = Me.btnOk
        Me.ClientSize = CType(resources.GetObject("$this.ClientSize"), System.Drawing.Size)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox1, Me.Label1, Me.btnOk, Me.GroupBox2})
        Me.Dock = CType(resources.GetObject("$this.Dock"), System.Windows.Forms.DockStyle)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximizeBox = False
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.MinimizeBox = False
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "TsNotchForm"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ShowInTaskbar = False
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.Visible = CType(resources.GetObject("$this.Visible"), Boolean)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
