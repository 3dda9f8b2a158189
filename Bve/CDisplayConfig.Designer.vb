Partial Class CDisplayConfig
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CDisplayConfig))
        Me.radFullscreen = New System.Windows.Forms.RadioButton
        Me.radWindow = New System.Windows.Forms.RadioButton
        Me.btnOk = New System.Windows.Forms.Button
        Me.chkConfirm = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.ComboBox2 = New System.Windows.Forms.ComboBox
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'radFullscreen
        '
        Me.radFullscreen.AccessibleDescription = CType(resources.GetObject("radFullscreen.AccessibleDescription"), String)
        Me.radFullscreen.AccessibleName = CType(resources.GetObject("radFullscreen.AccessibleName"), String)
        Me.radFullscreen.Anchor = CType(resources.GetObject("radFullscreen.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.radFullscreen.Appearance = CType(resources.GetObject("radFullscreen.Appearance"), System.Windows.Forms.Appearance)
        Me.radFullscreen.BackgroundImage = CType(resources.GetObject("radFullscreen.BackgroundImage"), System.Drawing.Image)
        Me.radFullscreen.CheckAlign = CType(resources.GetObject("radFullscreen.CheckAlign"), System.Drawing.ContentAlignment)
        Me.radFullscreen.Checked = True
        Me.radFullscreen.Dock = CType(resources.GetObject("radFullscreen.Dock"), System.Windows.Forms.DockStyle)
        Me.radFullscreen.Enabled = CType(resources.GetObject("radFullscreen.Enabled"), Boolean)
        Me.radFullscreen.FlatStyle = CType(resources.GetObject("radFullscreen.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.radFullscreen.Font = CType(resources.GetObject("radFullscreen.Font"), System.Drawing.Font)
        Me.radFullscreen.Image = CType(resources.GetObject("radFullscreen.Image"), System.Drawing.Image)
        Me.radFullscreen.ImageAlign = CType(resources.GetObject("radFullscreen.ImageAlign"), System.Drawing.ContentAlignment)
        Me.radFullscreen.ImageIndex = CType(resources.GetObject("radFullscreen.ImageIndex"), Integer)
        Me.radFullscreen.ImeMode = CType(resources.GetObject("radFullscreen.ImeMode"), System.Windows.Forms.ImeMode)
        Me.radFullscreen.Location = CType(resources.GetObject("radFullscreen.Location"), System.Drawing.Point)
        Me.radFullscreen.Name = "radFullscreen"
        Me.radFullscreen.RightToLeft = CType(resources.GetObject("radFullscreen.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.radFullscreen.Size = CType(resources.GetObject("radFullscreen.Size"), System.Drawing.Size)
        Me.radFullscreen.TabIndex = CType(resources.GetObject("radFullscreen.TabIndex"), Integer)
        Me.radFullscreen.TabStop = True
        Me.radFullscreen.Text = resources.GetString("radFullscreen.Text")
        Me.radFullscreen.TextAlign = CType(resources.GetObject("radFullscreen.TextAlign"), System.Drawing.ContentAlignment)
        Me.radFullscreen.Visible = CType(resources.GetObject("radFullscreen.Visible"), Boolean)
        '
        'radWindow
        '
        Me.radWindow.AccessibleDescription = CType(resources.GetObject("radWindow.AccessibleDescription"), String)
        Me.radWindow.AccessibleName = CType(resources.GetObject("radWindow.AccessibleName"), String)
        Me.radWindow.Anchor = CType(resources.GetObject("radWindow.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.radWindow.Appearance = CType(resources.GetObject("radWindow.Appearance"), System.Windows.Forms.Appearance)
        Me.radWindow.BackgroundImage = CType(resources.GetObject("radWindow.BackgroundImage"), System.Drawing.Image)
        Me.radWindow.CheckAlign = CType(resources.GetObject("radWindow.CheckAlign"), System.Drawing.ContentAlignment)
        Me.radWindow.Dock = CType(resources.GetObject("radWindow.Dock"), System.Windows.Forms.DockStyle)
        Me.radWindow.Enabled = CType(resources.GetObject("radWindow.Enabled"), Boolean)
        Me.radWindow.FlatStyle = CType(resources.GetObject("radWindow.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.radWindow.Font = CType(resources.GetObject("radWindow.Font"), System.Drawing.Font)
        Me.radWindow.Image = CType(resources.GetObject("radWindow.Image"), System.Drawing.Image)
        Me.radWindow.ImageAlign = CType(resources.GetObject("radWindow.ImageAlign"), System.Drawing.ContentAlignment)
        Me.radWindow.ImageIndex = CType(resources.GetObject("radWindow.ImageIndex"), Integer)
        Me.radWindow.ImeMode = CType(resources.GetObject("radWindow.ImeMode"), System.Windows.Forms.ImeMode)
        Me.radWindow.Location = CType(resources.GetObject("radWindow.Location"), System.Drawing.Point)
        Me.radWindow.Name = "radWindow"
        Me.radWindow.RightToLeft = CType(resources.GetObject("radWindow.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.radWindow.Size = CType(resources.GetObject("radWindow.Size"), System.Drawing.Size)
        Me.radWindow.TabIndex = CType(resources.GetObject("radWindow.TabIndex"), Integer)
        Me.radWindow.Text = resources.GetString("radWindow.Text")
        Me.radWindow.TextAlign = CType(resources.GetObject("radWindow.TextAlign"), System.Drawing.ContentAlignment)
        Me.radWindow.Visible = CType(resources.GetObject("radWindow.Visible"), Boolean)
        '
        'btnOk
        '
        Me.btnOk.AccessibleDescription = CType(resources.GetObject("btnOk.AccessibleDescription"), String)
        Me.btnOk.AccessibleName = CType(resources.GetObject("btnOk.AccessibleName"), String)
        Me.btnOk.Anchor = CType(resources.GetObject("btnOk.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnOk.BackgroundImage = CType(resources.GetObject("btnOk.BackgroundImage"), System.Drawing.Image)
        Me.btnOk.DialogResult = System.Windows.Forms.DialogResult.OK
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
        'chkConfirm
        '
        Me.chkConfirm.AccessibleDescription = CType(resources.GetObject("chkConfirm.AccessibleDescription"), String)
        Me.chkConfirm.AccessibleName = CType(resources.GetObject("chkConfirm.AccessibleName"), String)
        Me.chkConfirm.Anchor = CType(resources.GetObject("chkConfirm.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.chkConfirm.Appearance = CType(resources.GetObject("chkConfirm.Appearance"), System.Windows.Forms.Appearance)
        Me.chkConfirm.BackgroundImage = CType(resources.GetObject("chkConfirm.BackgroundImage"), System.Drawing.Image)
        Me.chkConfirm.CheckAlign = CType(resources.GetObject("chkConfirm.CheckAlign"), System.Drawing.ContentAlignment)
        Me.chkConfirm.Dock = CType(resources.GetObject("chkConfirm.Dock"), System.Windows.Forms.DockStyle)
        Me.chkConfirm.Enabled = CType(resources.GetObject("chkConfirm.Enabled"), Boolean)
        Me.chkConfirm.FlatStyle = CType(resources.GetObject("chkConfirm.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.chkConfirm.Font = CType(resources.GetObject("chkConfirm.Font"), System.Drawing.Font)
        Me.chkConfirm.Image = CType(resources.GetObject("chkConfirm.Image"), System.Drawing.Image)
        Me.chkConfirm.ImageAlign = CType(resources.GetObject("chkConfirm.ImageAlign"), System.Drawing.ContentAlignment)
        Me.chkConfirm.ImageIndex = CType(resources.GetObject("chkConfirm.ImageIndex"), Integer)
        Me.chkConfirm.ImeMode = CType(resources.GetObject("chkConfirm.ImeMode"), System.Windows.Forms.ImeMode)
        Me.chkConfirm.Location = CType(resources.GetObject("chkConfirm.Location"), System.Drawing.Point)
        Me.chkConfirm.Name = "chkConfirm"
        Me.chkConfirm.RightToLeft = CType(resources.GetObject("chkConfirm.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.chkConfirm.Size = CType(resources.GetObject("chkConfirm.Size"), System.Drawing.Size)
        Me.chkConfirm.TabIndex = CType(resources.GetObject("chkConfirm.TabIndex"), Integer)
        Me.chkConfirm.Text = resources.GetString("chkConfirm.Text")
        Me.chkConfirm.TextAlign = CType(resources.GetObject("chkConfirm.TextAlign"), System.Drawing.ContentAlignment)
        Me.chkConfirm.Visible = CType(resources.GetObject("chkConfirm.Visible"), Boolean)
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
        'ComboBox2
        '
        Me.ComboBox2.AccessibleDescription = CType(resources.GetObject("ComboBox2.AccessibleDescription"), String)
        Me.ComboBox2.AccessibleName = CType(resources.GetObject("ComboBox2.AccessibleName"), String)
        Me.ComboBox2.Anchor = CType(resources.GetObject("ComboBox2.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ComboBox2.BackgroundImage = CType(resources.GetObject("ComboBox2.BackgroundImage"), System.Drawing.Image)
        Me.ComboBox2.Dock = CType(resources.GetObject("ComboBox2.Dock"), System.Windows.Forms.DockStyle)
        Me.ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox2.Enabled = CType(resources.GetObject("ComboBox2.Enabled"), Boolean)
        Me.ComboBox2.Font = CType(resources.GetObject("ComboBox2.Font"), System.Drawing.Font)
        Me.ComboBox2.ImeMode = CType(resources.GetObject("ComboBox2.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ComboBox2.IntegralHeight = CType(resources.GetObject("ComboBox2.IntegralHeight"), Boolean)
        Me.ComboBox2.ItemHeight = CType(resources.GetObject("ComboBox2.ItemHeight"), Integer)
        Me.ComboBox2.Items.AddRange(New Object() {resources.GetString("ComboBox2.Items.Items"), resources.GetString("ComboBox2.Items.Items1")})
        Me.ComboBox2.Location = CType(resources.GetObject("ComboBox2.Location"), System.Drawing.Point)
        Me.ComboBox2.MaxDropDownItems = CType(resources.GetObject("ComboBox2.MaxDropDownItems"), Integer)
        Me.ComboBox2.MaxLength = CType(resources.GetObject("ComboBox2.MaxLength"), Integer)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.RightToLeft = CType(resources.GetObject("ComboBox2.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ComboBox2.Size = CType(resources.GetObject("ComboBox2.Size"), System.Drawing.Size)
        Me.ComboBox2.TabIndex = CType(resources.GetObject("ComboBox2.TabIndex"), Integer)
        Me.ComboBox2.Text = resources.GetString("ComboBox2.Text")
        Me.ComboBox2.Visible = CType(resources.GetObject("ComboBox2.Visible"), Boolean)
        '
        'ComboBox1
        '
        Me.ComboBox1.AccessibleDescription = CType(resources.GetObject("ComboBox1.AccessibleDescription"), String)
        Me.ComboBox1.AccessibleName = CType(resources.GetObject("ComboBox1.AccessibleName"), String)
        Me.ComboBox1.Anchor = CType(resources.GetObject("ComboBox1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ComboBox1.BackgroundImage = CType(resources.GetObject("ComboBox1.BackgroundImage"), System.Drawing.Image)
        Me.ComboBox1.Dock = CType(resources.GetObject("ComboBox1.Dock"), System.Windows.Forms.DockStyle)
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Enabled = CType(resources.GetObject("ComboBox1.Enabled"), Boolean)
        Me.ComboBox1.Font = CType(resources.GetObject("ComboBox1.Font"), System.Drawing.Font)
        Me.ComboBox1.ImeMode = CType(resources.GetObject("ComboBox1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ComboBox1.IntegralHeight = CType(resources.GetObject("ComboBox1.IntegralHeight"), Boolean)
        Me.ComboBox1.ItemHeight = CType(resources.GetObject("ComboBox1.ItemHeight"), Integer)
        Me.ComboBox1.Items.AddRange(New Object() {resources.GetString("ComboBox1.Items.Items"), resources.GetString("ComboBox1.Items.Items1"), resources.GetString("ComboBox1.Items.Items2")})
        Me.ComboBox1.Location = CType(resources.GetObject("ComboBox1.Location"), System.Drawing.Point)
        Me.ComboBox1.MaxDropDownItems = CType(resources.GetObject("ComboBox1.MaxDropDownItems"), Integer)
        Me.ComboBox1.MaxLength = CType(resources.GetObject("ComboBox1.MaxLength"), Integer)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.RightToLeft = CType(resources.GetObject("ComboBox1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ComboBox1.Size = CType(resources.GetObject("ComboBox1.Size"), System.Drawing.Size)
        Me.ComboBox1.TabIndex = CType(resources.GetObject("ComboBox1.TabIndex"), Integer)
        Me.ComboBox1.Text = resources.GetString("ComboBox1.Text")
        Me.ComboBox1.Visible = CType(resources.GetObject("ComboBox1.Visible"), Boolean)
        '
        'btnCancel
        '
        Me.btnCancel.AccessibleDescription = CType(resources.GetObject("btnCancel.AccessibleDescription"), String)
        Me.btnCancel.AccessibleName = CType(resources.GetObject("btnCancel.AccessibleName"), String)
        Me.btnCancel.Anchor = CType(resources.GetObject("btnCancel.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackgroundImage = CType(resources.GetObject("btnCancel.BackgroundImage"), System.Drawing.Image)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Dock = CType(resources.GetObject("btnCancel.Dock"), System.Windows.Forms.DockStyle)
        Me.btnCancel.Enabled = CType(resources.GetObject("btnCancel.Enabled"), Boolean)
        Me.btnCancel.FlatStyle = CType(resources.GetObject("btnCancel.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.btnCancel.Font = CType(resources.GetObject("btnCancel.Font"), System.Drawing.Font)
        Me.btnCancel.Image = CType(resources.GetObject("btnCancel.Image"), System.Drawing.Image)
        Me.btnCancel.ImageAlign = CType(resources.GetObject("btnCancel.ImageAlign"), System.Drawing.ContentAlignment)
        Me.btnCancel.ImageIndex = CType(resources.GetObject("btnCancel.ImageIndex"), Integer)
        Me.btnCancel.ImeMode = CType(resources.GetObject("btnCancel.ImeMode"), System.Windows.Forms.ImeMode)
        Me.btnCancel.Location = CType(resources.GetObject("btnCancel.Location"), System.Drawing.Point)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.RightToLeft = CType(resources.GetObject("btnCancel.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.btnCancel.Size = CType(resources.GetObject("btnCancel.Size"), System.Drawing.Size)
        Me.btnCancel.TabIndex = CType(resources.GetObject("btnCancel.TabIndex"), Integer)
        Me.btnCancel.Text = resources.GetString("btnCancel.Text")
        Me.btnCancel.TextAlign = CType(resources.GetObject("btnCancel.TextAlign"), System.Drawing.ContentAlignment)
        Me.btnCancel.Visible = CType(resources.GetObject("btnCancel.Visible"), Boolean)
        '
        'CDisplayConfig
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
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = CType(resources.GetObject("$this.ClientSize"), System.Drawing.Size)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnOk, Me.ComboBox1, Me.ComboBox2, Me.chkConfirm, Me.radWindow, Me.radFullscreen, Me.Label1, Me.Label2, Me.btnCancel})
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
        Me.Name = "CDisplayConfig"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ShowInTaskbar = False
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.Visible = CType(resources.GetObject("$this.Visible"), Boolean)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents radFullscreen As System.Windows.Forms.RadioButton
    Friend WithEvents radWindow As System.Windows.Forms.RadioButton
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents chkConfirm As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label

End Class
