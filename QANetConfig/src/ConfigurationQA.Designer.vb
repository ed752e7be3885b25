Partial Public Class ConfigurationQA
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ConfigurationQA))

        Dim appSettingsReader As System.Configuration.AppSettingsReader = New System.Configuration.AppSettingsReader
        Me.Label1 = New System.Windows.Forms.Label
        Me.TBCompiler = New System.Windows.Forms.TextBox
        Me.ButtonSelectC = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.TBMessage = New System.Windows.Forms.TextBox
        Me.ButtonSelectMsg = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.RBHtml = New System.Windows.Forms.RadioButton
        Me.RBMsgBrw = New System.Windows.Forms.RadioButton
        Me.RBMsgVS = New System.Windows.Forms.RadioButton
        Me.CBHdrWarning = New System.Windows.Forms.CheckBox
        Me.CBDiagMode = New System.Windows.Forms.CheckBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.LBMacroDef = New System.Windows.Forms.ListBox
        Me.LBInclPath = New System.Windows.Forms.ListBox
        Me.Button_OK = New System.Windows.Forms.Button
        Me.Button_Cancel = New System.Windows.Forms.Button
        Me.Button_Help = New System.Windows.Forms.Button
        Me.CBCMA = New System.Windows.Forms.CheckBox
        Me.CBInclHst = New System.Windows.Forms.CheckBox
        Me.CBAnalyseHdr = New System.Windows.Forms.CheckBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.TBHdrExt = New System.Windows.Forms.TextBox
        Me.TBSrcExt = New System.Windows.Forms.TextBox
        Me.HMWarnings = New System.Windows.Forms.CheckBox
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.Personalities = New System.Windows.Forms.TabPage
        Me.BEAdd = New System.Windows.Forms.Button
        Me.BEMsg = New System.Windows.Forms.Button
        Me.BEComp = New System.Windows.Forms.Button
        Me.ButtonAdditionalVia = New System.Windows.Forms.Button
        Me.TBAdditionalVia = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.Display = New System.Windows.Forms.TabPage
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.Personalities.SuspendLayout()
        Me.Display.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AccessibleDescription = resources.GetString("Label1.AccessibleDescription")
        Me.Label1.AccessibleName = resources.GetString("Label1.AccessibleName")
        Me.Label1.Anchor = CType(resources.GetObject("Label1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = CType(resources.GetObject("Label1.AutoSize"), Boolean)
        Me.Label1.Dock = CType(resources.GetObject("Label1.Dock"), System.Windows.Forms.DockStyle)
        Me.Label1.Enabled = CType(resources.GetObject("Label1.Enabled"), Boolean)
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
        Me.ToolTip1.SetToolTip(Me.Label1, resources.GetString("Label1.ToolTip"))
        Me.Label1.Visible = CType(resources.GetObject("Label1.Visible"), Boolean)
        '
        'TBCompiler
        '
        Me.TBCompiler.AccessibleDescription = resources.GetString("TBCompiler.AccessibleDescription")
        Me.TBCompiler.AccessibleName = resources.GetString("TBCompiler.AccessibleName")
        Me.TBCompiler.Anchor = CType(resources.GetObject("TBCompiler.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TBCompiler.AutoSize = CType(resources.GetObject("TBCompiler.AutoSize"), Boolean)
        Me.TBCompiler.BackgroundImage = CType(resources.GetObject("TBCompiler.BackgroundImage"), System.Drawing.Image)
        Me.TBCompiler.Dock = CType(resources.GetObject("TBCompiler.Dock"), System.Windows.Forms.DockStyle)
        Me.TBCompiler.Enabled = CType(resources.GetObject("TBCompiler.Enabled"), Boolean)
        Me.TBCompiler.Font = CType(resources.GetObject("TBCompiler.Font"), System.Drawing.Font)
        Me.TBCompiler.ImeMode = CType(resources.GetObject("TBCompiler.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TBCompiler.Location = CType(resources.GetObject("TBCompiler.Location"), System.Drawing.Point)
        Me.TBCompiler.MaxLength = CType(resources.GetObject("TBCompiler.MaxLength"), Integer)
        Me.TBCompiler.Multiline = CType(resources.GetObject("TBCompiler.Multiline"), Boolean)
        Me.TBCompiler.Name = "TBCompiler"
        Me.TBCompiler.PasswordChar = CType(resources.GetObject("TBCompiler.PasswordChar"), Char)
        Me.TBCompiler.RightToLeft = CType(resources.GetObject("TBCompiler.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TBCompiler.ScrollBars = CType(resources.GetObject("TBCompiler.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.TBCompiler.Size = CType(resources.GetObject("TBCompiler.Size"), System.Drawing.Size)
        Me.TBCompiler.TabIndex = CType(resources.GetObject("TBCompiler.TabIndex"), Integer)
        Me.TBCompiler.Text = resources.GetString("TBCompiler.Text")
        Me.TBCompiler.TextAlign = CType(resources.GetObject("TBCompiler.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.ToolTip1.SetToolTip(Me.TBCompiler, resources.GetString("TBCompiler.ToolTip"))
        Me.TBCompiler.Visible = CType(resources.GetObject("TBCompiler.Visible"), Boolean)
        Me.TBCompiler.WordWrap = CType(resources.GetObject("TBCompiler.WordWrap"), Boolean)
        '
        'ButtonSelectC
        '
        Me.ButtonSelectC.AccessibleDescription = resources.GetString("ButtonSelectC.AccessibleDescription")
        Me.ButtonSelectC.AccessibleName = resources.GetString("ButtonSelectC.AccessibleName")
        Me.ButtonSelectC.Anchor = CType(resources.GetObject("ButtonSelectC.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonSelectC.BackgroundImage = CType(resources.GetObject("ButtonSelectC.BackgroundImage"), System.Drawing.Image)
        Me.ButtonSelectC.Dock = CType(resources.GetObject("ButtonSelectC.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonSelectC.Enabled = CType(resources.GetObject("ButtonSelectC.Enabled"), Boolean)
        Me.ButtonSelectC.FlatStyle = CType(resources.GetObject("ButtonSelectC.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonSelectC.Font = CType(resources.GetObject("ButtonSelectC.Font"), System.Drawing.Font)
        Me.ButtonSelectC.Image = CType(resources.GetObject("ButtonSelectC.Image"), System.Drawing.Image)
        Me.ButtonSelectC.ImageAlign = CType(resources.GetObject("ButtonSelectC.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonSelectC.ImageIndex = CType(resources.GetObject("ButtonSelectC.ImageIndex"), Integer)
        Me.ButtonSelectC.ImeMode = CType(resources.GetObject("ButtonSelectC.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonSelectC.Location = CType(resources.GetObject("ButtonSelectC.Location"), System.Drawing.Point)
        Me.ButtonSelectC.Name = "ButtonSelectC"
        Me.ButtonSelectC.RightToLeft = CType(resources.GetObject("ButtonSelectC.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonSelectC.Size = CType(resources.GetObject("ButtonSelectC.Size"), System.Drawing.Size)
        Me.ButtonSelectC.TabIndex = CType(resources.GetObject("ButtonSelectC.TabIndex"), Integer)
        Me.ButtonSelectC.Text = resources.GetString("ButtonSelectC.Text")
        Me.ButtonSelectC.TextAlign = CType(resources.GetObject("ButtonSelectC.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip1.SetToolTip(Me.ButtonSelectC, resources.GetString("ButtonSelectC.ToolTip"))
        Me.ButtonSelectC.Visible = CType(resources.GetObject("ButtonSelectC.Visible"), Boolean)
        '
        'Label2
        '
        Me.Label2.AccessibleDescription = resources.GetString("Label2.AccessibleDescription")
        Me.Label2.AccessibleName = resources.GetString("Label2.AccessibleName")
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
        Me.ToolTip1.SetToolTip(Me.Label2, resources.GetString("Label2.ToolTip"))
        Me.Label2.Visible = CType(resources.GetObject("Label2.Visible"), Boolean)
        '
        'TBMessage
        '
        Me.TBMessage.AccessibleDescription = resources.GetString("TBMessage.AccessibleDescription")
        Me.TBMessage.AccessibleName = resources.GetString("TBMessage.AccessibleName")
        Me.TBMessage.Anchor = CType(resources.GetObject("TBMessage.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TBMessage.AutoSize = CType(resources.GetObject("TBMessage.AutoSize"), Boolean)
        Me.TBMessage.BackgroundImage = CType(resources.GetObject("TBMessage.BackgroundImage"), System.Drawing.Image)
        Me.TBMessage.Dock = CType(resources.GetObject("TBMessage.Dock"), System.Windows.Forms.DockStyle)
        Me.TBMessage.Enabled = CType(resources.GetObject("TBMessage.Enabled"), Boolean)
        Me.TBMessage.Font = CType(resources.GetObject("TBMessage.Font"), System.Drawing.Font)
        Me.TBMessage.ImeMode = CType(resources.GetObject("TBMessage.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TBMessage.Location = CType(resources.GetObject("TBMessage.Location"), System.Drawing.Point)
        Me.TBMessage.MaxLength = CType(resources.GetObject("TBMessage.MaxLength"), Integer)
        Me.TBMessage.Multiline = CType(resources.GetObject("TBMessage.Multiline"), Boolean)
        Me.TBMessage.Name = "TBMessage"
        Me.TBMessage.PasswordChar = CType(resources.GetObject("TBMessage.PasswordChar"), Char)
        Me.TBMessage.RightToLeft = CType(resources.GetObject("TBMessage.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TBMessage.ScrollBars = CType(resources.GetObject("TBMessage.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.TBMessage.Size = CType(resources.GetObject("TBMessage.Size"), System.Drawing.Size)
        Me.TBMessage.TabIndex = CType(resources.GetObject("TBMessage.TabIndex"), Integer)
        Me.TBMessage.Text = resources.GetString("TBMessage.Text")
        Me.TBMessage.TextAlign = CType(resources.GetObject("TBMessage.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.ToolTip1.SetToolTip(Me.TBMessage, resources.GetString("TBMessage.ToolTip"))
        Me.TBMessage.Visible = CType(resources.GetObject("TBMessage.Visible"), Boolean)
        Me.TBMessage.WordWrap = CType(resources.GetObject("TBMessage.WordWrap"), Boolean)
        '
        'ButtonSelectMsg
        '
        Me.ButtonSelectMsg.AccessibleDescription = resources.GetString("ButtonSelectMsg.AccessibleDescription")
        Me.ButtonSelectMsg.AccessibleName = resources.GetString("ButtonSelectMsg.AccessibleName")
        Me.ButtonSelectMsg.Anchor = CType(resources.GetObject("ButtonSelectMsg.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonSelectMsg.BackgroundImage = CType(resources.GetObject("ButtonSelectMsg.BackgroundImage"), System.Drawing.Image)
        Me.ButtonSelectMsg.Dock = CType(resources.GetObject("ButtonSelectMsg.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonSelectMsg.Enabled = CType(resources.GetObject("ButtonSelectMsg.Enabled"), Boolean)
        Me.ButtonSelectMsg.FlatStyle = CType(resources.GetObject("ButtonSelectMsg.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonSelectMsg.Font = CType(resources.GetObject("ButtonSelectMsg.Font"), System.Drawing.Font)
        Me.ButtonSelectMsg.Image = CType(resources.GetObject("ButtonSelectMsg.Image"), System.Drawing.Image)
        Me.ButtonSelectMsg.ImageAlign = CType(resources.GetObject("ButtonSelectMsg.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonSelectMsg.ImageIndex = CType(resources.GetObject("ButtonSelectMsg.ImageIndex"), Integer)
        Me.ButtonSelectMsg.ImeMode = CType(resources.GetObject("ButtonSelectMsg.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonSelectMsg.Location = CType(resources.GetObject("ButtonSelectMsg.Location"), System.Drawing.Point)
        Me.ButtonSelectMsg.Name = "ButtonSelectMsg"
        Me.ButtonSelectMsg.RightToLeft = CType(resources.GetObject("ButtonSelectMsg.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonSelectMsg.Size = CType(resources.GetObject("ButtonSelectMsg.Size"), System.Drawing.Size)
        Me.ButtonSelectMsg.TabIndex = CType(resources.GetObject("ButtonSelectMsg.TabIndex"), Integer)
        Me.ButtonSelectMsg.Text = resources.GetString("ButtonSelectMsg.Text")
        Me.ButtonSelectMsg.TextAlign = CType(resources.GetObject("ButtonSelectMsg.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip1.SetToolTip(Me.ButtonSelectMsg, resources.GetString("ButtonSelectMsg.ToolTip"))
        Me.ButtonSelectMsg.Visible = CType(resources.GetObject("ButtonSelectMsg.Visible"), Boolean)
        '
        'GroupBox1
        '
        Me.GroupBox1.AccessibleDescription = resources.GetString("GroupBox1.AccessibleDescription")
        Me.GroupBox1.AccessibleName = resources.GetString("GroupBox1.AccessibleName")
        Me.GroupBox1.Anchor = CType(resources.GetObject("GroupBox1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackgroundImage = CType(resources.GetObject("GroupBox1.BackgroundImage"), System.Drawing.Image)
        Me.GroupBox1.Controls.Add(Me.RBHtml)
        Me.GroupBox1.Controls.Add(Me.RBMsgBrw)
        Me.GroupBox1.Controls.Add(Me.RBMsgVS)
        Me.GroupBox1.Dock = CType(resources.GetObject("GroupBox1.Dock"), System.Windows.Forms.DockStyle)
        Me.GroupBox1.Enabled = CType(resources.GetObject("GroupBox1.Enabled"), Boolean)
        Me.GroupBox1.Font = CType(resources.GetObject("GroupBox1.Font"), System.Drawing.Font)
        Me.GroupBox1.ImeMode = CType(resources.GetObject("GroupBox1.ImeMode"), System.Windows.Forms.ImeMode)
        Me.GroupBox1.Location = CType(resources.GetObject("GroupBox1.Location"), System.Drawing.Point)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.RightToLeft = CType(resources.GetObject("GroupBox1.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.GroupBox1.Size = CType(resources.GetObject("GroupBox1.Size"), System.Drawing.Size)
        Me.GroupBox1.TabIndex = CType(resources.GetObject("GroupBox1.TabIndex"), Integer)
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = resources.GetString("GroupBox1.Text")
        Me.ToolTip1.SetToolTip(Me.GroupBox1, resources.GetString("GroupBox1.ToolTip"))
        Me.GroupBox1.Visible = CType(resources.GetObject("GroupBox1.Visible"), Boolean)
        '
        'RBHtml
        '
        Me.RBHtml.AccessibleDescription = resources.GetString("RBHtml.AccessibleDescription")
        Me.RBHtml.AccessibleName = resources.GetString("RBHtml.AccessibleName")
        Me.RBHtml.Anchor = CType(resources.GetObject("RBHtml.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.RBHtml.Appearance = CType(resources.GetObject("RBHtml.Appearance"), System.Windows.Forms.Appearance)
        Me.RBHtml.BackgroundImage = CType(resources.GetObject("RBHtml.BackgroundImage"), System.Drawing.Image)
        Me.RBHtml.CheckAlign = CType(resources.GetObject("RBHtml.CheckAlign"), System.Drawing.ContentAlignment)
        Me.RBHtml.Dock = CType(resources.GetObject("RBHtml.Dock"), System.Windows.Forms.DockStyle)
        Me.RBHtml.Enabled = CType(resources.GetObject("RBHtml.Enabled"), Boolean)
        Me.RBHtml.FlatStyle = CType(resources.GetObject("RBHtml.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.RBHtml.Font = CType(resources.GetObject("RBHtml.Font"), System.Drawing.Font)
        Me.RBHtml.Image = CType(resources.GetObject("RBHtml.Image"), System.Drawing.Image)
        Me.RBHtml.ImageAlign = CType(resources.GetObject("RBHtml.ImageAlign"), System.Drawing.ContentAlignment)
        Me.RBHtml.ImageIndex = CType(resources.GetObject("RBHtml.ImageIndex"), Integer)
        Me.RBHtml.ImeMode = CType(resources.GetObject("RBHtml.ImeMode"), System.Windows.Forms.ImeMode)
        Me.RBHtml.Location = CType(resources.GetObject("RBHtml.Location"), System.Drawing.Point)
        Me.RBHtml.Name = "RBHtml"
        Me.RBHtml.RightToLeft = CType(resources.GetObject("RBHtml.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.RBHtml.Size = CType(resources.GetObject("RBHtml.Size"), System.Drawing.Size)
        Me.RBHtml.TabIndex = CType(resources.GetObject("RBHtml.TabIndex"), Integer)
        Me.RBHtml.Text = resources.GetString("RBHtml.Text")
        Me.RBHtml.TextAlign = CType(resources.GetObject("RBHtml.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip1.SetToolTip(Me.RBHtml, resources.GetString("RBHtml.ToolTip"))
        Me.RBHtml.Visible = CType(resources.GetObject("RBHtml.Visible"), Boolean)
        '
        'RBMsgBrw
        '
        Me.RBMsgBrw.AccessibleDescription = resources.GetString("RBMsgBrw.AccessibleDescription")
        Me.RBMsgBrw.AccessibleName = resources.GetString("RBMsgBrw.AccessibleName")
        Me.RBMsgBrw.Anchor = CType(resources.GetObject("RBMsgBrw.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.RBMsgBrw.Appearance = CType(resources.GetObject("RBMsgBrw.Appearance"), System.Windows.Forms.Appearance)
        Me.RBMsgBrw.BackgroundImage = CType(resources.GetObject("RBMsgBrw.BackgroundImage"), System.Drawing.Image)
        Me.RBMsgBrw.CheckAlign = CType(resources.GetObject("RBMsgBrw.CheckAlign"), System.Drawing.ContentAlignment)
        Me.RBMsgBrw.Dock = CType(resources.GetObject("RBMsgBrw.Dock"), System.Windows.Forms.DockStyle)
        Me.RBMsgBrw.Enabled = CType(resources.GetObject("RBMsgBrw.Enabled"), Boolean)
        Me.RBMsgBrw.FlatStyle = CType(resources.GetObject("RBMsgBrw.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.RBMsgBrw.Font = CType(resources.GetObject("RBMsgBrw.Font"), System.Drawing.Font)
        Me.RBMsgBrw.Image = CType(resources.GetObject("RBMsgBrw.Image"), System.Drawing.Image)
        Me.RBMsgBrw.ImageAlign = CType(resources.GetObject("RBMsgBrw.ImageAlign"), System.Drawing.ContentAlignment)
        Me.RBMsgBrw.ImageIndex = CType(resources.GetObject("RBMsgBrw.ImageIndex"), Integer)
        Me.RBMsgBrw.ImeMode = CType(resources.GetObject("RBMsgBrw.ImeMode"), System.Windows.Forms.ImeMode)
        Me.RBMsgBrw.Location = CType(resources.GetObject("RBMsgBrw.Location"), System.Drawing.Point)
        Me.RBMsgBrw.Name = "RBMsgBrw"
        Me.RBMsgBrw.RightToLeft = CType(resources.GetObject("RBMsgBrw.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.RBMsgBrw.Size = CType(resources.GetObject("RBMsgBrw.Size"), System.Drawing.Size)
        Me.RBMsgBrw.TabIndex = CType(resources.GetObject("RBMsgBrw.TabIndex"), Integer)
        Me.RBMsgBrw.Text = resources.GetString("RBMsgBrw.Text")
        Me.RBMsgBrw.TextAlign = CType(resources.GetObject("RBMsgBrw.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip1.SetToolTip(Me.RBMsgBrw, resources.GetString("RBMsgBrw.ToolTip"))
        Me.RBMsgBrw.Visible = CType(resources.GetObject("RBMsgBrw.Visible"), Boolean)
        '
        'RBMsgVS
        '
        Me.RBMsgVS.AccessibleDescription = resources.GetString("RBMsgVS.AccessibleDescription")
        Me.RBMsgVS.AccessibleName = resources.GetString("RBMsgVS.AccessibleName")
        Me.RBMsgVS.Anchor = CType(resources.GetObject("RBMsgVS.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.RBMsgVS.Appearance = CType(resources.GetObject("RBMsgVS.Appearance"), System.Windows.Forms.Appearance)
        Me.RBMsgVS.BackgroundImage = CType(resources.GetObject("RBMsgVS.BackgroundImage"), System.Drawing.Image)
        Me.RBMsgVS.CheckAlign = CType(resources.GetObject("RBMsgVS.CheckAlign"), System.Drawing.ContentAlignment)
        Me.RBMsgVS.Checked = True
        Me.RBMsgVS.Dock = CType(resources.GetObject("RBMsgVS.Dock"), System.Windows.Forms.DockStyle)
        Me.RBMsgVS.Enabled = CType(resources.GetObject("RBMsgVS.Enabled"), Boolean)
        Me.RBMsgVS.FlatStyle = CType(resources.GetObject("RBMsgVS.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.RBMsgVS.Font = CType(resources.GetObject("RBMsgVS.Font"), System.Drawing.Font)
        Me.RBMsgVS.Image = CType(resources.GetObject("RBMsgVS.Image"), System.Drawing.Image)
        Me.RBMsgVS.ImageAlign = CType(resources.GetObject("RBMsgVS.ImageAlign"), System.Drawing.ContentAlignment)
        Me.RBMsgVS.ImageIndex = CType(resources.GetObject("RBMsgVS.ImageIndex"), Integer)
        Me.RBMsgVS.ImeMode = CType(resources.GetObject("RBMsgVS.ImeMode"), System.Windows.Forms.ImeMode)
        Me.RBMsgVS.Location = CType(resources.GetObject("RBMsgVS.Location"), System.Drawing.Point)
        Me.RBMsgVS.Name = "RBMsgVS"
        Me.RBMsgVS.RightToLeft = CType(resources.GetObject("RBMsgVS.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.RBMsgVS.Size = CType(resources.GetObject("RBMsgVS.Size"), System.Drawing.Size)
        Me.RBMsgVS.TabIndex = CType(resources.GetObject("RBMsgVS.TabIndex"), Integer)
        Me.RBMsgVS.TabStop = True
        Me.RBMsgVS.Text = resources.GetString("RBMsgVS.Text")
        Me.RBMsgVS.TextAlign = CType(resources.GetObject("RBMsgVS.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip1.SetToolTip(Me.RBMsgVS, resources.GetString("RBMsgVS.ToolTip"))
        Me.RBMsgVS.Visible = CType(resources.GetObject("RBMsgVS.Visible"), Boolean)
        '
        'CBHdrWarning
        '
        Me.CBHdrWarning.AccessibleDescription = resources.GetString("CBHdrWarning.AccessibleDescription")
        Me.CBHdrWarning.AccessibleName = resources.GetString("CBHdrWarning.AccessibleName")
        Me.CBHdrWarning.Anchor = CType(resources.GetObject("CBHdrWarning.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.CBHdrWarning.Appearance = CType(resources.GetObject("CBHdrWarning.Appearance"), System.Windows.Forms.Appearance)
        Me.CBHdrWarning.BackgroundImage = CType(resources.GetObject("CBHdrWarning.BackgroundImage"), System.Drawing.Image)
        Me.CBHdrWarning.CheckAlign = CType(resources.GetObject("CBHdrWarning.CheckAlign"), System.Drawing.ContentAlignment)
        Me.CBHdrWarning.Dock = CType(resources.GetObject("CBHdrWarning.Dock"), System.Windows.Forms.DockStyle)
        Me.CBHdrWarning.Enabled = CType(resources.GetObject("CBHdrWarning.Enabled"), Boolean)
        Me.CBHdrWarning.FlatStyle = CType(resources.GetObject("CBHdrWarning.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.CBHdrWarning.Font = CType(resources.GetObject("CBHdrWarning.Font"), System.Drawing.Font)
        Me.CBHdrWarning.Image = CType(resources.GetObject("CBHdrWarning.Image"), System.Drawing.Image)
        Me.CBHdrWarning.ImageAlign = CType(resources.GetObject("CBHdrWarning.ImageAlign"), System.Drawing.ContentAlignment)
        Me.CBHdrWarning.ImageIndex = CType(resources.GetObject("CBHdrWarning.ImageIndex"), Integer)
        Me.CBHdrWarning.ImeMode = CType(resources.GetObject("CBHdrWarning.ImeMode"), System.Windows.Forms.ImeMode)
        Me.CBHdrWarning.Location = CType(resources.GetObject("CBHdrWarning.Location"), System.Drawing.Point)
        Me.CBHdrWarning.Name = "CBHdrWarning"
        Me.CBHdrWarning.RightToLeft = CType(resources.GetObject("CBHdrWarning.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.CBHdrWarning.Size = CType(resources.GetObject("CBHdrWarning.Size"), System.Drawing.Size)
        Me.CBHdrWarning.TabIndex = CType(resources.GetObject("CBHdrWarning.TabIndex"), Integer)
        Me.CBHdrWarning.Text = resources.GetString("CBHdrWarning.Text")
        Me.CBHdrWarning.TextAlign = CType(resources.GetObject("CBHdrWarning.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip1.SetToolTip(Me.CBHdrWarning, resources.GetString("CBHdrWarning.ToolTip"))
        Me.CBHdrWarning.Visible = CType(resources.GetObject("CBHdrWarning.Visible"), Boolean)
        '
        'CBDiagMode
        '
        Me.CBDiagMode.AccessibleDescription = resources.GetString("CBDiagMode.AccessibleDescription")
        Me.CBDiagMode.AccessibleName = resources.GetString("CBDiagMode.AccessibleName")
        Me.CBDiagMode.Anchor = CType(resources.GetObject("CBDiagMode.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.CBDiagMode.Appearance = CType(resources.GetObject("CBDiagMode.Appearance"), System.Windows.Forms.Appearance)
        Me.CBDiagMode.BackgroundImage = CType(resources.GetObject("CBDiagMode.BackgroundImage"), System.Drawing.Image)
        Me.CBDiagMode.CheckAlign = CType(resources.GetObject("CBDiagMode.CheckAlign"), System.Drawing.ContentAlignment)
        Me.CBDiagMode.Checked = CType(appSettingsReader.GetValue("CBDiagMode.Checked", GetType(System.Boolean)), Boolean)
        Me.CBDiagMode.Dock = CType(resources.GetObject("CBDiagMode.Dock"), System.Windows.Forms.DockStyle)
        Me.CBDiagMode.Enabled = CType(resources.GetObject("CBDiagMode.Enabled"), Boolean)
        Me.CBDiagMode.FlatStyle = CType(resources.GetObject("CBDiagMode.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.CBDiagMode.Font = CType(resources.GetObject("CBDiagMode.Font"), System.Drawing.Font)
        Me.CBDiagMode.Image = CType(resources.GetObject("CBDiagMode.Image"), System.Drawing.Image)
        Me.CBDiagMode.ImageAlign = CType(resources.GetObject("CBDiagMode.ImageAlign"), System.Drawing.ContentAlignment)
        Me.CBDiagMode.ImageIndex = CType(resources.GetObject("CBDiagMode.ImageIndex"), Integer)
        Me.CBDiagMode.ImeMode = CType(resources.GetObject("CBDiagMode.ImeMode"), System.Windows.Forms.ImeMode)
        Me.CBDiagMode.Location = CType(resources.GetObject("CBDiagMode.Location"), System.Drawing.Point)
        Me.CBDiagMode.Name = "CBDiagMode"
        Me.CBDiagMode.RightToLeft = CType(resources.GetObject("CBDiagMode.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.CBDiagMode.Size = CType(resources.GetObject("CBDiagMode.Size"), System.Drawing.Size)
        Me.CBDiagMode.TabIndex = CType(resources.GetObject("CBDiagMode.TabIndex"), Integer)
        Me.CBDiagMode.Text = resources.GetString("CBDiagMode.Text")
        Me.CBDiagMode.TextAlign = CType(resources.GetObject("CBDiagMode.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip1.SetToolTip(Me.CBDiagMode, resources.GetString("CBDiagMode.ToolTip"))
        Me.CBDiagMode.Visible = CType(resources.GetObject("CBDiagMode.Visible"), Boolean)
        '
        'GroupBox2
        '
        Me.GroupBox2.AccessibleDescription = resources.GetString("GroupBox2.AccessibleDescription")
        Me.GroupBox2.AccessibleName = resources.GetString("GroupBox2.AccessibleName")
        Me.GroupBox2.Anchor = CType(resources.GetObject("GroupBox2.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.BackgroundImage = CType(resources.GetObject("GroupBox2.BackgroundImage"), System.Drawing.Image)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.LBMacroDef)
        Me.GroupBox2.Controls.Add(Me.LBInclPath)
        Me.GroupBox2.Dock = CType(resources.GetObject("GroupBox2.Dock"), System.Windows.Forms.DockStyle)
        Me.GroupBox2.Enabled = CType(resources.GetObject("GroupBox2.Enabled"), Boolean)
        Me.GroupBox2.Font = CType(resources.GetObject("GroupBox2.Font"), System.Drawing.Font)
        Me.GroupBox2.ImeMode = CType(resources.GetObject("GroupBox2.ImeMode"), System.Windows.Forms.ImeMode)
        Me.GroupBox2.Location = CType(resources.GetObject("GroupBox2.Location"), System.Drawing.Point)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.RightToLeft = CType(resources.GetObject("GroupBox2.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.GroupBox2.Size = CType(resources.GetObject("GroupBox2.Size"), System.Drawing.Size)
        Me.GroupBox2.TabIndex = CType(resources.GetObject("GroupBox2.TabIndex"), Integer)
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = resources.GetString("GroupBox2.Text")
        Me.ToolTip1.SetToolTip(Me.GroupBox2, resources.GetString("GroupBox2.ToolTip"))
        Me.GroupBox2.Visible = CType(resources.GetObject("GroupBox2.Visible"), Boolean)
        '
        'Label4
        '
        Me.Label4.AccessibleDescription = resources.GetString("Label4.AccessibleDescription")
        Me.Label4.AccessibleName = resources.GetString("Label4.AccessibleName")
        Me.Label4.Anchor = CType(resources.GetObject("Label4.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = CType(resources.GetObject("Label4.AutoSize"), Boolean)
        Me.Label4.Dock = CType(resources.GetObject("Label4.Dock"), System.Windows.Forms.DockStyle)
        Me.Label4.Enabled = CType(resources.GetObject("Label4.Enabled"), Boolean)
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
        Me.ToolTip1.SetToolTip(Me.Label4, resources.GetString("Label4.ToolTip"))
        Me.Label4.Visible = CType(resources.GetObject("Label4.Visible"), Boolean)
        '
        'Label3
        '
        Me.Label3.AccessibleDescription = resources.GetString("Label3.AccessibleDescription")
        Me.Label3.AccessibleName = resources.GetString("Label3.AccessibleName")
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
        Me.ToolTip1.SetToolTip(Me.Label3, resources.GetString("Label3.ToolTip"))
        Me.Label3.Visible = CType(resources.GetObject("Label3.Visible"), Boolean)
        '
        'LBMacroDef
        '
        Me.LBMacroDef.AccessibleDescription = resources.GetString("LBMacroDef.AccessibleDescription")
        Me.LBMacroDef.AccessibleName = resources.GetString("LBMacroDef.AccessibleName")
        Me.LBMacroDef.Anchor = CType(resources.GetObject("LBMacroDef.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.LBMacroDef.BackgroundImage = CType(resources.GetObject("LBMacroDef.BackgroundImage"), System.Drawing.Image)
        Me.LBMacroDef.ColumnWidth = CType(resources.GetObject("LBMacroDef.ColumnWidth"), Integer)
        Me.LBMacroDef.Dock = CType(resources.GetObject("LBMacroDef.Dock"), System.Windows.Forms.DockStyle)
        Me.LBMacroDef.Enabled = CType(resources.GetObject("LBMacroDef.Enabled"), Boolean)
        Me.LBMacroDef.Font = CType(resources.GetObject("LBMacroDef.Font"), System.Drawing.Font)
        Me.LBMacroDef.HorizontalExtent = CType(resources.GetObject("LBMacroDef.HorizontalExtent"), Integer)
        Me.LBMacroDef.HorizontalScrollbar = CType(resources.GetObject("LBMacroDef.HorizontalScrollbar"), Boolean)
        Me.LBMacroDef.ImeMode = CType(resources.GetObject("LBMacroDef.ImeMode"), System.Windows.Forms.ImeMode)
        Me.LBMacroDef.IntegralHeight = CType(resources.GetObject("LBMacroDef.IntegralHeight"), Boolean)
        Me.LBMacroDef.ItemHeight = CType(resources.GetObject("LBMacroDef.ItemHeight"), Integer)
        Me.LBMacroDef.Location = CType(resources.GetObject("LBMacroDef.Location"), System.Drawing.Point)
        Me.LBMacroDef.Name = "LBMacroDef"
        Me.LBMacroDef.RightToLeft = CType(resources.GetObject("LBMacroDef.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.LBMacroDef.ScrollAlwaysVisible = CType(resources.GetObject("LBMacroDef.ScrollAlwaysVisible"), Boolean)
        Me.LBMacroDef.Size = CType(resources.GetObject("LBMacroDef.Size"), System.Drawing.Size)
        Me.LBMacroDef.Sorted = True
        Me.LBMacroDef.TabIndex = CType(resources.GetObject("LBMacroDef.TabIndex"), Integer)
        Me.ToolTip1.SetToolTip(Me.LBMacroDef, resources.GetString("LBMacroDef.ToolTip"))
        Me.LBMacroDef.Visible = CType(resources.GetObject("LBMacroDef.Visible"), Boolean)
        '
        'LBInclPath
        '
        Me.LBInclPath.AccessibleDescription = resources.GetString("LBInclPath.AccessibleDescription")
        Me.LBInclPath.AccessibleName = resources.GetString("LBInclPath.AccessibleName")
        Me.LBInclPath.Anchor = CType(resources.GetObject("LBInclPath.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.LBInclPath.BackgroundImage = CType(resources.GetObject("LBInclPath.BackgroundImage"), System.Drawing.Image)
        Me.LBInclPath.ColumnWidth = CType(resources.GetObject("LBInclPath.ColumnWidth"), Integer)
        Me.LBInclPath.Dock = CType(resources.GetObject("LBInclPath.Dock"), System.Windows.Forms.DockStyle)
        Me.LBInclPath.Enabled = CType(resources.GetObject("LBInclPath.Enabled"), Boolean)
        Me.LBInclPath.Font = CType(resources.GetObject("LBInclPath.Font"), System.Drawing.Font)
        Me.LBInclPath.HorizontalExtent = CType(resources.GetObject("LBInclPath.HorizontalExtent"), Integer)
        Me.LBInclPath.HorizontalScrollbar = CType(resources.GetObject("LBInclPath.HorizontalScrollbar"), Boolean)
        Me.LBInclPath.ImeMode = CType(resources.GetObject("LBInclPath.ImeMode"), System.Windows.Forms.ImeMode)
        Me.LBInclPath.IntegralHeight = CType(resources.GetObject("LBInclPath.IntegralHeight"), Boolean)
        Me.LBInclPath.ItemHeight = CType(resources.GetObject("LBInclPath.ItemHeight"), Integer)
        Me.LBInclPath.Location = CType(resources.GetObject("LBInclPath.Location"), System.Drawing.Point)
        Me.LBInclPath.Name = "LBInclPath"
        Me.LBInclPath.RightToLeft = CType(resources.GetObject("LBInclPath.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.LBInclPath.ScrollAlwaysVisible = CType(resources.GetObject("LBInclPath.ScrollAlwaysVisible"), Boolean)
        Me.LBInclPath.Size = CType(resources.GetObject("LBInclPath.Size"), System.Drawing.Size)
        Me.LBInclPath.Sorted = True
        Me.LBInclPath.TabIndex = CType(resources.GetObject("LBInclPath.TabIndex"), Integer)
        Me.ToolTip1.SetToolTip(Me.LBInclPath, resources.GetString("LBInclPath.ToolTip"))
        Me.LBInclPath.Visible = CType(resources.GetObject("LBInclPath.Visible"), Boolean)
        '
        'Button_OK
        '
        Me.Button_OK.AccessibleDescription = resources.GetString("Button_OK.AccessibleDescription")
        Me.Button_OK.AccessibleName = resources.GetString("Button_OK.AccessibleName")
        Me.Button_OK.Anchor = CType(resources.GetObject("Button_OK.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Button_OK.BackgroundImage = CType(resources.GetObject("Button_OK.BackgroundImage"), System.Drawing.Image)
        Me.Button_OK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Button_OK.Dock = CType(resources.GetObject("Button_OK.Dock"), System.Windows.Forms.DockStyle)
        Me.Button_OK.Enabled = CType(resources.GetObject("Button_OK.Enabled"), Boolean)
        Me.Button_OK.FlatStyle = CType(resources.GetObject("Button_OK.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.Button_OK.Font = CType(resources.GetObject("Button_OK.Font"), System.Drawing.Font)
        Me.Button_OK.Image = CType(resources.GetObject("Button_OK.Image"), System.Drawing.Image)
        Me.Button_OK.ImageAlign = CType(resources.GetObject("Button_OK.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Button_OK.ImageIndex = CType(resources.GetObject("Button_OK.ImageIndex"), Integer)
        Me.Button_OK.ImeMode = CType(resources.GetObject("Button_OK.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Button_OK.Location = CType(resources.GetObject("Button_OK.Location"), System.Drawing.Point)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.RightToLeft = CType(resources.GetObject("Button_OK.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Button_OK.Size = CType(resources.GetObject("Button_OK.Size"), System.Drawing.Size)
        Me.Button_OK.TabIndex = CType(resources.GetObject("Button_OK.TabIndex"), Integer)
        Me.Button_OK.Text = resources.GetString("Button_OK.Text")
        Me.Button_OK.TextAlign = CType(resources.GetObject("Button_OK.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip1.SetToolTip(Me.Button_OK, resources.GetString("Button_OK.ToolTip"))
        Me.Button_OK.Visible = CType(resources.GetObject("Button_OK.Visible"), Boolean)
        '
        'Button_Cancel
        '
        Me.Button_Cancel.AccessibleDescription = resources.GetString("Button_Cancel.AccessibleDescription")
        Me.Button_Cancel.AccessibleName = resources.GetString("Button_Cancel.AccessibleName")
        Me.Button_Cancel.Anchor = CType(resources.GetObject("Button_Cancel.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Button_Cancel.BackgroundImage = CType(resources.GetObject("Button_Cancel.BackgroundImage"), System.Drawing.Image)
        Me.Button_Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button_Cancel.Dock = CType(resources.GetObject("Button_Cancel.Dock"), System.Windows.Forms.DockStyle)
        Me.Button_Cancel.Enabled = CType(resources.GetObject("Button_Cancel.Enabled"), Boolean)
        Me.Button_Cancel.FlatStyle = CType(resources.GetObject("Button_Cancel.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.Button_Cancel.Font = CType(resources.GetObject("Button_Cancel.Font"), System.Drawing.Font)
        Me.Button_Cancel.Image = CType(resources.GetObject("Button_Cancel.Image"), System.Drawing.Image)
        Me.Button_Cancel.ImageAlign = CType(resources.GetObject("Button_Cancel.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Button_Cancel.ImageIndex = CType(resources.GetObject("Button_Cancel.ImageIndex"), Integer)
        Me.Button_Cancel.ImeMode = CType(resources.GetObject("Button_Cancel.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Button_Cancel.Location = CType(resources.GetObject("Button_Cancel.Location"), System.Drawing.Point)
        Me.Button_Cancel.Name = "Button_Cancel"
        Me.Button_Cancel.RightToLeft = CType(resources.GetObject("Button_Cancel.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Button_Cancel.Size = CType(resources.GetObject("Button_Cancel.Size"), System.Drawing.Size)
        Me.Button_Cancel.TabIndex = CType(resources.GetObject("Button_Cancel.TabIndex"), Integer)
        Me.Button_Cancel.Text = resources.GetString("Button_Cancel.Text")
        Me.Button_Cancel.TextAlign = CType(resources.GetObject("Button_Cancel.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip1.SetToolTip(Me.Button_Cancel, resources.GetString("Button_Cancel.ToolTip"))
        Me.Button_Cancel.Visible = CType(resources.GetObject("Button_Cancel.Visible"), Boolean)
        '
        'Button_Help
        '
        Me.Button_Help.AccessibleDescription = resources.GetString("Button_Help.AccessibleDescription")
        Me.Button_Help.AccessibleName = resources.GetString("Button_Help.AccessibleName")
        Me.Button_Help.Anchor = CType(resources.GetObject("Button_Help.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Button_Help.BackgroundImage = CType(resources.GetObject("Button_Help.BackgroundImage"), System.Drawing.Image)
        Me.Button_Help.Dock = CType(resources.GetObject("Button_Help.Dock"), System.Windows.Forms.DockStyle)
        Me.Button_Help.Enabled = CType(resources.GetObject("Button_Help.Enabled"), Boolean)
        Me.Button_Help.FlatStyle = CType(resources.GetObject("Button_Help.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.Button_Help.Font = CType(resources.GetObject("Button_Help.Font"), System.Drawing.Font)
        Me.Button_Help.Image = CType(resources.GetObject("Button_Help.Image"), System.Drawing.Image)
        Me.Button_Help.ImageAlign = CType(resources.GetObject("Button_Help.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Button_Help.ImageIndex = CType(resources.GetObject("Button_Help.ImageIndex"), Integer)
        Me.Button_Help.ImeMode = CType(resources.GetObject("Button_Help.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Button_Help.Location = CType(resources.GetObject("Button_Help.Location"), System.Drawing.Point)
        Me.Button_Help.Name = "Button_Help"
        Me.Button_Help.RightToLeft = CType(resources.GetObject("Button_Help.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Button_Help.Size = CType(resources.GetObject("Button_Help.Size"), System.Drawing.Size)
        Me.Button_Help.TabIndex = CType(resources.GetObject("Button_Help.TabIndex"), Integer)
        Me.Button_Help.Text = resources.GetString("Button_Help.Text")
        Me.Button_Help.TextAlign = CType(resources.GetObject("Button_Help.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip1.SetToolTip(Me.Button_Help, resources.GetString("Button_Help.ToolTip"))
        Me.Button_Help.Visible = CType(resources.GetObject("Button_Help.Visible"), Boolean)
        '
        'CBCMA
        '
        Me.CBCMA.AccessibleDescription = resources.GetString("CBCMA.AccessibleDescription")
        Me.CBCMA.AccessibleName = resources.GetString("CBCMA.AccessibleName")
        Me.CBCMA.Anchor = CType(resources.GetObject("CBCMA.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.CBCMA.Appearance = CType(resources.GetObject("CBCMA.Appearance"), System.Windows.Forms.Appearance)
        Me.CBCMA.BackgroundImage = CType(resources.GetObject("CBCMA.BackgroundImage"), System.Drawing.Image)
        Me.CBCMA.CheckAlign = CType(resources.GetObject("CBCMA.CheckAlign"), System.Drawing.ContentAlignment)
        Me.CBCMA.Dock = CType(resources.GetObject("CBCMA.Dock"), System.Windows.Forms.DockStyle)
        Me.CBCMA.Enabled = CType(resources.GetObject("CBCMA.Enabled"), Boolean)
        Me.CBCMA.FlatStyle = CType(resources.GetObject("CBCMA.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.CBCMA.Font = CType(resources.GetObject("CBCMA.Font"), System.Drawing.Font)
        Me.CBCMA.Image = CType(resources.GetObject("CBCMA.Image"), System.Drawing.Image)
        Me.CBCMA.ImageAlign = CType(resources.GetObject("CBCMA.ImageAlign"), System.Drawing.ContentAlignment)
        Me.CBCMA.ImageIndex = CType(resources.GetObject("CBCMA.ImageIndex"), Integer)
        Me.CBCMA.ImeMode = CType(resources.GetObject("CBCMA.ImeMode"), System.Windows.Forms.ImeMode)
        Me.CBCMA.Location = CType(resources.GetObject("CBCMA.Location"), System.Drawing.Point)
        Me.CBCMA.Name = "CBCMA"
        Me.CBCMA.RightToLeft = CType(resources.GetObject("CBCMA.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.CBCMA.Size = CType(resources.GetObject("CBCMA.Size"), System.Drawing.Size)
        Me.CBCMA.TabIndex = CType(resources.GetObject("CBCMA.TabIndex"), Integer)
        Me.CBCMA.Text = resources.GetString("CBCMA.Text")
        Me.CBCMA.TextAlign = CType(resources.GetObject("CBCMA.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip1.SetToolTip(Me.CBCMA, resources.GetString("CBCMA.ToolTip"))
        Me.CBCMA.Visible = CType(resources.GetObject("CBCMA.Visible"), Boolean)
        '
        'CBInclHst
        '
        Me.CBInclHst.AccessibleDescription = resources.GetString("CBInclHst.AccessibleDescription")
        Me.CBInclHst.AccessibleName = resources.GetString("CBInclHst.AccessibleName")
        Me.CBInclHst.Anchor = CType(resources.GetObject("CBInclHst.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.CBInclHst.Appearance = CType(resources.GetObject("CBInclHst.Appearance"), System.Windows.Forms.Appearance)
        Me.CBInclHst.BackgroundImage = CType(resources.GetObject("CBInclHst.BackgroundImage"), System.Drawing.Image)
        Me.CBInclHst.CheckAlign = CType(resources.GetObject("CBInclHst.CheckAlign"), System.Drawing.ContentAlignment)
        Me.CBInclHst.Dock = CType(resources.GetObject("CBInclHst.Dock"), System.Windows.Forms.DockStyle)
        Me.CBInclHst.Enabled = CType(resources.GetObject("CBInclHst.Enabled"), Boolean)
        Me.CBInclHst.FlatStyle = CType(resources.GetObject("CBInclHst.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.CBInclHst.Font = CType(resources.GetObject("CBInclHst.Font"), System.Drawing.Font)
        Me.CBInclHst.Image = CType(resources.GetObject("CBInclHst.Image"), System.Drawing.Image)
        Me.CBInclHst.ImageAlign = CType(resources.GetObject("CBInclHst.ImageAlign"), System.Drawing.ContentAlignment)
        Me.CBInclHst.ImageIndex = CType(resources.GetObject("CBInclHst.ImageIndex"), Integer)
        Me.CBInclHst.ImeMode = CType(resources.GetObject("CBInclHst.ImeMode"), System.Windows.Forms.ImeMode)
        Me.CBInclHst.Location = CType(resources.GetObject("CBInclHst.Location"), System.Drawing.Point)
        Me.CBInclHst.Name = "CBInclHst"
        Me.CBInclHst.RightToLeft = CType(resources.GetObject("CBInclHst.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.CBInclHst.Size = CType(resources.GetObject("CBInclHst.Size"), System.Drawing.Size)
        Me.CBInclHst.TabIndex = CType(resources.GetObject("CBInclHst.TabIndex"), Integer)
        Me.CBInclHst.Text = resources.GetString("CBInclHst.Text")
        Me.CBInclHst.TextAlign = CType(resources.GetObject("CBInclHst.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip1.SetToolTip(Me.CBInclHst, resources.GetString("CBInclHst.ToolTip"))
        Me.CBInclHst.Visible = CType(resources.GetObject("CBInclHst.Visible"), Boolean)
        '
        'CBAnalyseHdr
        '
        Me.CBAnalyseHdr.AccessibleDescription = resources.GetString("CBAnalyseHdr.AccessibleDescription")
        Me.CBAnalyseHdr.AccessibleName = resources.GetString("CBAnalyseHdr.AccessibleName")
        Me.CBAnalyseHdr.Anchor = CType(resources.GetObject("CBAnalyseHdr.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.CBAnalyseHdr.Appearance = CType(resources.GetObject("CBAnalyseHdr.Appearance"), System.Windows.Forms.Appearance)
        Me.CBAnalyseHdr.BackgroundImage = CType(resources.GetObject("CBAnalyseHdr.BackgroundImage"), System.Drawing.Image)
        Me.CBAnalyseHdr.CheckAlign = CType(resources.GetObject("CBAnalyseHdr.CheckAlign"), System.Drawing.ContentAlignment)
        Me.CBAnalyseHdr.Dock = CType(resources.GetObject("CBAnalyseHdr.Dock"), System.Windows.Forms.DockStyle)
        Me.CBAnalyseHdr.Enabled = CType(resources.GetObject("CBAnalyseHdr.Enabled"), Boolean)
        Me.CBAnalyseHdr.FlatStyle = CType(resources.GetObject("CBAnalyseHdr.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.CBAnalyseHdr.Font = CType(resources.GetObject("CBAnalyseHdr.Font"), System.Drawing.Font)
        Me.CBAnalyseHdr.Image = CType(resources.GetObject("CBAnalyseHdr.Image"), System.Drawing.Image)
        Me.CBAnalyseHdr.ImageAlign = CType(resources.GetObject("CBAnalyseHdr.ImageAlign"), System.Drawing.ContentAlignment)
        Me.CBAnalyseHdr.ImageIndex = CType(resources.GetObject("CBAnalyseHdr.ImageIndex"), Integer)
        Me.CBAnalyseHdr.ImeMode = CType(resources.GetObject("CBAnalyseHdr.ImeMode"), System.Windows.Forms.ImeMode)
        Me.CBAnalyseHdr.Location = CType(resources.GetObject("CBAnalyseHdr.Location"), System.Drawing.Point)
        Me.CBAnalyseHdr.Name = "CBAnalyseHdr"
        Me.CBAnalyseHdr.RightToLeft = CType(resources.GetObject("CBAnalyseHdr.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.CBAnalyseHdr.Size = CType(resources.GetObject("CBAnalyseHdr.Size"), System.Drawing.Size)
        Me.CBAnalyseHdr.TabIndex = CType(resources.GetObject("CBAnalyseHdr.TabIndex"), Integer)
        Me.CBAnalyseHdr.Text = resources.GetString("CBAnalyseHdr.Text")
        Me.CBAnalyseHdr.TextAlign = CType(resources.GetObject("CBAnalyseHdr.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip1.SetToolTip(Me.CBAnalyseHdr, resources.GetString("CBAnalyseHdr.ToolTip"))
        Me.CBAnalyseHdr.Visible = CType(resources.GetObject("CBAnalyseHdr.Visible"), Boolean)
        '
        'Label6
        '
        Me.Label6.AccessibleDescription = resources.GetString("Label6.AccessibleDescription")
        Me.Label6.AccessibleName = resources.GetString("Label6.AccessibleName")
        Me.Label6.Anchor = CType(resources.GetObject("Label6.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label6.AutoSize = CType(resources.GetObject("Label6.AutoSize"), Boolean)
        Me.Label6.Dock = CType(resources.GetObject("Label6.Dock"), System.Windows.Forms.DockStyle)
        Me.Label6.Enabled = CType(resources.GetObject("Label6.Enabled"), Boolean)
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
        Me.ToolTip1.SetToolTip(Me.Label6, resources.GetString("Label6.ToolTip"))
        Me.Label6.Visible = CType(resources.GetObject("Label6.Visible"), Boolean)
        '
        'Label5
        '
        Me.Label5.AccessibleDescription = resources.GetString("Label5.AccessibleDescription")
        Me.Label5.AccessibleName = resources.GetString("Label5.AccessibleName")
        Me.Label5.Anchor = CType(resources.GetObject("Label5.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = CType(resources.GetObject("Label5.AutoSize"), Boolean)
        Me.Label5.Dock = CType(resources.GetObject("Label5.Dock"), System.Windows.Forms.DockStyle)
        Me.Label5.Enabled = CType(resources.GetObject("Label5.Enabled"), Boolean)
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
        Me.ToolTip1.SetToolTip(Me.Label5, resources.GetString("Label5.ToolTip"))
        Me.Label5.Visible = CType(resources.GetObject("Label5.Visible"), Boolean)
        '
        'TBHdrExt
        '
        Me.TBHdrExt.AccessibleDescription = resources.GetString("TBHdrExt.AccessibleDescription")
        Me.TBHdrExt.AccessibleName = resources.GetString("TBHdrExt.AccessibleName")
        Me.TBHdrExt.Anchor = CType(resources.GetObject("TBHdrExt.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TBHdrExt.AutoSize = CType(resources.GetObject("TBHdrExt.AutoSize"), Boolean)
        Me.TBHdrExt.BackgroundImage = CType(resources.GetObject("TBHdrExt.BackgroundImage"), System.Drawing.Image)
        Me.TBHdrExt.Dock = CType(resources.GetObject("TBHdrExt.Dock"), System.Windows.Forms.DockStyle)
        Me.TBHdrExt.Enabled = CType(resources.GetObject("TBHdrExt.Enabled"), Boolean)
        Me.TBHdrExt.Font = CType(resources.GetObject("TBHdrExt.Font"), System.Drawing.Font)
        Me.TBHdrExt.ImeMode = CType(resources.GetObject("TBHdrExt.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TBHdrExt.Location = CType(resources.GetObject("TBHdrExt.Location"), System.Drawing.Point)
        Me.TBHdrExt.MaxLength = CType(resources.GetObject("TBHdrExt.MaxLength"), Integer)
        Me.TBHdrExt.Multiline = CType(resources.GetObject("TBHdrExt.Multiline"), Boolean)
        Me.TBHdrExt.Name = "TBHdrExt"
        Me.TBHdrExt.PasswordChar = CType(resources.GetObject("TBHdrExt.PasswordChar"), Char)
        Me.TBHdrExt.RightToLeft = CType(resources.GetObject("TBHdrExt.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TBHdrExt.ScrollBars = CType(resources.GetObject("TBHdrExt.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.TBHdrExt.Size = CType(resources.GetObject("TBHdrExt.Size"), System.Drawing.Size)
        Me.TBHdrExt.TabIndex = CType(resources.GetObject("TBHdrExt.TabIndex"), Integer)
        Me.TBHdrExt.Text = resources.GetString("TBHdrExt.Text")
        Me.TBHdrExt.TextAlign = CType(resources.GetObject("TBHdrExt.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.ToolTip1.SetToolTip(Me.TBHdrExt, resources.GetString("TBHdrExt.ToolTip"))
        Me.TBHdrExt.Visible = CType(resources.GetObject("TBHdrExt.Visible"), Boolean)
        Me.TBHdrExt.WordWrap = CType(resources.GetObject("TBHdrExt.WordWrap"), Boolean)
        '
        'TBSrcExt
        '
        Me.TBSrcExt.AccessibleDescription = resources.GetString("TBSrcExt.AccessibleDescription")
        Me.TBSrcExt.AccessibleName = resources.GetString("TBSrcExt.AccessibleName")
        Me.TBSrcExt.Anchor = CType(resources.GetObject("TBSrcExt.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TBSrcExt.AutoSize = CType(resources.GetObject("TBSrcExt.AutoSize"), Boolean)
        Me.TBSrcExt.BackgroundImage = CType(resources.GetObject("TBSrcExt.BackgroundImage"), System.Drawing.Image)
        Me.TBSrcExt.Dock = CType(resources.GetObject("TBSrcExt.Dock"), System.Windows.Forms.DockStyle)
        Me.TBSrcExt.Enabled = CType(resources.GetObject("TBSrcExt.Enabled"), Boolean)
        Me.TBSrcExt.Font = CType(resources.GetObject("TBSrcExt.Font"), System.Drawing.Font)
        Me.TBSrcExt.ImeMode = CType(resources.GetObject("TBSrcExt.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TBSrcExt.Location = CType(resources.GetObject("TBSrcExt.Location"), System.Drawing.Point)
        Me.TBSrcExt.MaxLength = CType(resources.GetObject("TBSrcExt.MaxLength"), Integer)
        Me.TBSrcExt.Multiline = CType(resources.GetObject("TBSrcExt.Multiline"), Boolean)
        Me.TBSrcExt.Name = "TBSrcExt"
        Me.TBSrcExt.PasswordChar = CType(resources.GetObject("TBSrcExt.PasswordChar"), Char)
        Me.TBSrcExt.RightToLeft = CType(resources.GetObject("TBSrcExt.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TBSrcExt.ScrollBars = CType(resources.GetObject("TBSrcExt.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.TBSrcExt.Size = CType(resources.GetObject("TBSrcExt.Size"), System.Drawing.Size)
        Me.TBSrcExt.TabIndex = CType(resources.GetObject("TBSrcExt.TabIndex"), Integer)
        Me.TBSrcExt.Text = resources.GetString("TBSrcExt.Text")
        Me.TBSrcExt.TextAlign = CType(resources.GetObject("TBSrcExt.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.ToolTip1.SetToolTip(Me.TBSrcExt, resources.GetString("TBSrcExt.ToolTip"))
        Me.TBSrcExt.Visible = CType(resources.GetObject("TBSrcExt.Visible"), Boolean)
        Me.TBSrcExt.WordWrap = CType(resources.GetObject("TBSrcExt.WordWrap"), Boolean)
        '
        'HMWarnings
        '
        Me.HMWarnings.AccessibleDescription = resources.GetString("HMWarnings.AccessibleDescription")
        Me.HMWarnings.AccessibleName = resources.GetString("HMWarnings.AccessibleName")
        Me.HMWarnings.Anchor = CType(resources.GetObject("HMWarnings.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.HMWarnings.Appearance = CType(resources.GetObject("HMWarnings.Appearance"), System.Windows.Forms.Appearance)
        Me.HMWarnings.BackgroundImage = CType(resources.GetObject("HMWarnings.BackgroundImage"), System.Drawing.Image)
        Me.HMWarnings.CheckAlign = CType(resources.GetObject("HMWarnings.CheckAlign"), System.Drawing.ContentAlignment)
        Me.HMWarnings.Dock = CType(resources.GetObject("HMWarnings.Dock"), System.Windows.Forms.DockStyle)
        Me.HMWarnings.Enabled = CType(resources.GetObject("HMWarnings.Enabled"), Boolean)
        Me.HMWarnings.FlatStyle = CType(resources.GetObject("HMWarnings.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.HMWarnings.Font = CType(resources.GetObject("HMWarnings.Font"), System.Drawing.Font)
        Me.HMWarnings.Image = CType(resources.GetObject("HMWarnings.Image"), System.Drawing.Image)
        Me.HMWarnings.ImageAlign = CType(resources.GetObject("HMWarnings.ImageAlign"), System.Drawing.ContentAlignment)
        Me.HMWarnings.ImageIndex = CType(resources.GetObject("HMWarnings.ImageIndex"), Integer)
        Me.HMWarnings.ImeMode = CType(resources.GetObject("HMWarnings.ImeMode"), System.Windows.Forms.ImeMode)
        Me.HMWarnings.Location = CType(resources.GetObject("HMWarnings.Location"), System.Drawing.Point)
        Me.HMWarnings.Name = "HMWarnings"
        Me.HMWarnings.RightToLeft = CType(resources.GetObject("HMWarnings.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.HMWarnings.Size = CType(resources.GetObject("HMWarnings.Size"), System.Drawing.Size)
        Me.HMWarnings.TabIndex = CType(resources.GetObject("HMWarnings.TabIndex"), Integer)
        Me.HMWarnings.Text = resources.GetString("HMWarnings.Text")
        Me.HMWarnings.TextAlign = CType(resources.GetObject("HMWarnings.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip1.SetToolTip(Me.HMWarnings, resources.GetString("HMWarnings.ToolTip"))
        Me.HMWarnings.Visible = CType(resources.GetObject("HMWarnings.Visible"), Boolean)
        '
        'TabControl1
        '
        Me.TabControl1.AccessibleDescription = resources.GetString("TabControl1.AccessibleDescription")
        Me.TabControl1.AccessibleName = resources.GetString("TabControl1.AccessibleName")
        Me.TabControl1.Alignment = CType(resources.GetObject("TabControl1.Alignment"), System.Windows.Forms.TabAlignment)
        Me.TabControl1.Anchor = CType(resources.GetObject("TabControl1.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Appearance = CType(resources.GetObject("TabControl1.Appearance"), System.Windows.Forms.TabAppearance)
        Me.TabControl1.BackgroundImage = CType(resources.GetObject("TabControl1.BackgroundImage"), System.Drawing.Image)
        Me.TabControl1.Controls.Add(Me.Personalities)
        Me.TabControl1.Controls.Add(Me.Display)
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
        Me.ToolTip1.SetToolTip(Me.TabControl1, resources.GetString("TabControl1.ToolTip"))
        Me.TabControl1.Visible = CType(resources.GetObject("TabControl1.Visible"), Boolean)
        '
        'Personalities
        '
        Me.Personalities.AccessibleDescription = resources.GetString("Personalities.AccessibleDescription")
        Me.Personalities.AccessibleName = resources.GetString("Personalities.AccessibleName")
        Me.Personalities.Anchor = CType(resources.GetObject("Personalities.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Personalities.AutoScroll = CType(resources.GetObject("Personalities.AutoScroll"), Boolean)
        Me.Personalities.AutoScrollMargin = CType(resources.GetObject("Personalities.AutoScrollMargin"), System.Drawing.Size)
        Me.Personalities.AutoScrollMinSize = CType(resources.GetObject("Personalities.AutoScrollMinSize"), System.Drawing.Size)
        Me.Personalities.BackColor = System.Drawing.Color.Transparent
        Me.Personalities.BackgroundImage = CType(resources.GetObject("Personalities.BackgroundImage"), System.Drawing.Image)
        Me.Personalities.Controls.Add(Me.BEAdd)
        Me.Personalities.Controls.Add(Me.BEMsg)
        Me.Personalities.Controls.Add(Me.BEComp)
        Me.Personalities.Controls.Add(Me.ButtonAdditionalVia)
        Me.Personalities.Controls.Add(Me.TBAdditionalVia)
        Me.Personalities.Controls.Add(Me.Label7)
        Me.Personalities.Controls.Add(Me.Label1)
        Me.Personalities.Controls.Add(Me.TBCompiler)
        Me.Personalities.Controls.Add(Me.GroupBox2)
        Me.Personalities.Controls.Add(Me.ButtonSelectC)
        Me.Personalities.Controls.Add(Me.TBMessage)
        Me.Personalities.Controls.Add(Me.Label2)
        Me.Personalities.Controls.Add(Me.ButtonSelectMsg)
        Me.Personalities.Dock = CType(resources.GetObject("Personalities.Dock"), System.Windows.Forms.DockStyle)
        Me.Personalities.Enabled = CType(resources.GetObject("Personalities.Enabled"), Boolean)
        Me.Personalities.Font = CType(resources.GetObject("Personalities.Font"), System.Drawing.Font)
        Me.Personalities.ImageIndex = CType(resources.GetObject("Personalities.ImageIndex"), Integer)
        Me.Personalities.ImeMode = CType(resources.GetObject("Personalities.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Personalities.Location = CType(resources.GetObject("Personalities.Location"), System.Drawing.Point)
        Me.Personalities.Name = "Personalities"
        Me.Personalities.RightToLeft = CType(resources.GetObject("Personalities.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Personalities.Size = CType(resources.GetObject("Personalities.Size"), System.Drawing.Size)
        Me.Personalities.TabIndex = CType(resources.GetObject("Personalities.TabIndex"), Integer)
        Me.Personalities.Text = resources.GetString("Personalities.Text")
        Me.ToolTip1.SetToolTip(Me.Personalities, resources.GetString("Personalities.ToolTip"))
        Me.Personalities.ToolTipText = resources.GetString("Personalities.ToolTipText")
        Me.Personalities.Visible = CType(resources.GetObject("Personalities.Visible"), Boolean)
        '
        'BEAdd
        '
        Me.BEAdd.AccessibleDescription = resources.GetString("BEAdd.AccessibleDescription")
        Me.BEAdd.AccessibleName = resources.GetString("BEAdd.AccessibleName")
        Me.BEAdd.Anchor = CType(resources.GetObject("BEAdd.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BEAdd.BackgroundImage = CType(resources.GetObject("BEAdd.BackgroundImage"), System.Drawing.Image)
        Me.BEAdd.Dock = CType(resources.GetObject("BEAdd.Dock"), System.Windows.Forms.DockStyle)
        Me.BEAdd.Enabled = CType(resources.GetObject("BEAdd.Enabled"), Boolean)
        Me.BEAdd.FlatStyle = CType(resources.GetObject("BEAdd.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BEAdd.Font = CType(resources.GetObject("BEAdd.Font"), System.Drawing.Font)
        Me.BEAdd.Image = CType(resources.GetObject("BEAdd.Image"), System.Drawing.Image)
        Me.BEAdd.ImageAlign = CType(resources.GetObject("BEAdd.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BEAdd.ImageIndex = CType(resources.GetObject("BEAdd.ImageIndex"), Integer)
        Me.BEAdd.ImeMode = CType(resources.GetObject("BEAdd.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BEAdd.Location = CType(resources.GetObject("BEAdd.Location"), System.Drawing.Point)
        Me.BEAdd.Name = "BEAdd"
        Me.BEAdd.RightToLeft = CType(resources.GetObject("BEAdd.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BEAdd.Size = CType(resources.GetObject("BEAdd.Size"), System.Drawing.Size)
        Me.BEAdd.TabIndex = CType(resources.GetObject("BEAdd.TabIndex"), Integer)
        Me.BEAdd.Text = resources.GetString("BEAdd.Text")
        Me.BEAdd.TextAlign = CType(resources.GetObject("BEAdd.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip1.SetToolTip(Me.BEAdd, resources.GetString("BEAdd.ToolTip"))
        Me.BEAdd.Visible = CType(resources.GetObject("BEAdd.Visible"), Boolean)
        '
        'BEMsg
        '
        Me.BEMsg.AccessibleDescription = resources.GetString("BEMsg.AccessibleDescription")
        Me.BEMsg.AccessibleName = resources.GetString("BEMsg.AccessibleName")
        Me.BEMsg.Anchor = CType(resources.GetObject("BEMsg.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BEMsg.BackgroundImage = CType(resources.GetObject("BEMsg.BackgroundImage"), System.Drawing.Image)
        Me.BEMsg.Dock = CType(resources.GetObject("BEMsg.Dock"), System.Windows.Forms.DockStyle)
        Me.BEMsg.Enabled = CType(resources.GetObject("BEMsg.Enabled"), Boolean)
        Me.BEMsg.FlatStyle = CType(resources.GetObject("BEMsg.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BEMsg.Font = CType(resources.GetObject("BEMsg.Font"), System.Drawing.Font)
        Me.BEMsg.Image = CType(resources.GetObject("BEMsg.Image"), System.Drawing.Image)
        Me.BEMsg.ImageAlign = CType(resources.GetObject("BEMsg.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BEMsg.ImageIndex = CType(resources.GetObject("BEMsg.ImageIndex"), Integer)
        Me.BEMsg.ImeMode = CType(resources.GetObject("BEMsg.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BEMsg.Location = CType(resources.GetObject("BEMsg.Location"), System.Drawing.Point)
        Me.BEMsg.Name = "BEMsg"
        Me.BEMsg.RightToLeft = CType(resources.GetObject("BEMsg.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BEMsg.Size = CType(resources.GetObject("BEMsg.Size"), System.Drawing.Size)
        Me.BEMsg.TabIndex = CType(resources.GetObject("BEMsg.TabIndex"), Integer)
        Me.BEMsg.Text = resources.GetString("BEMsg.Text")
        Me.BEMsg.TextAlign = CType(resources.GetObject("BEMsg.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip1.SetToolTip(Me.BEMsg, resources.GetString("BEMsg.ToolTip"))
        Me.BEMsg.Visible = CType(resources.GetObject("BEMsg.Visible"), Boolean)
        '
        'BEComp
        '
        Me.BEComp.AccessibleDescription = resources.GetString("BEComp.AccessibleDescription")
        Me.BEComp.AccessibleName = resources.GetString("BEComp.AccessibleName")
        Me.BEComp.Anchor = CType(resources.GetObject("BEComp.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.BEComp.BackgroundImage = CType(resources.GetObject("BEComp.BackgroundImage"), System.Drawing.Image)
        Me.BEComp.Dock = CType(resources.GetObject("BEComp.Dock"), System.Windows.Forms.DockStyle)
        Me.BEComp.Enabled = CType(resources.GetObject("BEComp.Enabled"), Boolean)
        Me.BEComp.FlatStyle = CType(resources.GetObject("BEComp.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.BEComp.Font = CType(resources.GetObject("BEComp.Font"), System.Drawing.Font)
        Me.BEComp.Image = CType(resources.GetObject("BEComp.Image"), System.Drawing.Image)
        Me.BEComp.ImageAlign = CType(resources.GetObject("BEComp.ImageAlign"), System.Drawing.ContentAlignment)
        Me.BEComp.ImageIndex = CType(resources.GetObject("BEComp.ImageIndex"), Integer)
        Me.BEComp.ImeMode = CType(resources.GetObject("BEComp.ImeMode"), System.Windows.Forms.ImeMode)
        Me.BEComp.Location = CType(resources.GetObject("BEComp.Location"), System.Drawing.Point)
        Me.BEComp.Name = "BEComp"
        Me.BEComp.RightToLeft = CType(resources.GetObject("BEComp.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.BEComp.Size = CType(resources.GetObject("BEComp.Size"), System.Drawing.Size)
        Me.BEComp.TabIndex = CType(resources.GetObject("BEComp.TabIndex"), Integer)
        Me.BEComp.Text = resources.GetString("BEComp.Text")
        Me.BEComp.TextAlign = CType(resources.GetObject("BEComp.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip1.SetToolTip(Me.BEComp, resources.GetString("BEComp.ToolTip"))
        Me.BEComp.Visible = CType(resources.GetObject("BEComp.Visible"), Boolean)
        '
        'ButtonAdditionalVia
        '
        Me.ButtonAdditionalVia.AccessibleDescription = resources.GetString("ButtonAdditionalVia.AccessibleDescription")
        Me.ButtonAdditionalVia.AccessibleName = resources.GetString("ButtonAdditionalVia.AccessibleName")
        Me.ButtonAdditionalVia.Anchor = CType(resources.GetObject("ButtonAdditionalVia.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.ButtonAdditionalVia.BackgroundImage = CType(resources.GetObject("ButtonAdditionalVia.BackgroundImage"), System.Drawing.Image)
        Me.ButtonAdditionalVia.Dock = CType(resources.GetObject("ButtonAdditionalVia.Dock"), System.Windows.Forms.DockStyle)
        Me.ButtonAdditionalVia.Enabled = CType(resources.GetObject("ButtonAdditionalVia.Enabled"), Boolean)
        Me.ButtonAdditionalVia.FlatStyle = CType(resources.GetObject("ButtonAdditionalVia.FlatStyle"), System.Windows.Forms.FlatStyle)
        Me.ButtonAdditionalVia.Font = CType(resources.GetObject("ButtonAdditionalVia.Font"), System.Drawing.Font)
        Me.ButtonAdditionalVia.Image = CType(resources.GetObject("ButtonAdditionalVia.Image"), System.Drawing.Image)
        Me.ButtonAdditionalVia.ImageAlign = CType(resources.GetObject("ButtonAdditionalVia.ImageAlign"), System.Drawing.ContentAlignment)
        Me.ButtonAdditionalVia.ImageIndex = CType(resources.GetObject("ButtonAdditionalVia.ImageIndex"), Integer)
        Me.ButtonAdditionalVia.ImeMode = CType(resources.GetObject("ButtonAdditionalVia.ImeMode"), System.Windows.Forms.ImeMode)
        Me.ButtonAdditionalVia.Location = CType(resources.GetObject("ButtonAdditionalVia.Location"), System.Drawing.Point)
        Me.ButtonAdditionalVia.Name = "ButtonAdditionalVia"
        Me.ButtonAdditionalVia.RightToLeft = CType(resources.GetObject("ButtonAdditionalVia.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.ButtonAdditionalVia.Size = CType(resources.GetObject("ButtonAdditionalVia.Size"), System.Drawing.Size)
        Me.ButtonAdditionalVia.TabIndex = CType(resources.GetObject("ButtonAdditionalVia.TabIndex"), Integer)
        Me.ButtonAdditionalVia.Text = resources.GetString("ButtonAdditionalVia.Text")
        Me.ButtonAdditionalVia.TextAlign = CType(resources.GetObject("ButtonAdditionalVia.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip1.SetToolTip(Me.ButtonAdditionalVia, resources.GetString("ButtonAdditionalVia.ToolTip"))
        Me.ButtonAdditionalVia.Visible = CType(resources.GetObject("ButtonAdditionalVia.Visible"), Boolean)
        '
        'TBAdditionalVia
        '
        Me.TBAdditionalVia.AccessibleDescription = resources.GetString("TBAdditionalVia.AccessibleDescription")
        Me.TBAdditionalVia.AccessibleName = resources.GetString("TBAdditionalVia.AccessibleName")
        Me.TBAdditionalVia.Anchor = CType(resources.GetObject("TBAdditionalVia.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.TBAdditionalVia.AutoSize = CType(resources.GetObject("TBAdditionalVia.AutoSize"), Boolean)
        Me.TBAdditionalVia.BackgroundImage = CType(resources.GetObject("TBAdditionalVia.BackgroundImage"), System.Drawing.Image)
        Me.TBAdditionalVia.Dock = CType(resources.GetObject("TBAdditionalVia.Dock"), System.Windows.Forms.DockStyle)
        Me.TBAdditionalVia.Enabled = CType(resources.GetObject("TBAdditionalVia.Enabled"), Boolean)
        Me.TBAdditionalVia.Font = CType(resources.GetObject("TBAdditionalVia.Font"), System.Drawing.Font)
        Me.TBAdditionalVia.ImeMode = CType(resources.GetObject("TBAdditionalVia.ImeMode"), System.Windows.Forms.ImeMode)
        Me.TBAdditionalVia.Location = CType(resources.GetObject("TBAdditionalVia.Location"), System.Drawing.Point)
        Me.TBAdditionalVia.MaxLength = CType(resources.GetObject("TBAdditionalVia.MaxLength"), Integer)
        Me.TBAdditionalVia.Multiline = CType(resources.GetObject("TBAdditionalVia.Multiline"), Boolean)
        Me.TBAdditionalVia.Name = "TBAdditionalVia"
        Me.TBAdditionalVia.PasswordChar = CType(resources.GetObject("TBAdditionalVia.PasswordChar"), Char)
        Me.TBAdditionalVia.RightToLeft = CType(resources.GetObject("TBAdditionalVia.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.TBAdditionalVia.ScrollBars = CType(resources.GetObject("TBAdditionalVia.ScrollBars"), System.Windows.Forms.ScrollBars)
        Me.TBAdditionalVia.Size = CType(resources.GetObject("TBAdditionalVia.Size"), System.Drawing.Size)
        Me.TBAdditionalVia.TabIndex = CType(resources.GetObject("TBAdditionalVia.TabIndex"), Integer)
        Me.TBAdditionalVia.Text = resources.GetString("TBAdditionalVia.Text")
        Me.TBAdditionalVia.TextAlign = CType(resources.GetObject("TBAdditionalVia.TextAlign"), System.Windows.Forms.HorizontalAlignment)
        Me.ToolTip1.SetToolTip(Me.TBAdditionalVia, resources.GetString("TBAdditionalVia.ToolTip"))
        Me.TBAdditionalVia.Visible = CType(resources.GetObject("TBAdditionalVia.Visible"), Boolean)
        Me.TBAdditionalVia.WordWrap = CType(resources.GetObject("TBAdditionalVia.WordWrap"), Boolean)
        '
        'Label7
        '
        Me.Label7.AccessibleDescription = resources.GetString("Label7.AccessibleDescription")
        Me.Label7.AccessibleName = resources.GetString("Label7.AccessibleName")
        Me.Label7.Anchor = CType(resources.GetObject("Label7.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Label7.AutoSize = CType(resources.GetObject("Label7.AutoSize"), Boolean)
        Me.Label7.Dock = CType(resources.GetObject("Label7.Dock"), System.Windows.Forms.DockStyle)
        Me.Label7.Enabled = CType(resources.GetObject("Label7.Enabled"), Boolean)
        Me.Label7.Font = CType(resources.GetObject("Label7.Font"), System.Drawing.Font)
        Me.Label7.Image = CType(resources.GetObject("Label7.Image"), System.Drawing.Image)
        Me.Label7.ImageAlign = CType(resources.GetObject("Label7.ImageAlign"), System.Drawing.ContentAlignment)
        Me.Label7.ImageIndex = CType(resources.GetObject("Label7.ImageIndex"), Integer)
        Me.Label7.ImeMode = CType(resources.GetObject("Label7.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Label7.Location = CType(resources.GetObject("Label7.Location"), System.Drawing.Point)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = CType(resources.GetObject("Label7.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Label7.Size = CType(resources.GetObject("Label7.Size"), System.Drawing.Size)
        Me.Label7.TabIndex = CType(resources.GetObject("Label7.TabIndex"), Integer)
        Me.Label7.Text = resources.GetString("Label7.Text")
        Me.Label7.TextAlign = CType(resources.GetObject("Label7.TextAlign"), System.Drawing.ContentAlignment)
        Me.ToolTip1.SetToolTip(Me.Label7, resources.GetString("Label7.ToolTip"))
        Me.Label7.Visible = CType(resources.GetObject("Label7.Visible"), Boolean)
        '
        'Display
        '
        Me.Display.AccessibleDescription = resources.GetString("Display.AccessibleDescription")
        Me.Display.AccessibleName = resources.GetString("Display.AccessibleName")
        Me.Display.Anchor = CType(resources.GetObject("Display.Anchor"), System.Windows.Forms.AnchorStyles)
        Me.Display.AutoScroll = CType(resources.GetObject("Display.AutoScroll"), Boolean)
        Me.Display.AutoScrollMargin = CType(resources.GetObject("Display.AutoScrollMargin"), System.Drawing.Size)
        Me.Display.AutoScrollMinSize = CType(resources.GetObject("Display.AutoScrollMinSize"), System.Drawing.Size)
        Me.Display.BackColor = System.Drawing.Color.Transparent
        Me.Display.BackgroundImage = CType(resources.GetObject("Display.BackgroundImage"), System.Drawing.Image)
        Me.Display.Controls.Add(Me.GroupBox1)
        Me.Display.Controls.Add(Me.Label5)
        Me.Display.Controls.Add(Me.TBSrcExt)
        Me.Display.Controls.Add(Me.Label6)
        Me.Display.Controls.Add(Me.TBHdrExt)
        Me.Display.Controls.Add(Me.HMWarnings)
        Me.Display.Controls.Add(Me.CBHdrWarning)
        Me.Display.Controls.Add(Me.CBDiagMode)
        Me.Display.Controls.Add(Me.CBCMA)
        Me.Display.Controls.Add(Me.CBInclHst)
        Me.Display.Controls.Add(Me.CBAnalyseHdr)
        Me.Display.Dock = CType(resources.GetObject("Display.Dock"), System.Windows.Forms.DockStyle)
        Me.Display.Enabled = CType(resources.GetObject("Display.Enabled"), Boolean)
        Me.Display.Font = CType(resources.GetObject("Display.Font"), System.Drawing.Font)
        Me.Display.ImageIndex = CType(resources.GetObject("Display.ImageIndex"), Integer)
        Me.Display.ImeMode = CType(resources.GetObject("Display.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Display.Location = CType(resources.GetObject("Display.Location"), System.Drawing.Point)
        Me.Display.Name = "Display"
        Me.Display.RightToLeft = CType(resources.GetObject("Display.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.Display.Size = CType(resources.GetObject("Display.Size"), System.Drawing.Size)
        Me.Display.TabIndex = CType(resources.GetObject("Display.TabIndex"), Integer)
        Me.Display.Text = resources.GetString("Display.Text")
        Me.ToolTip1.SetToolTip(Me.Display, resources.GetString("Display.ToolTip"))
        Me.Display.ToolTipText = resources.GetString("Display.ToolTipText")
        Me.Display.Visible = CType(resources.GetObject("Display.Visible"), Boolean)
        '
        'ConfigurationQA
        '
        Me.AccessibleDescription = resources.GetString("$this.AccessibleDescription")
        Me.AccessibleName = resources.GetString("$this.AccessibleName")
        Me.AutoScaleBaseSize = CType(resources.GetObject("$this.AutoScaleBaseSize"), System.Drawing.Size)
        Me.AutoScroll = CType(resources.GetObject("$this.AutoScroll"), Boolean)
        Me.AutoScrollMargin = CType(resources.GetObject("$this.AutoScrollMargin"), System.Drawing.Size)
        Me.AutoScrollMinSize = CType(resources.GetObject("$this.AutoScrollMinSize"), System.Drawing.Size)
        Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
        Me.ClientSize = CType(resources.GetObject("$this.ClientSize"), System.Drawing.Size)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Button_Help)
        Me.Controls.Add(Me.Button_Cancel)
        Me.Controls.Add(Me.Button_OK)
        Me.Enabled = CType(resources.GetObject("$this.Enabled"), Boolean)
        Me.Font = CType(resources.GetObject("$this.Font"), System.Drawing.Font)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = CType(resources.GetObject("$this.ImeMode"), System.Windows.Forms.ImeMode)
        Me.Location = CType(resources.GetObject("$this.Location"), System.Drawing.Point)
        Me.MaximumSize = CType(resources.GetObject("$this.MaximumSize"), System.Drawing.Size)
        Me.MinimumSize = CType(resources.GetObject("$this.MinimumSize"), System.Drawing.Size)
        Me.Name = "ConfigurationQA"
        Me.RightToLeft = CType(resources.GetObject("$this.RightToLeft"), System.Windows.Forms.RightToLeft)
        Me.StartPosition = CType(resources.GetObject("$this.StartPosition"), System.Windows.Forms.FormStartPosition)
        Me.Text = resources.GetString("$this.Text")
        Me.ToolTip1.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.Personalities.ResumeLayout(False)
        Me.Display.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
