Partial Class Joystick
    Inherits System.Windows.Forms.Form

    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents ListBox1 As System.Windows.Forms.ListBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents radTwo As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents radOne As System.Windows.Forms.RadioButton
    Friend WithEvents chkUseRev As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cbxPower As System.Windows.Forms.ComboBox
    Friend WithEvents cbxBrake As System.Windows.Forms.ComboBox
    Friend WithEvents chkOne As System.Windows.Forms.CheckBox
    Friend WithEvents chkPower As System.Windows.Forms.CheckBox
    Friend WithEvents chkBrake As System.Windows.Forms.CheckBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents cbxOne As System.Windows.Forms.ComboBox
    Friend WithEvents chkRev As System.Windows.Forms.CheckBox
    Friend WithEvents cbxRev As System.Windows.Forms.ComboBox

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

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Joystick))
        Me.ListBox1 = New System.Windows.Forms.ListBox
        Me.btnOk = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.radTwo = New System.Windows.Forms.RadioButton
        Me.radOne = New System.Windows.Forms.RadioButton
        Me.chkUseRev = New System.Windows.Forms.CheckBox
        Me.cbxPower = New System.Windows.Forms.ComboBox
        Me.cbxBrake = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.chkPower = New System.Windows.Forms.CheckBox
        Me.chkBrake = New System.Windows.Forms.CheckBox
        Me.chkRev = New System.Windows.Forms.CheckBox
        Me.cbxRev = New System.Windows.Forms.ComboBox
        Me.cbxOne = New System.Windows.Forms.ComboBox
        Me.chkOne = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ListBox1
        '
        Me.ListBox1.AccessibleDescription = CType(resources.GetObject("ListBox1.AccessibleDescription"), String)
        Me.ListBox1.AccessibleName = CType(resources.GetObject("ListBox1.AccessibleName"), String)
        Me.ListBox1.Anchor = CType(resources.GetObject("ListBox1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ListBox1.BackgroundImage = CType(resources.GetObject("ListBox1.BackgroundImage"), System.Drawing.Image)
        Me.ListBox1.ColumnWidth = CType(resources.GetObject("ListBox1.ColumnWidth"), Integer)
        Me.ListBox1.Dock = CType(resources.GetObject("ListBox1.Dock"), System.Windows.Forms.DockStyle)
        Me.ListBox1.Enabled = CType(resources.GetObject("ListBox1.Enabled"), Boolean)
        Me.ListBox1.Font = CType(resources.GetObject("ListBox1.Font"), System.Drawing.Font)
        Me.ListBox1.HorizontalExtent = CType(resources.GetObject("ListBox1.HorizontalExtent"), Integer)
        Me.ListBox1.HorizontalScrollbar = CType(resources.GetObject("ListBox1.HorizontalScrollbar"), Boolean)
        Me.ListBox1.ImeMode = CType(resources.GetObject("ListBox1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ListBox1.IntegralHeight = CType(resources.GetObject("ListBox1.IntegralHeight"), Boolean)
        Me.ListBox1.ItemHeight = CType(resources.GetObject("ListBox1.ItemHeight"), Integer)
        Me.ListBox1.Location = CType(resources.GetObject("ListBox1.Location"), System.Drawing.Point)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.RightToLeft = CType(resources.GetObject("ListBox1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ListBox1.ScrollAlwaysVisible = CType(resources.GetObject("ListBox1.ScrollAlwaysVisible"), Boolean)
        Me.ListBox1.Size = CType(resources.GetObject("ListBox1.Size"), System.Drawing.Size)
        Me.ListBox1.TabIndex = CType(resources.GetObject("ListBox1.TabIndex"), Integer)
        Me.ListBox1.Visible = CType(resources.GetObject("ListBox1.Visible"), Boolean)
        '
        'btnOk
        '
        Me.btnOk.AccessibleDescription = CType(resources.GetObject("btnOk.AccessibleDescription"), String)
        Me.btnOk.AccessibleName = CType(resources.GetObject("btnOk.AccessibleName"), String)
        Me.btnOk.Anchor = CType(resources.GetObject("btnOk.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.btnOk.BackgroundImage = CType(resources.GetObject("btnOk.BackgroundImage"), System.Drawing.Image)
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
        'radTwo
        '
        Me.radTwo.AccessibleDescription = CType(resources.GetObject("radTwo.AccessibleDescription"), String)
        Me.radTwo.AccessibleName = CType(resources.GetObject("radTwo.AccessibleName"), String)
        Me.radTwo.Anchor = CType(resources.GetObject("radTwo.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.radTwo.Appearance = CType(resources.GetObject("radTwo.Appearance"), System.Windows.Forms.Appearance)
        Me.radTwo.BackgroundImage = CType(resources.GetObject("radTwo.BackgroundImage"), System.Drawing.Image)
        Me.radTwo.CheckAlign = CType(resources.GetObject("radTwo.CheckAlign"), System.Drawing.ContentAlignment)
        Me.radTwo.Dock = CType(resources.GetObject("radTwo.Dock"), System.Windows.Forms.DockStyle)
        Me.radTwo.Enabled = CType(resources.GetObject("radTwo.Enabled"), Boolean)
        Me.radTwo.FlatStyle = CType(resources.GetObject("radTwo.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.radTwo.Font = CType(resources.GetObject("radTwo.Font"), System.Drawing.Font)
        Me.radTwo.Image = CType(resources.GetObject("radTwo.Image"), System.Drawing.Image)
        Me.radTwo.ImageAlign = CType(resources.GetObject("radTwo.ImageAlign"), System.Drawing.ContentAlignment)
        Me.radTwo.ImageIndex = CType(resources.GetObject("radTwo.ImageIndex"), Integer)
        Me.radTwo.ImeMode = CType(resources.GetObject("radTwo.ImeMode"), System.Windows.Forms.ImeMode)
        Me.radTwo.Location = CType(resources.GetObject("radTwo.Location"), System.Drawing.Point)
        Me.radTwo.Name = "radTwo"
        Me.radTwo.RightToLeft = CType(resources.GetObject("radTwo.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.radTwo.Size = CType(resources.GetObject("radTwo.Size"), System.Drawing.Size)
        Me.radTwo.TabIndex = CType(resources.GetObject("radTwo.TabIndex"), Integer)
        Me.radTwo.Text = resources.GetString("radTwo.Text")
        Me.radTwo.TextAlign = CType(resources.GetObject("radTwo.TextAlign"), System.Drawing.ContentAlignment)
        Me.radTwo.Visible = CType(resources.GetObject("radTwo.Visible"), Boolean)
        '
        'radOne
        '
        Me.radOne.AccessibleDescription = CType(resources.GetObject("radOne.AccessibleDescription"), String)
        Me.radOne.AccessibleName = CType(resources.GetObject("radOne.AccessibleName"), String)
        Me.radOne.Anchor = CType(resources.GetObject("radOne.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.radOne.Appearance = CType(resources.GetObject("radOne.Appearance"), System.Windows.Forms.Appearance)
        Me.radOne.BackgroundImage = CType(resources.GetObject("radOne.BackgroundImage"), System.Drawing.Image)
        Me.radOne.CheckAlign = CType(resources.GetObject("radOne.CheckAlign"), System.Drawing.ContentAlignment)
        Me.radOne.Checked = True
        Me.radOne.Dock = CType(resources.GetObject("radOne.Dock"), System.Windows.Forms.DockStyle)
        Me.radOne.Enabled = CType(resources.GetObject("radOne.Enabled"), Boolean)
        Me.radOne.FlatStyle = CType(resources.GetObject("radOne.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.radOne.Font = CType(resources.GetObject("radOne.Font"), System.Drawing.Font)
        Me.radOne.Image = CType(resources.GetObject("radOne.Image"), System.Drawing.Image)
        Me.radOne.ImageAlign = CType(resources.GetObject("radOne.ImageAlign"), System.Drawing.ContentAlignment)
        Me.radOne.ImageIndex = CType(resources.GetObject("radOne.ImageIndex"), Integer)
        Me.radOne.ImeMode = CType(resources.GetObject("radOne.ImeMode"), System.Windows.Forms.ImeMode)
        Me.radOne.Location = CType(resources.GetObject("radOne.Location"), System.Drawing.Point)
        Me.radOne.Name = "radOne"
        Me.radOne.RightToLeft = CType(resources.GetObject("radOne.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.radOne.Size = CType(resources.GetObject("radOne.Size"), System.Drawing.Size)
        Me.radOne.TabIndex = CType(resources.GetObject("radOne.TabIndex"), Integer)
        Me.radOne.TabStop = True
        Me.radOne.Text = resources.GetString("radOne.Text")
        Me.radOne.TextAlign = CType(resources.GetObject("radOne.TextAlign"), System.Drawing.ContentAlignment)
        Me.radOne.Visible = CType(resources.GetObject("radOne.Visible"), Boolean)
        '
        'chkUseRev
        '
        Me.chkUseRev.AccessibleDescription = CType(resources.GetObject("chkUseRev.AccessibleDescription"), String)
        Me.chkUseRev.AccessibleName = CType(resources.GetObject("chkUseRev.AccessibleName"), String)
        Me.chkUseRev.Anchor = CType(resources.GetObject("chkUseRev.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.chkUseRev.Appearance = CType(resources.GetObject("chkUseRev.Appearance"), System.Windows.Forms.Appearance)
        Me.chkUseRev.BackgroundImage = CType(resources.GetObject("chkUseRev.BackgroundImage"), System.Drawing.Image)
        Me.chkUseRev.CheckAlign = CType(resources.GetObject("chkUseRev.CheckAlign"), System.Drawing.ContentAlignment)
        Me.chkUseRev.Dock = CType(resources.GetObject("chkUseRev.Dock"), System.Windows.Forms.DockStyle)
        Me.chkUseRev.Enabled = CType(resources.GetObject("chkUseRev.Enabled"), Boolean)
        Me.chkUseRev.FlatStyle = CType(resources.GetObject("chkUseRev.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.chkUseRev.Font = CType(resources.GetObject("chkUseRev.Font"), System.Drawing.Font)
        Me.chkUseRev.Image = CType(resources.GetObject("chkUseRev.Image"), System.Drawing.Image)
        Me.chkUseRev.ImageAlign = CType(resources.GetObject("chkUseRev.ImageAlign"), System.Drawing.ContentAlignment)
        Me.chkUseRev.ImageIndex = CType(resources.GetObject("chkUseRev.ImageIndex"), Integer)
        Me.chkUseRev.ImeMode = CType(resources.GetObject("chkUseRev.ImeMode"), System.Windows.Forms.ImeMode)
        Me.chkUseRev.Location = CType(resources.GetObject("chkUseRev.Location"), System.Drawing.Point)
        Me.chkUseRev.Name = "chkUseRev"
        Me.chkUseRev.RightToLeft = CType(resources.GetObject("chkUseRev.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.chkUseRev.Size = CType(resources.GetObject("chkUseRev.Size"), System.Drawing.Size)
        Me.chkUseRev.TabIndex = CType(resources.GetObject("chkUseRev.TabIndex"), Integer)
        Me.chkUseRev.Text = resources.GetString("chkUseRev.Text")
        Me.chkUseRev.TextAlign = CType(resources.GetObject("chkUseRev.TextAlign"), System.Drawing.ContentAlignment)
        Me.chkUseRev.Visible = CType(resources.GetObject("chkUseRev.Visible"), Boolean)
        '
        'cbxPower
        '
        Me.cbxPower.AccessibleDescription = CType(resources.GetObject("cbxPower.AccessibleDescription"), String)
        Me.cbxPower.AccessibleName = CType(resources.GetObject("cbxPower.AccessibleName"), String)
        Me.cbxPower.Anchor = CType(resources.GetObject("cbxPower.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cbxPower.BackgroundImage = CType(resources.GetObject("cbxPower.BackgroundImage"), System.Drawing.Image)
        Me.cbxPower.Dock = CType(resources.GetObject("cbxPower.Dock"), System.Windows.Forms.DockStyle)
        Me.cbxPower.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxPower.Enabled = CType(resources.GetObject("cbxPower.Enabled"), Boolean)
        Me.cbxPower.Font = CType(resources.GetObject("cbxPower.Font"), System.Drawing.Font)
        Me.cbxPower.ImeMode = CType(resources.GetObject("cbxPower.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cbxPower.IntegralHeight = CType(resources.GetObject("cbxPower.IntegralHeight"), Boolean)
        Me.cbxPower.ItemHeight = CType(resources.GetObject("cbxPower.ItemHeight"), Integer)
        Me.cbxPower.Items.AddRange(New Object() {resources.GetString("cbxPower.Items.Items"), resources.GetString("cbxPower.Items.Items1"), resources.GetString("cbxPower.Items.Items2"), resources.GetString("cbxPower.Items.Items3"), resources.GetString("cbxPower.Items.Items4"), resources.GetString("cbxPower.Items.Items5")})
        Me.cbxPower.Location = CType(resources.GetObject("cbxPower.Location"), System.Drawing.Point)
        Me.cbxPower.MaxDropDownItems = CType(resources.GetObject("cbxPower.MaxDropDownItems"), Integer)
        Me.cbxPower.MaxLength = CType(resources.GetObject("cbxPower.MaxLength"), Integer)
        Me.cbxPower.Name = "cbxPower"
        Me.cbxPower.RightToLeft = CType(resources.GetObject("cbxPower.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cbxPower.Size = CType(resources.GetObject("cbxPower.Size"), System.Drawing.Size)
        Me.cbxPower.TabIndex = CType(resources.GetObject("cbxPower.TabIndex"), Integer)
        Me.cbxPower.Text = resources.GetString("cbxPower.Text")
        Me.cbxPower.Visible = CType(resources.GetObject("cbxPower.Visible"), Boolean)
        '
        'cbxBrake
        '
        Me.cbxBrake.AccessibleDescription = CType(resources.GetObject("cbxBrake.AccessibleDescription"), String)
        Me.cbxBrake.AccessibleName = CType(resources.GetObject("cbxBrake.AccessibleName"), String)
        Me.cbxBrake.Anchor = CType(resources.GetObject("cbxBrake.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cbxBrake.BackgroundImage = CType(resources.GetObject("cbxBrake.BackgroundImage"), System.Drawing.Image)
        Me.cbxBrake.Dock = CType(resources.GetObject("cbxBrake.Dock"), System.Windows.Forms.DockStyle)
        Me.cbxBrake.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxBrake.Enabled = CType(resources.GetObject("cbxBrake.Enabled"), Boolean)
        Me.cbxBrake.Font = CType(resources.GetObject("cbxBrake.Font"), System.Drawing.Font)
        Me.cbxBrake.ImeMode = CType(resources.GetObject("cbxBrake.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cbxBrake.IntegralHeight = CType(resources.GetObject("cbxBrake.IntegralHeight"), Boolean)
        Me.cbxBrake.ItemHeight = CType(resources.GetObject("cbxBrake.ItemHeight"), Integer)
        Me.cbxBrake.Items.AddRange(New Object() {resources.GetString("cbxBrake.Items.Items"), resources.GetString("cbxBrake.Items.Items1"), resources.GetString("cbxBrake.Items.Items2"), resources.GetString("cbxBrake.Items.Items3"), resources.GetString("cbxBrake.Items.Items4"), resources.GetString("cbxBrake.Items.Items5")})
        Me.cbxBrake.Location = CType(resources.GetObject("cbxBrake.Location"), System.Drawing.Point)
        Me.cbxBrake.MaxDropDownItems = CType(resources.GetObject("cbxBrake.MaxDropDownItems"), Integer)
        Me.cbxBrake.MaxLength = CType(resources.GetObject("cbxBrake.MaxLength"), Integer)
        Me.cbxBrake.Name = "cbxBrake"
        Me.cbxBrake.RightToLeft = CType(resources.GetObject("cbxBrake.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cbxBrake.Size = CType(resources.GetObject("cbxBrake.Size"), System.Drawing.Size)
        Me.cbxBrake.TabIndex = CType(resources.GetObject("cbxBrake.TabIndex"), Integer)
        Me.cbxBrake.Text = resources.GetString("cbxBrake.Text")
        Me.cbxBrake.Visible = CType(resources.GetObject("cbxBrake.Visible"), Boolean)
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
        'chkPower
        '
        Me.chkPower.AccessibleDescription = CType(resources.GetObject("chkPower.AccessibleDescription"), String)
        Me.chkPower.AccessibleName = CType(resources.GetObject("chkPower.AccessibleName"), String)
        Me.chkPower.Anchor = CType(resources.GetObject("chkPower.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.chkPower.Appearance = CType(resources.GetObject("chkPower.Appearance"), System.Windows.Forms.Appearance)
        Me.chkPower.BackgroundImage = CType(resources.GetObject("chkPower.BackgroundImage"), System.Drawing.Image)
        Me.chkPower.CheckAlign = CType(resources.GetObject("chkPower.CheckAlign"), System.Drawing.ContentAlignment)
        Me.chkPower.Dock = CType(resources.GetObject("chkPower.Dock"), System.Windows.Forms.DockStyle)
        Me.chkPower.Enabled = CType(resources.GetObject("chkPower.Enabled"), Boolean)
        Me.chkPower.FlatStyle = CType(resources.GetObject("chkPower.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.chkPower.Font = CType(resources.GetObject("chkPower.Font"), System.Drawing.Font)
        Me.chkPower.Image = CType(resources.GetObject("chkPower.Image"), System.Drawing.Image)
        Me.chkPower.ImageAlign = CType(resources.GetObject("chkPower.ImageAlign"), System.Drawing.ContentAlignment)
        Me.chkPower.ImageIndex = CType(resources.GetObject("chkPower.ImageIndex"), Integer)
        Me.chkPower.ImeMode = CType(resources.GetObject("chkPower.ImeMode"), System.Windows.Forms.ImeMode)
        Me.chkPower.Location = CType(resources.GetObject("chkPower.Location"), System.Drawing.Point)
        Me.chkPower.Name = "chkPower"
        Me.chkPower.RightToLeft = CType(resources.GetObject("chkPower.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.chkPower.Size = CType(resources.GetObject("chkPower.Size"), System.Drawing.Size)
        Me.chkPower.TabIndex = CType(resources.GetObject("chkPower.TabIndex"), Integer)
        Me.chkPower.Text = resources.GetString("chkPower.Text")
        Me.chkPower.TextAlign = CType(resources.GetObject("chkPower.TextAlign"), System.Drawing.ContentAlignment)
        Me.chkPower.Visible = CType(resources.GetObject("chkPower.Visible"), Boolean)
        '
        'chkBrake
        '
        Me.chkBrake.AccessibleDescription = CType(resources.GetObject("chkBrake.AccessibleDescription"), String)
        Me.chkBrake.AccessibleName = CType(resources.GetObject("chkBrake.AccessibleName"), String)
        Me.chkBrake.Anchor = CType(resources.GetObject("chkBrake.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.chkBrake.Appearance = CType(resources.GetObject("chkBrake.Appearance"), System.Windows.Forms.Appearance)
        Me.chkBrake.BackgroundImage = CType(resources.GetObject("chkBrake.BackgroundImage"), System.Drawing.Image)
        Me.chkBrake.CheckAlign = CType(resources.GetObject("chkBrake.CheckAlign"), System.Drawing.ContentAlignment)
        Me.chkBrake.Dock = CType(resources.GetObject("chkBrake.Dock"), System.Windows.Forms.DockStyle)
        Me.chkBrake.Enabled = CType(resources.GetObject("chkBrake.Enabled"), Boolean)
        Me.chkBrake.FlatStyle = CType(resources.GetObject("chkBrake.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.chkBrake.Font = CType(resources.GetObject("chkBrake.Font"), System.Drawing.Font)
        Me.chkBrake.Image = CType(resources.GetObject("chkBrake.Image"), System.Drawing.Image)
        Me.chkBrake.ImageAlign = CType(resources.GetObject("chkBrake.ImageAlign"), System.Drawing.ContentAlignment)
        Me.chkBrake.ImageIndex = CType(resources.GetObject("chkBrake.ImageIndex"), Integer)
        Me.chkBrake.ImeMode = CType(resources.GetObject("chkBrake.ImeMode"), System.Windows.Forms.ImeMode)
        Me.chkBrake.Location = CType(resources.GetObject("chkBrake.Location"), System.Drawing.Point)
        Me.chkBrake.Name = "chkBrake"
        Me.chkBrake.RightToLeft = CType(resources.GetObject("chkBrake.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.chkBrake.Size = CType(resources.GetObject("chkBrake.Size"), System.Drawing.Size)
        Me.chkBrake.TabIndex = CType(resources.GetObject("chkBrake.TabIndex"), Integer)
        Me.chkBrake.Text = resources.GetString("chkBrake.Text")
        Me.chkBrake.TextAlign = CType(resources.GetObject("chkBrake.TextAlign"), System.Drawing.ContentAlignment)
        Me.chkBrake.Visible = CType(resources.GetObject("chkBrake.Visible"), Boolean)
        '
        'chkRev
        '
        Me.chkRev.AccessibleDescription = CType(resources.GetObject("chkRev.AccessibleDescription"), String)
        Me.chkRev.AccessibleName = CType(resources.GetObject("chkRev.AccessibleName"), String)
        Me.chkRev.Anchor = CType(resources.GetObject("chkRev.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.chkRev.Appearance = CType(resources.GetObject("chkRev.Appearance"), System.Windows.Forms.Appearance)
        Me.chkRev.BackgroundImage = CType(resources.GetObject("chkRev.BackgroundImage"), System.Drawing.Image)
        Me.chkRev.CheckAlign = CType(resources.GetObject("chkRev.CheckAlign"), System.Drawing.ContentAlignment)
        Me.chkRev.Dock = CType(resources.GetObject("chkRev.Dock"), System.Windows.Forms.DockStyle)
        Me.chkRev.Enabled = CType(resources.GetObject("chkRev.Enabled"), Boolean)
        Me.chkRev.FlatStyle = CType(resources.GetObject("chkRev.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.chkRev.Font = CType(resources.GetObject("chkRev.Font"), System.Drawing.Font)
        Me.chkRev.Image = CType(resources.GetObject("chkRev.Image"), System.Drawing.Image)
        Me.chkRev.ImageAlign = CType(resources.GetObject("chkRev.ImageAlign"), System.Drawing.ContentAlignment)
        Me.chkRev.ImageIndex = CType(resources.GetObject("chkRev.ImageIndex"), Integer)
        Me.chkRev.ImeMode = CType(resources.GetObject("chkRev.ImeMode"), System.Windows.Forms.ImeMode)
        Me.chkRev.Location = CType(resources.GetObject("chkRev.Location"), System.Drawing.Point)
        Me.chkRev.Name = "chkRev"
        Me.chkRev.RightToLeft = CType(resources.GetObject("chkRev.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.chkRev.Size = CType(resources.GetObject("chkRev.Size"), System.Drawing.Size)
        Me.chkRev.TabIndex = CType(resources.GetObject("chkRev.TabIndex"), Integer)
        Me.chkRev.Text = resources.GetString("chkRev.Text")
        Me.chkRev.TextAlign = CType(resources.GetObject("chkRev.TextAlign"), System.Drawing.ContentAlignment)
        Me.chkRev.Visible = CType(resources.GetObject("chkRev.Visible"), Boolean)
        '
        'cbxRev
        '
        Me.cbxRev.AccessibleDescription = CType(resources.GetObject("cbxRev.AccessibleDescription"), String)
        Me.cbxRev.AccessibleName = CType(resources.GetObject("cbxRev.AccessibleName"), String)
        Me.cbxRev.Anchor = CType(resources.GetObject("cbxRev.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cbxRev.BackgroundImage = CType(resources.GetObject("cbxRev.BackgroundImage"), System.Drawing.Image)
        Me.cbxRev.Dock = CType(resources.GetObject("cbxRev.Dock"), System.Windows.Forms.DockStyle)
        Me.cbxRev.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxRev.Enabled = CType(resources.GetObject("cbxRev.Enabled"), Boolean)
        Me.cbxRev.Font = CType(resources.GetObject("cbxRev.Font"), System.Drawing.Font)
        Me.cbxRev.ImeMode = CType(resources.GetObject("cbxRev.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cbxRev.IntegralHeight = CType(resources.GetObject("cbxRev.IntegralHeight"), Boolean)
        Me.cbxRev.ItemHeight = CType(resources.GetObject("cbxRev.ItemHeight"), Integer)
        Me.cbxRev.Items.AddRange(New Object() {resources.GetString("cbxRev.Items.Items"), resources.GetString("cbxRev.Items.Items1"), resources.GetString("cbxRev.Items.Items2"), resources.GetString("cbxRev.Items.Items3"), resources.GetString("cbxRev.Items.Items4"), resources.GetString("cbxRev.Items.Items5")})
        Me.cbxRev.Location = CType(resources.GetObject("cbxRev.Location"), System.Drawing.Point)
        Me.cbxRev.MaxDropDownItems = CType(resources.GetObject("cbxRev.MaxDropDownItems"), Integer)
        Me.cbxRev.MaxLength = CType(resources.GetObject("cbxRev.MaxLength"), Integer)
        Me.cbxRev.Name = "cbxRev"
        Me.cbxRev.RightToLeft = CType(resources.GetObject("cbxRev.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cbxRev.Size = CType(resources.GetObject("cbxRev.Size"), System.Drawing.Size)
        Me.cbxRev.TabIndex = CType(resources.GetObject("cbxRev.TabIndex"), Integer)
        Me.cbxRev.Text = resources.GetString("cbxRev.Text")
        Me.cbxRev.Visible = CType(resources.GetObject("cbxRev.Visible"), Boolean)
        '
        'cbxOne
        '
        Me.cbxOne.AccessibleDescription = CType(resources.GetObject("cbxOne.AccessibleDescription"), String)
        Me.cbxOne.AccessibleName = CType(resources.GetObject("cbxOne.AccessibleName"), String)
        Me.cbxOne.Anchor = CType(resources.GetObject("cbxOne.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.cbxOne.BackgroundImage = CType(resources.GetObject("cbxOne.BackgroundImage"), System.Drawing.Image)
        Me.cbxOne.Dock = CType(resources.GetObject("cbxOne.Dock"), System.Windows.Forms.DockStyle)
        Me.cbxOne.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxOne.Enabled = CType(resources.GetObject("cbxOne.Enabled"), Boolean)
        Me.cbxOne.Font = CType(resources.GetObject("cbxOne.Font"), System.Drawing.Font)
        Me.cbxOne.ImeMode = CType(resources.GetObject("cbxOne.ImeMode"), System.Windows.Forms.ImeMode)
        Me.cbxOne.IntegralHeight = CType(resources.GetObject("cbxOne.IntegralHeight"), Boolean)
        Me.cbxOne.ItemHeight = CType(resources.GetObject("cbxOne.ItemHeight"), Integer)
        Me.cbxOne.Items.AddRange(New Object() {resources.GetString("cbxOne.Items.Items"), resources.GetString("cbxOne.Items.Items1"), resources.GetString("cbxOne.Items.Items2"), resources.GetString("cbxOne.Items.Items3"), resources.GetString("cbxOne.Items.Items4"), resources.GetString("cbxOne.Items.Items5")})
        Me.cbxOne.Location = CType(resources.GetObject("cbxOne.Location"), System.Drawing.Point)
        Me.cbxOne.MaxDropDownItems = CType(resources.GetObject("cbxOne.MaxDropDownItems"), Integer)
        Me.cbxOne.MaxLength = CType(resources.GetObject("cbxOne.MaxLength"), Integer)
        Me.cbxOne.Name = "cbxOne"
        Me.cbxOne.RightToLeft = CType(resources.GetObject("cbxOne.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.cbxOne.Size = CType(resources.GetObject("cbxOne.Size"), System.Drawing.Size)
        Me.cbxOne.TabIndex = CType(resources.GetObject("cbxOne.TabIndex"), Integer)
        Me.cbxOne.Text = resources.GetString("cbxOne.Text")
        Me.cbxOne.Visible = CType(resources.GetObject("cbxOne.Visible"), Boolean)
        '
        'chkOne
        '
        Me.chkOne.AccessibleDescription = CType(resources.GetObject("chkOne.AccessibleDescription"), String)
        Me.chkOne.AccessibleName = CType(resources.GetObject("chkOne.AccessibleName"), String)
        Me.chkOne.Anchor = CType(resources.GetObject("chkOne.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.chkOne.Appearance = CType(resources.GetObject("chkOne.Appearance"), System.Windows.Forms.Appearance)
        Me.chkOne.BackgroundImage = CType(resources.GetObject("chkOne.BackgroundImage"), System.Drawing.Image)
        Me.chkOne.CheckAlign = CType(resources.GetObject("chkOne.CheckAlign"), System.Drawing.ContentAlignment)
        Me.chkOne.Dock = CType(resources.GetObject("chkOne.Dock"), System.Windows.Forms.DockStyle)
        Me.chkOne.Enabled = CType(resources.GetObject("chkOne.Enabled"), Boolean)
        Me.chkOne.FlatStyle = CType(resources.GetObject("chkOne.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.chkOne.Font = CType(resources.GetObject("chkOne.Font"), System.Drawing.Font)
        Me.chkOne.Image = CType(resources.GetObject("chkOne.Image"), System.Drawing.Image)
        Me.chkOne.ImageAlign = CType(resources.GetObject("chkOne.ImageAlign"), System.Drawing.ContentAlignment)
        Me.chkOne.ImageIndex = CType(resources.GetObject("chkOne.ImageIndex"), Integer)
        Me.chkOne.ImeMode = CType(resources.GetObject("chkOne.ImeMode"), System.Windows.Forms.ImeMode)
        Me.chkOne.Location = CType(resources.GetObject("chkOne.Location"), System.Drawing.Point)
        Me.chkOne.Name = "chkOne"
        Me.chkOne.RightToLeft = CType(resources.GetObject("chkOne.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.chkOne.Size = CType(resources.GetObject("chkOne.Size"), System.Drawing.Size)
        Me.chkOne.TabIndex = CType(resources.GetObject("chkOne.TabIndex"), Integer)
        Me.chkOne.Text = resources.GetString("chkOne.Text")
        Me.chkOne.TextAlign = CType(resources.GetObject("chkOne.TextAlign"), System.Drawing.ContentAlignment)
        Me.chkOne.Visible = CType(resources.GetObject("chkOne.Visible"), Boolean)
        '
        'GroupBox1
        '
        Me.GroupBox1.AccessibleDescription = CType(resources.GetObject("GroupBox1.AccessibleDescription"), String)
        Me.GroupBox1.AccessibleName = CType(resources.GetObject("GroupBox1.AccessibleName"), String)
        Me.GroupBox1.Anchor = CType(resources.GetObject("GroupBox1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackgroundImage = CType(resources.GetObject("GroupBox1.BackgroundImage"), System.Drawing.Image)
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.cbxOne, Me.chkUseRev, Me.radTwo, Me.chkBrake, Me.chkPower, Me.cbxBrake, Me.radOne, Me.cbxPower, Me.chkRev, Me.Label3, Me.Label2, Me.chkOne, Me.cbxRev})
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
        'GroupBox2
        '
        Me.GroupBox2.AccessibleDescription = CType(resources.GetObject("GroupBox2.AccessibleDescription"), String)
        Me.GroupBox2.AccessibleName = CType(resources.GetObject("GroupBox2.AccessibleName"), String)
        Me.GroupBox2.Anchor = CType(resources.GetObject("GroupBox2.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.BackgroundImage = CType(resources.GetObject("GroupBox2.BackgroundImage"), System.Drawing.Image)
        Me.GroupBox2.Controls.AddRange(New System.Windows.Forms.Control() {Me.ListBox1})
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
        'Joystick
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
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox2, Me.GroupBox1, Me.btnOk, Me.btnCancel})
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
        Me.Name = "Joystick"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.Visible = CType(resources.GetObject("$this.Visible"), Boolean)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
