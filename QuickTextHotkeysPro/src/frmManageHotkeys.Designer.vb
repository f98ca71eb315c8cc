<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmManageHotkeys
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents lblHotkey As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmManageHotkeys))
        Dim SpellCheckSettings1 As i00SpellCheck.SpellCheckSettings = New i00SpellCheck.SpellCheckSettings
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkToolbarButtonWanted = New System.Windows.Forms.CheckBox
        Me.grpWhereToInsert = New System.Windows.Forms.GroupBox
        Me.optPlacementBottomWanted = New System.Windows.Forms.RadioButton
        Me.optPlacementTopWanted = New System.Windows.Forms.RadioButton
        Me.optPlacementCurrentWanted = New System.Windows.Forms.RadioButton
        Me.optPlacementSubjectWanted = New System.Windows.Forms.RadioButton
        Me.chkSendEmailWanted = New System.Windows.Forms.CheckBox
        Me.chkPromptBeforeSend = New System.Windows.Forms.CheckBox
        Me.BtnRenameAdd = New System.Windows.Forms.Button
        Me.cboKeyword = New C1.Win.C1Input.C1ComboBox
        Me.ChkAdoptFont = New System.Windows.Forms.CheckBox
        Me.cboTimeFormat = New C1.Win.C1Input.C1ComboBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblHotkey = New System.Windows.Forms.Label
        Me.cmdChooseHotkeys = New C1.Win.C1Input.C1Button
        Me.cmdCancel = New C1.Win.C1Input.C1Button
        Me.cmdOK = New C1.Win.C1Input.C1Button
        Me.txtTitle = New C1.Win.C1Input.C1TextBox
        Me.FontDialog1 = New System.Windows.Forms.FontDialog
        Me.C1SizerLight1 = New C1.Win.C1Sizer.C1SizerLight(Me.components)
        Me.frmDateTimeFormat = New System.Windows.Forms.GroupBox
        Me.LabelYear = New System.Windows.Forms.Label
        Me.NumYear = New System.Windows.Forms.NumericUpDown
        Me.LabelDay = New System.Windows.Forms.Label
        Me.NumDay = New System.Windows.Forms.NumericUpDown
        Me.LabelMonth = New System.Windows.Forms.Label
        Me.NumMonth = New System.Windows.Forms.NumericUpDown
        Me.lblTimeFormat = New System.Windows.Forms.Label
        Me.lblDateFormat = New System.Windows.Forms.Label
        Me.RichTextBoxEx1 = New RichTextBoxEx.RichTextBoxEx
        Me.cboDateFormat = New C1.Win.C1Input.C1ComboBox
        Me.grpWhereToInsert.SuspendLayout()
        CType(Me.cboKeyword, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboTimeFormat, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.cmdChooseHotkeys, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdCancel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdOK, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTitle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C1SizerLight1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frmDateTimeFormat.SuspendLayout()
        CType(Me.NumYear, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumDay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumMonth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboDateFormat, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chkToolbarButtonWanted
        '
        Me.chkToolbarButtonWanted.AutoSize = True
        Me.chkToolbarButtonWanted.Location = New System.Drawing.Point(12, 512)
        Me.chkToolbarButtonWanted.Name = "chkToolbarButtonWanted"
        Me.chkToolbarButtonWanted.Size = New System.Drawing.Size(298, 18)
        Me.chkToolbarButtonWanted.TabIndex = 19
        Me.chkToolbarButtonWanted.Text = "Check this box to show this Quick Text entry as a button"
        Me.ToolTip1.SetToolTip(Me.chkToolbarButtonWanted, "Show the Quick Text entry in explorer as a button .")
        Me.chkToolbarButtonWanted.UseVisualStyleBackColor = True
        '
        'grpWhereToInsert
        '
        Me.grpWhereToInsert.Controls.Add(Me.optPlacementBottomWanted)
        Me.grpWhereToInsert.Controls.Add(Me.optPlacementTopWanted)
        Me.grpWhereToInsert.Controls.Add(Me.optPlacementCurrentWanted)
        Me.grpWhereToInsert.Controls.Add(Me.optPlacementSubjectWanted)
        Me.grpWhereToInsert.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpWhereToInsert.Location = New System.Drawing.Point(12, 403)
        Me.grpWhereToInsert.Name = "grpWhereToInsert"
        Me.grpWhereToInsert.Size = New System.Drawing.Size(311, 103)
        Me.grpWhereToInsert.TabIndex = 24
        Me.grpWhereToInsert.TabStop = False
        Me.grpWhereToInsert.Text = "Where To Insert"
        Me.ToolTip1.SetToolTip(Me.grpWhereToInsert, "Location of where the text will be inserted.")
        '
        'optPlacementBottomWanted
        '
        Me.optPlacementBottomWanted.AutoSize = True
        Me.optPlacementBottomWanted.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optPlacementBottomWanted.Location = New System.Drawing.Point(16, 78)
        Me.optPlacementBottomWanted.Name = "optPlacementBottomWanted"
        Me.optPlacementBottomWanted.Size = New System.Drawing.Size(257, 18)
        Me.optPlacementBottomWanted.TabIndex = 27
        Me.optPlacementBottomWanted.TabStop = True
        Me.optPlacementBottomWanted.Text = "Always insert this text at the bottom of the email"
        Me.optPlacementBottomWanted.UseVisualStyleBackColor = True
        '
        'optPlacementTopWanted
        '
        Me.optPlacementTopWanted.AutoSize = True
        Me.optPlacementTopWanted.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optPlacementTopWanted.Location = New System.Drawing.Point(16, 56)
        Me.optPlacementTopWanted.Name = "optPlacementTopWanted"
        Me.optPlacementTopWanted.Size = New System.Drawing.Size(240, 18)
        Me.optPlacementTopWanted.TabIndex = 26
        Me.optPlacementTopWanted.TabStop = True
        Me.optPlacementTopWanted.Text = "Always insert this text at the top of the email"
        Me.optPlacementTopWanted.UseVisualStyleBackColor = True
        '
        'optPlacementCurrentWanted
        '
        Me.optPlacementCurrentWanted.AutoSize = True
        Me.optPlacementCurrentWanted.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optPlacementCurrentWanted.Location = New System.Drawing.Point(16, 35)
        Me.optPlacementCurrentWanted.Name = "optPlacementCurrentWanted"
        Me.optPlacementCurrentWanted.Size = New System.Drawing.Size(277, 18)
        Me.optPlacementCurrentWanted.TabIndex = 25
        Me.optPlacementCurrentWanted.TabStop = True
        Me.optPlacementCurrentWanted.Text = "Always insert this text at the current cursor position"
        Me.optPlacementCurrentWanted.UseVisualStyleBackColor = True
        '
        'optPlacementSubjectWanted
        '
        Me.optPlacementSubjectWanted.AutoSize = True
        Me.optPlacementSubjectWanted.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optPlacementSubjectWanted.Location = New System.Drawing.Point(16, 15)
        Me.optPlacementSubjectWanted.Name = "optPlacementSubjectWanted"
        Me.optPlacementSubjectWanted.Size = New System.Drawing.Size(211, 18)
        Me.optPlacementSubjectWanted.TabIndex = 24
        Me.optPlacementSubjectWanted.TabStop = True
        Me.optPlacementSubjectWanted.Text = "Always insert this text into the Subject"
        Me.optPlacementSubjectWanted.UseVisualStyleBackColor = True
        '
        'chkSendEmailWanted
        '
        Me.chkSendEmailWanted.AutoSize = True
        Me.chkSendEmailWanted.Location = New System.Drawing.Point(12, 536)
        Me.chkSendEmailWanted.Name = "chkSendEmailWanted"
        Me.chkSendEmailWanted.Size = New System.Drawing.Size(204, 18)
        Me.chkSendEmailWanted.TabIndex = 28
        Me.chkSendEmailWanted.Text = "Send Email after Quick Text insertion."
        Me.ToolTip1.SetToolTip(Me.chkSendEmailWanted, "Send Email after Quick Text insertion..")
        Me.chkSendEmailWanted.UseVisualStyleBackColor = True
        '
        'chkPromptBeforeSend
        '
        Me.chkPromptBeforeSend.AutoSize = True
        Me.chkPromptBeforeSend.Location = New System.Drawing.Point(21, 557)
        Me.chkPromptBeforeSend.Name = "chkPromptBeforeSend"
        Me.chkPromptBeforeSend.Size = New System.Drawing.Size(156, 18)
        Me.chkPromptBeforeSend.TabIndex = 30
        Me.chkPromptBeforeSend.Text = "Prompt before email is sent"
        Me.ToolTip1.SetToolTip(Me.chkPromptBeforeSend, "Dialog prompt before email is sent")
        Me.chkPromptBeforeSend.UseVisualStyleBackColor = True
        '
        'BtnRenameAdd
        '
        Me.BtnRenameAdd.Image = CType(resources.GetObject("BtnRenameAdd.Image"), System.Drawing.Image)
        Me.BtnRenameAdd.Location = New System.Drawing.Point(461, 16)
        Me.BtnRenameAdd.Name = "BtnRenameAdd"
        Me.BtnRenameAdd.Size = New System.Drawing.Size(23, 23)
        Me.BtnRenameAdd.TabIndex = 26
        Me.ToolTip1.SetToolTip(Me.BtnRenameAdd, "Adds selected keywords to text template")
        Me.BtnRenameAdd.UseVisualStyleBackColor = True
        '
        'cboKeyword
        '
        Me.cboKeyword.AllowSpinLoop = False
        Me.cboKeyword.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.cboKeyword.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.cboKeyword.DropDownStyle = C1.Win.C1Input.DropDownStyle.DropDownList
        Me.cboKeyword.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboKeyword.GapHeight = 0
        Me.cboKeyword.ImagePadding = New System.Windows.Forms.Padding(0)
        Me.cboKeyword.ImageTransparentColor = System.Drawing.Color.Empty
        Me.cboKeyword.InitialSelectedIndex = 0
        Me.cboKeyword.ItemsDisplayMember = ""
        Me.cboKeyword.ItemsValueMember = ""
        Me.cboKeyword.Location = New System.Drawing.Point(9, 19)
        Me.cboKeyword.Name = "cboKeyword"
        Me.cboKeyword.Size = New System.Drawing.Size(441, 18)
        Me.cboKeyword.TabIndex = 25
        Me.cboKeyword.Tag = Nothing
        Me.cboKeyword.TextDetached = True
        Me.ToolTip1.SetToolTip(Me.cboKeyword, resources.GetString("cboKeyword.ToolTip"))
        '
        'ChkAdoptFont
        '
        Me.ChkAdoptFont.AutoSize = True
        Me.ChkAdoptFont.Location = New System.Drawing.Point(342, 349)
        Me.ChkAdoptFont.Name = "ChkAdoptFont"
        Me.ChkAdoptFont.Size = New System.Drawing.Size(240, 18)
        Me.ChkAdoptFont.TabIndex = 36
        Me.ChkAdoptFont.Text = "Adopt the current email font for inserted text"
        Me.ToolTip1.SetToolTip(Me.ChkAdoptFont, "Clear formatting, causing the inserted text to adopt the current font")
        Me.ChkAdoptFont.UseVisualStyleBackColor = True
        '
        'cboTimeFormat
        '
        Me.cboTimeFormat.AllowSpinLoop = False
        Me.cboTimeFormat.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.cboTimeFormat.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.cboTimeFormat.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboTimeFormat.GapHeight = 0
        Me.cboTimeFormat.ImagePadding = New System.Windows.Forms.Padding(0)
        Me.cboTimeFormat.ImageTransparentColor = System.Drawing.Color.Empty
        Me.cboTimeFormat.InitialSelectedIndex = 0
        Me.cboTimeFormat.ItemsDisplayMember = ""
        Me.cboTimeFormat.ItemsValueMember = ""
        Me.cboTimeFormat.Location = New System.Drawing.Point(258, 17)
        Me.cboTimeFormat.Name = "cboTimeFormat"
        Me.cboTimeFormat.Size = New System.Drawing.Size(96, 18)
        Me.cboTimeFormat.TabIndex = 27
        Me.cboTimeFormat.Tag = Nothing
        Me.cboTimeFormat.TextDetached = True
        Me.ToolTip1.SetToolTip(Me.cboTimeFormat, resources.GetString("cboTimeFormat.ToolTip"))
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.BtnRenameAdd)
        Me.GroupBox1.Controls.Add(Me.cboKeyword)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 292)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(514, 49)
        Me.GroupBox1.TabIndex = 34
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Keywords"
        Me.ToolTip1.SetToolTip(Me.GroupBox1, resources.GetString("GroupBox1.ToolTip"))
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(17, 349)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(36, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Title:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(18, 378)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(95, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Hotkey Setting:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblHotkey
        '
        Me.lblHotkey.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.lblHotkey.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblHotkey.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblHotkey.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHotkey.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblHotkey.Location = New System.Drawing.Point(121, 376)
        Me.lblHotkey.Name = "lblHotkey"
        Me.lblHotkey.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblHotkey.Size = New System.Drawing.Size(96, 18)
        Me.lblHotkey.TabIndex = 3
        Me.lblHotkey.Text = " Ctrl+Shft+Alt+F7"
        Me.lblHotkey.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'cmdChooseHotkeys
        '
        Me.cmdChooseHotkeys.AutoSize = True
        Me.cmdChooseHotkeys.Location = New System.Drawing.Point(223, 371)
        Me.cmdChooseHotkeys.Name = "cmdChooseHotkeys"
        Me.cmdChooseHotkeys.Size = New System.Drawing.Size(125, 26)
        Me.cmdChooseHotkeys.TabIndex = 11
        Me.cmdChooseHotkeys.Text = "Choose Hotkey..."
        Me.cmdChooseHotkeys.UseVisualStyleBackColor = True
        Me.cmdChooseHotkeys.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'cmdCancel
        '
        Me.cmdCancel.AutoSize = True
        Me.cmdCancel.Location = New System.Drawing.Point(509, 547)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(94, 26)
        Me.cmdCancel.TabIndex = 12
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        Me.cmdCancel.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'cmdOK
        '
        Me.cmdOK.AutoSize = True
        Me.cmdOK.Enabled = False
        Me.cmdOK.Location = New System.Drawing.Point(385, 547)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(94, 26)
        Me.cmdOK.TabIndex = 13
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        Me.cmdOK.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'txtTitle
        '
        Me.txtTitle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtTitle.Location = New System.Drawing.Point(58, 347)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(247, 18)
        Me.txtTitle.TabIndex = 14
        Me.txtTitle.Tag = Nothing
        Me.txtTitle.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        Me.txtTitle.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'C1SizerLight1
        '
        Me.C1SizerLight1.Enabled = False
        Me.C1SizerLight1.ResizeFonts = False
        '
        'frmDateTimeFormat
        '
        Me.frmDateTimeFormat.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.frmDateTimeFormat.Controls.Add(Me.cboTimeFormat)
        Me.frmDateTimeFormat.Controls.Add(Me.cboDateFormat)
        Me.frmDateTimeFormat.Controls.Add(Me.LabelYear)
        Me.frmDateTimeFormat.Controls.Add(Me.NumYear)
        Me.frmDateTimeFormat.Controls.Add(Me.LabelDay)
        Me.frmDateTimeFormat.Controls.Add(Me.NumDay)
        Me.frmDateTimeFormat.Controls.Add(Me.LabelMonth)
        Me.frmDateTimeFormat.Controls.Add(Me.NumMonth)
        Me.frmDateTimeFormat.Controls.Add(Me.lblTimeFormat)
        Me.frmDateTimeFormat.Controls.Add(Me.lblDateFormat)
        Me.frmDateTimeFormat.Location = New System.Drawing.Point(329, 403)
        Me.frmDateTimeFormat.Name = "frmDateTimeFormat"
        Me.frmDateTimeFormat.Size = New System.Drawing.Size(360, 78)
        Me.frmDateTimeFormat.TabIndex = 32
        Me.frmDateTimeFormat.TabStop = False
        Me.frmDateTimeFormat.Text = "Date and Time Formats"
        '
        'LabelYear
        '
        Me.LabelYear.AutoSize = True
        Me.LabelYear.Location = New System.Drawing.Point(224, 54)
        Me.LabelYear.Name = "LabelYear"
        Me.LabelYear.Size = New System.Drawing.Size(46, 14)
        Me.LabelYear.TabIndex = 9
        Me.LabelYear.Text = "Year + -"
        '
        'NumYear
        '
        Me.NumYear.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.NumYear.Location = New System.Drawing.Point(276, 52)
        Me.NumYear.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.NumYear.Minimum = New Decimal(New Integer() {999, 0, 0, -2147483648})
        Me.NumYear.Name = "NumYear"
        Me.NumYear.Size = New System.Drawing.Size(43, 20)
        Me.NumYear.TabIndex = 8
        '
        'LabelDay
        '
        Me.LabelDay.AutoSize = True
        Me.LabelDay.Location = New System.Drawing.Point(122, 54)
        Me.LabelDay.Name = "LabelDay"
        Me.LabelDay.Size = New System.Drawing.Size(42, 14)
        Me.LabelDay.TabIndex = 7
        Me.LabelDay.Text = "Day + -"
        '
        'NumDay
        '
        Me.NumDay.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.NumDay.Location = New System.Drawing.Point(167, 52)
        Me.NumDay.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.NumDay.Minimum = New Decimal(New Integer() {999, 0, 0, -2147483648})
        Me.NumDay.Name = "NumDay"
        Me.NumDay.Size = New System.Drawing.Size(43, 20)
        Me.NumDay.TabIndex = 6
        '
        'LabelMonth
        '
        Me.LabelMonth.AutoSize = True
        Me.LabelMonth.Location = New System.Drawing.Point(12, 54)
        Me.LabelMonth.Name = "LabelMonth"
        Me.LabelMonth.Size = New System.Drawing.Size(52, 14)
        Me.LabelMonth.TabIndex = 5
        Me.LabelMonth.Text = "Month + -"
        '
        'NumMonth
        '
        Me.NumMonth.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.NumMonth.Location = New System.Drawing.Point(67, 52)
        Me.NumMonth.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.NumMonth.Minimum = New Decimal(New Integer() {999, 0, 0, -2147483648})
        Me.NumMonth.Name = "NumMonth"
        Me.NumMonth.Size = New System.Drawing.Size(43, 20)
        Me.NumMonth.TabIndex = 4
        '
        'lblTimeFormat
        '
        Me.lblTimeFormat.AutoSize = True
        Me.lblTimeFormat.ForeColor = System.Drawing.SystemColors.Desktop
        Me.lblTimeFormat.Location = New System.Drawing.Point(188, 20)
        Me.lblTimeFormat.Name = "lblTimeFormat"
        Me.lblTimeFormat.Size = New System.Drawing.Size(68, 14)
        Me.lblTimeFormat.TabIndex = 2
        Me.lblTimeFormat.Text = "Time Format:"
        '
        'lblDateFormat
        '
        Me.lblDateFormat.AutoSize = True
        Me.lblDateFormat.ForeColor = System.Drawing.SystemColors.Desktop
        Me.lblDateFormat.Location = New System.Drawing.Point(10, 20)
        Me.lblDateFormat.Name = "lblDateFormat"
        Me.lblDateFormat.Size = New System.Drawing.Size(68, 14)
        Me.lblDateFormat.TabIndex = 0
        Me.lblDateFormat.Text = "Date Format:"
        '
        'RichTextBoxEx1
        '
        Me.RichTextBoxEx1.AllowDefaultInsertText = True
        Me.RichTextBoxEx1.AllowDefaultSmartText = True
        Me.RichTextBoxEx1.AllowHyphenation = False
        Me.RichTextBoxEx1.AllowLists = True
        Me.RichTextBoxEx1.AllowPictures = True
        Me.RichTextBoxEx1.AllowSpellCheck = True
        Me.RichTextBoxEx1.AllowSymbols = True
        Me.RichTextBoxEx1.AllowTabs = True
        Me.RichTextBoxEx1.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange
        Me.RichTextBoxEx1.CustomContextMenuArray = New System.Windows.Forms.ToolStripItem(-1) {}
        Me.RichTextBoxEx1.CustomToolstripArray = New System.Windows.Forms.ToolStripItem(-1) {}
        Me.RichTextBoxEx1.Dock = System.Windows.Forms.DockStyle.Top
        Me.RichTextBoxEx1.DoCustomLinks = False
        Me.RichTextBoxEx1.FilePath = ""
        Me.RichTextBoxEx1.Font = New System.Drawing.Font("Calibri", 11.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RichTextBoxEx1.IsSpellCheckContinuous = True
        Me.RichTextBoxEx1.IsTextChanged = True
        Me.RichTextBoxEx1.KeepHypertextOnRemove = False
        Me.RichTextBoxEx1.Location = New System.Drawing.Point(0, 0)
        Me.RichTextBoxEx1.MaintainSelection = False
        Me.RichTextBoxEx1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.RichTextBoxEx1.Name = "RichTextBoxEx1"
        Me.RichTextBoxEx1.RightMargin = 739
        Me.RichTextBoxEx1.Rtf = "{\rtf1\ansi\ansicpg1252\deff0\nouicompat\deflang1033{\fonttbl{\f0\fnil\fcharset0 " & _
            "Arial;}}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "{\*\generator Riched20 10.0.18362}\viewkind4\uc1 " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "\pard\fs20\par" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "}" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.RichTextBoxEx1.SelectionFont = New System.Drawing.Font("Calibri", 11.0!)
        Me.RichTextBoxEx1.SelectionLength = 0
        Me.RichTextBoxEx1.SelectionStart = 0
        Me.RichTextBoxEx1.SetColorWithFont = True
        Me.RichTextBoxEx1.ShowRuler = True
        Me.RichTextBoxEx1.ShowToolStrip = True
        Me.RichTextBoxEx1.Size = New System.Drawing.Size(695, 286)
        Me.RichTextBoxEx1.SkipLinksOnReplace = True
        SpellCheckSettings1.AllowF7 = False
        SpellCheckSettings1.IgnoreWordsInUpperCase = False
        Me.RichTextBoxEx1.SpellCheckSettings = SpellCheckSettings1
        Me.RichTextBoxEx1.TabIndex = 35
        Me.RichTextBoxEx1.UnitsForRuler = RichTextBoxEx.TextRuler.UnitType.Centimeters
        '
        'cboDateFormat
        '
        Me.cboDateFormat.AllowSpinLoop = False
        Me.cboDateFormat.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.cboDateFormat.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.cboDateFormat.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboDateFormat.GapHeight = 0
        Me.cboDateFormat.ImagePadding = New System.Windows.Forms.Padding(0)
        Me.cboDateFormat.ImageTransparentColor = System.Drawing.Color.Empty
        Me.cboDateFormat.InitialSelectedIndex = 0
        Me.cboDateFormat.ItemsDisplayMember = ""
        Me.cboDateFormat.ItemsValueMember = ""
        Me.cboDateFormat.Location = New System.Drawing.Point(79, 17)
        Me.cboDateFormat.Name = "cboDateFormat"
        Me.cboDateFormat.Size = New System.Drawing.Size(105, 18)
        Me.cboDateFormat.TabIndex = 26
        Me.cboDateFormat.Tag = Nothing
        Me.cboDateFormat.TextDetached = True
        '
        'frmManageHotkeys
        '
        Me.C1SizerLight1.SetAutoResize(Me, False)
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(695, 598)
        Me.Controls.Add(Me.ChkAdoptFont)
        Me.Controls.Add(Me.RichTextBoxEx1)
        Me.Controls.Add(Me.frmDateTimeFormat)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.chkPromptBeforeSend)
        Me.Controls.Add(Me.chkSendEmailWanted)
        Me.Controls.Add(Me.grpWhereToInsert)
        Me.Controls.Add(Me.chkToolbarButtonWanted)
        Me.Controls.Add(Me.txtTitle)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdChooseHotkeys)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lblHotkey)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(370, 386)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmManageHotkeys"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Configure a Hotkey"
        Me.grpWhereToInsert.ResumeLayout(False)
        Me.grpWhereToInsert.PerformLayout()
        CType(Me.cboKeyword, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboTimeFormat, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.cmdChooseHotkeys, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdCancel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdOK, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTitle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C1SizerLight1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frmDateTimeFormat.ResumeLayout(False)
        Me.frmDateTimeFormat.PerformLayout()
        CType(Me.NumYear, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumDay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumMonth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboDateFormat, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdChooseHotkeys As C1.Win.C1Input.C1Button
    Friend WithEvents cmdCancel As C1.Win.C1Input.C1Button
    Friend WithEvents cmdOK As C1.Win.C1Input.C1Button
	Friend WithEvents txtTitle As C1.Win.C1Input.C1TextBox
    Friend WithEvents chkToolbarButtonWanted As System.Windows.Forms.CheckBox
    Friend WithEvents grpWhereToInsert As System.Windows.Forms.GroupBox
    Friend WithEvents optPlacementBottomWanted As System.Windows.Forms.RadioButton
    Friend WithEvents optPlacementTopWanted As System.Windows.Forms.RadioButton
    Friend WithEvents optPlacementCurrentWanted As System.Windows.Forms.RadioButton
    Friend WithEvents optPlacementSubjectWanted As System.Windows.Forms.RadioButton
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents C1SizerLight1 As C1.Win.C1Sizer.C1SizerLight
    Private WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents chkSendEmailWanted As System.Windows.Forms.CheckBox
    Friend WithEvents chkPromptBeforeSend As System.Windows.Forms.CheckBox
    Friend WithEvents frmDateTimeFormat As System.Windows.Forms.GroupBox
    Friend WithEvents lblTimeFormat As System.Windows.Forms.Label
    Friend WithEvents lblDateFormat As System.Windows.Forms.Label
    Friend WithEvents LabelYear As System.Windows.Forms.Label
    Friend WithEvents NumYear As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelDay As System.Windows.Forms.Label
    Friend WithEvents NumDay As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelMonth As System.Windows.Forms.Label
    Friend WithEvents NumMonth As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents BtnRenameAdd As System.Windows.Forms.Button
    Friend WithEvents cboKeyword As C1.Win.C1Input.C1ComboBox
    Friend WithEvents RichTextBoxEx1 As RichTextBoxEx.RichTextBoxEx
    Friend WithEvents ChkAdoptFont As System.Windows.Forms.CheckBox
    Friend WithEvents cboTimeFormat As C1.Win.C1Input.C1ComboBox
    Friend WithEvents cboDateFormat As C1.Win.C1Input.C1ComboBox
#End Region
End Class
