<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UC1
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Mono: a disposed BindingSource stays on the name table's shared view, so a change there
            ' stops at this closed page's grid before it reaches the next page's, and the new item the
            ' grid keeps would show on the next page as a blank row above the new row.
            If disposing AndAlso Type.GetType("Mono.Runtime") IsNot Nothing Then
                Me.BindingSource1.RaiseListChangedEvents = False
                For Each name As DataRowView In Me.BindingSource1
                    If name.IsNew Then name.CancelEdit()
                Next
            End If
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UC1))
        Me.colId = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colKey = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTitle = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colText = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.tabControl1 = New C1.Win.C1Command.C1DockingTab()
        Me.TabPageSetting = New C1.Win.C1Command.C1DockingTabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ChkEnableAutoNameList = New System.Windows.Forms.CheckBox()
        Me.cmdEditSalutation = New C1.Win.C1Input.C1Button()
        Me.ChkEnableAutoSalutationOnReply = New System.Windows.Forms.CheckBox()
        Me.ChkEnablePromptForName = New System.Windows.Forms.CheckBox()
        Me.grpRules = New System.Windows.Forms.GroupBox()
        Me.cmdShowRules = New C1.Win.C1Input.C1Button()
        Me.frmInvokingTheEditor = New System.Windows.Forms.GroupBox()
        Me.cmdChooseHotkeys = New C1.Win.C1Input.C1Button()
        Me.txtHotKey = New System.Windows.Forms.TextBox()
        Me.chkEnableHotkey = New System.Windows.Forms.CheckBox()
        Me.TabPageNameList = New C1.Win.C1Command.C1DockingTabPage()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.BindingNavigator = New System.Windows.Forms.BindingNavigator(Me.components)
        Me.BindingSource1 = New System.Windows.Forms.BindingSource(Me.components)
        Me.BindingNavigatorCountItem = New System.Windows.Forms.ToolStripLabel()
        Me.BindingNavigatorMoveFirstItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMovePreviousItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.BindingNavigatorPositionItem = New System.Windows.Forms.ToolStripTextBox()
        Me.BindingNavigatorSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.BindingNavigatorMoveNextItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMoveLastItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.BindingNavigatorDeleteItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorSaveItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorImportEmailContacts = New System.Windows.Forms.ToolStripButton()
        Me.DataGridNames = New System.Windows.Forms.DataGridView()
        Me.TabPageBackupRestore = New C1.Win.C1Command.C1DockingTabPage()
        Me.frameBackupAndRestore = New System.Windows.Forms.GroupBox()
        Me.cmdRestore = New C1.Win.C1Input.C1Button()
        Me.cmdBackup = New C1.Win.C1Input.C1Button()
        Me.txtRestore = New System.Windows.Forms.TextBox()
        Me.txtBackup = New System.Windows.Forms.TextBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblRulesInstructions = New C1.Win.C1SuperTooltip.C1SuperLabel()
        CType(Me.tabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabControl1.SuspendLayout()
        Me.TabPageSetting.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.cmdEditSalutation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpRules.SuspendLayout()
        CType(Me.cmdShowRules, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.frmInvokingTheEditor.SuspendLayout()
        CType(Me.cmdChooseHotkeys, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageNameList.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.BindingNavigator, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BindingNavigator.SuspendLayout()
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridNames, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageBackupRestore.SuspendLayout()
        Me.frameBackupAndRestore.SuspendLayout()
        CType(Me.cmdRestore, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdBackup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'colId
        '
        Me.colId.Name = "colId"
        '
        'colKey
        '
        Me.colKey.Name = "colKey"
        '
        'colTitle
        '
        Me.colTitle.Name = "colTitle"
        '
        'colText
        '
        Me.colText.Name = "colText"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'tabControl1
        '
        Me.tabControl1.Controls.Add(Me.TabPageSetting)
        Me.tabControl1.Controls.Add(Me.TabPageNameList)
        Me.tabControl1.Controls.Add(Me.TabPageBackupRestore)
        Me.tabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabControl1.Location = New System.Drawing.Point(0, 0)
        Me.tabControl1.Name = "tabControl1"
        Me.tabControl1.SelectedIndex = 2
        Me.tabControl1.Size = New System.Drawing.Size(480, 400)
        Me.tabControl1.TabIndex = 3
        Me.tabControl1.TabsSpacing = 5
        Me.tabControl1.TabStyle = C1.Win.C1Command.TabStyleEnum.Office2007
        Me.tabControl1.TabTextAlignment = System.Drawing.StringAlignment.Near
        Me.tabControl1.VisualStyle = C1.Win.C1Command.VisualStyle.Office2010Blue
        Me.tabControl1.VisualStyleBase = C1.Win.C1Command.VisualStyle.Office2010Blue
        '
        'TabPageSetting
        '
        Me.TabPageSetting.Controls.Add(Me.GroupBox2)
        Me.TabPageSetting.Controls.Add(Me.grpRules)
        Me.TabPageSetting.Controls.Add(Me.frmInvokingTheEditor)
        Me.TabPageSetting.Location = New System.Drawing.Point(1, 24)
        Me.TabPageSetting.Name = "TabPageSetting"
        Me.TabPageSetting.Size = New System.Drawing.Size(478, 375)
        Me.TabPageSetting.TabIndex = 1
        Me.TabPageSetting.Text = "Settings"
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.GroupBox2.Controls.Add(Me.ChkEnableAutoNameList)
        Me.GroupBox2.Controls.Add(Me.cmdEditSalutation)
        Me.GroupBox2.Controls.Add(Me.ChkEnableAutoSalutationOnReply)
        Me.GroupBox2.Controls.Add(Me.ChkEnablePromptForName)
        Me.GroupBox2.Location = New System.Drawing.Point(14, 173)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(450, 102)
        Me.GroupBox2.TabIndex = 15
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Settings"
        '
        'ChkEnableAutoNameList
        '
        Me.ChkEnableAutoNameList.AutoSize = True
        Me.ChkEnableAutoNameList.Checked = True
        Me.ChkEnableAutoNameList.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkEnableAutoNameList.ForeColor = System.Drawing.SystemColors.Desktop
        Me.ChkEnableAutoNameList.Location = New System.Drawing.Point(10, 65)
        Me.ChkEnableAutoNameList.Name = "ChkEnableAutoNameList"
        Me.ChkEnableAutoNameList.Size = New System.Drawing.Size(371, 17)
        Me.ChkEnableAutoNameList.TabIndex = 7
        Me.ChkEnableAutoNameList.Text = "Auto save to name list. Will prompt for name if first or last name are empty."
        Me.ToolTip1.SetToolTip(Me.ChkEnableAutoNameList, "When using name keywords in email." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Auto fill in name list and will " & _
                "prompt if first or last name are empty.")
        Me.ChkEnableAutoNameList.UseVisualStyleBackColor = True
        '
        'cmdEditSalutation
        '
        Me.cmdEditSalutation.Location = New System.Drawing.Point(267, 14)
        Me.cmdEditSalutation.Name = "cmdEditSalutation"
        Me.cmdEditSalutation.Size = New System.Drawing.Size(114, 22)
        Me.cmdEditSalutation.TabIndex = 6
        Me.cmdEditSalutation.Text = "Edit Salutation..."
        Me.ToolTip1.SetToolTip(Me.cmdEditSalutation, "Edit Hotkey")
        Me.cmdEditSalutation.UseVisualStyleBackColor = True
        '
        'ChkEnableAutoSalutationOnReply
        '
        Me.ChkEnableAutoSalutationOnReply.AutoSize = True
        Me.ChkEnableAutoSalutationOnReply.ForeColor = System.Drawing.SystemColors.Desktop
        Me.ChkEnableAutoSalutationOnReply.Location = New System.Drawing.Point(10, 19)
        Me.ChkEnableAutoSalutationOnReply.Name = "ChkEnableAutoSalutationOnReply"
        Me.ChkEnableAutoSalutationOnReply.Size = New System.Drawing.Size(249, 17)
        Me.ChkEnableAutoSalutationOnReply.TabIndex = 2
        Me.ChkEnableAutoSalutationOnReply.Text = "When replying, automatically insert a salutation "
        Me.ToolTip1.SetToolTip(Me.ChkEnableAutoSalutationOnReply, "Insert salutation text on replying to an email.")
        Me.ChkEnableAutoSalutationOnReply.UseVisualStyleBackColor = True
        '
        'ChkEnablePromptForName
        '
        Me.ChkEnablePromptForName.AutoSize = True
        Me.ChkEnablePromptForName.ForeColor = System.Drawing.SystemColors.Desktop
        Me.ChkEnablePromptForName.Location = New System.Drawing.Point(10, 42)
        Me.ChkEnablePromptForName.Name = "ChkEnablePromptForName"
        Me.ChkEnablePromptForName.Size = New System.Drawing.Size(294, 17)
        Me.ChkEnablePromptForName.TabIndex = 1
        Me.ChkEnablePromptForName.Text = "Prompt for name if email address is not found in name list."
        Me.ToolTip1.SetToolTip(Me.ChkEnablePromptForName, "When using name keywords or sending email. You will be " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "prompted for name if email addres" & _
                "s is not in the name list.")
        Me.ChkEnablePromptForName.UseVisualStyleBackColor = True
        '
        'grpRules
        '
        Me.grpRules.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.grpRules.Controls.Add(Me.lblRulesInstructions)
        Me.grpRules.Controls.Add(Me.cmdShowRules)
        Me.grpRules.Location = New System.Drawing.Point(14, 20)
        Me.grpRules.Name = "grpRules"
        Me.grpRules.Size = New System.Drawing.Size(450, 64)
        Me.grpRules.TabIndex = 14
        Me.grpRules.TabStop = False
        Me.grpRules.Text = "Rules"
        Me.ToolTip1.SetToolTip(Me.grpRules, "Use this area to manage Quick Text Hotkeys rules")
        '
        'cmdShowRules
        '
        Me.cmdShowRules.Location = New System.Drawing.Point(243, 27)
        Me.cmdShowRules.Name = "cmdShowRules"
        Me.cmdShowRules.Size = New System.Drawing.Size(173, 26)
        Me.cmdShowRules.TabIndex = 8
        Me.cmdShowRules.Text = "Show &Rules..."
        Me.ToolTip1.SetToolTip(Me.cmdShowRules, "Show Rules Management Grid")
        Me.cmdShowRules.UseVisualStyleBackColor = True
        Me.cmdShowRules.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'frmInvokingTheEditor
        '
        Me.frmInvokingTheEditor.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.frmInvokingTheEditor.Controls.Add(Me.cmdChooseHotkeys)
        Me.frmInvokingTheEditor.Controls.Add(Me.txtHotKey)
        Me.frmInvokingTheEditor.Controls.Add(Me.chkEnableHotkey)
        Me.frmInvokingTheEditor.Location = New System.Drawing.Point(14, 99)
        Me.frmInvokingTheEditor.Name = "frmInvokingTheEditor"
        Me.frmInvokingTheEditor.Size = New System.Drawing.Size(450, 57)
        Me.frmInvokingTheEditor.TabIndex = 3
        Me.frmInvokingTheEditor.TabStop = False
        Me.frmInvokingTheEditor.Text = "Invoking the Rules Editor"
        '
        'cmdChooseHotkeys
        '
        Me.cmdChooseHotkeys.Location = New System.Drawing.Point(267, 17)
        Me.cmdChooseHotkeys.Name = "cmdChooseHotkeys"
        Me.cmdChooseHotkeys.Size = New System.Drawing.Size(114, 22)
        Me.cmdChooseHotkeys.TabIndex = 5
        Me.cmdChooseHotkeys.Text = "Choose Hotkey..."
        Me.ToolTip1.SetToolTip(Me.cmdChooseHotkeys, "Edit Hotkey")
        Me.cmdChooseHotkeys.UseVisualStyleBackColor = True
        '
        'txtHotKey
        '
        Me.txtHotKey.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.txtHotKey.Location = New System.Drawing.Point(115, 19)
        Me.txtHotKey.Name = "txtHotKey"
        Me.txtHotKey.ReadOnly = True
        Me.txtHotKey.Size = New System.Drawing.Size(103, 20)
        Me.txtHotKey.TabIndex = 4
        Me.txtHotKey.Text = "Alt+Shift+Ctrl+F12"
        Me.ToolTip1.SetToolTip(Me.txtHotKey, "Hotkey for Rules Editor")
        '
        'chkEnableHotkey
        '
        Me.chkEnableHotkey.AutoSize = True
        Me.chkEnableHotkey.ForeColor = System.Drawing.SystemColors.Desktop
        Me.chkEnableHotkey.Location = New System.Drawing.Point(10, 22)
        Me.chkEnableHotkey.Name = "chkEnableHotkey"
        Me.chkEnableHotkey.Size = New System.Drawing.Size(99, 17)
        Me.chkEnableHotkey.TabIndex = 0
        Me.chkEnableHotkey.Text = "Enable Hotkey:"
        Me.ToolTip1.SetToolTip(Me.chkEnableHotkey, "Enable Hotkey for Rules Editor")
        Me.chkEnableHotkey.UseVisualStyleBackColor = True
        '
        'TabPageNameList
        '
        Me.TabPageNameList.Controls.Add(Me.SplitContainer1)
        Me.TabPageNameList.Location = New System.Drawing.Point(1, 24)
        Me.TabPageNameList.Name = "TabPageNameList"
        Me.TabPageNameList.Size = New System.Drawing.Size(478, 375)
        Me.TabPageNameList.TabIndex = 2
        Me.TabPageNameList.Text = "Name List"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.BindingNavigator)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.DataGridNames)
        Me.SplitContainer1.Size = New System.Drawing.Size(478, 375)
        Me.SplitContainer1.SplitterDistance = 29
        Me.SplitContainer1.TabIndex = 16
        '
        'BindingNavigator
        '
        Me.BindingNavigator.AddNewItem = Nothing
        Me.BindingNavigator.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.BindingNavigator.BindingSource = Me.BindingSource1
        Me.BindingNavigator.CountItem = Me.BindingNavigatorCountItem
        Me.BindingNavigator.DeleteItem = Nothing
        Me.BindingNavigator.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BindingNavigator.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BindingNavigatorMoveFirstItem, Me.BindingNavigatorMovePreviousItem, Me.BindingNavigatorSeparator, Me.BindingNavigatorPositionItem, Me.BindingNavigatorCountItem, Me.BindingNavigatorSeparator1, Me.BindingNavigatorMoveNextItem, Me.BindingNavigatorMoveLastItem, Me.BindingNavigatorSeparator2, Me.BindingNavigatorDeleteItem, Me.BindingNavigatorSaveItem, Me.BindingNavigatorImportEmailContacts})
        Me.BindingNavigator.Location = New System.Drawing.Point(0, 0)
        Me.BindingNavigator.MoveFirstItem = Me.BindingNavigatorMoveFirstItem
        Me.BindingNavigator.MoveLastItem = Me.BindingNavigatorMoveLastItem
        Me.BindingNavigator.MoveNextItem = Me.BindingNavigatorMoveNextItem
        Me.BindingNavigator.MovePreviousItem = Me.BindingNavigatorMovePreviousItem
        Me.BindingNavigator.Name = "BindingNavigator"
        Me.BindingNavigator.PositionItem = Me.BindingNavigatorPositionItem
        Me.BindingNavigator.Size = New System.Drawing.Size(478, 29)
        Me.BindingNavigator.TabIndex = 42
        Me.BindingNavigator.Text = "BindingNavigator1"
        '
        'BindingNavigatorCountItem
        '
        Me.BindingNavigatorCountItem.Name = "BindingNavigatorCountItem"
        Me.BindingNavigatorCountItem.Size = New System.Drawing.Size(35, 26)
        Me.BindingNavigatorCountItem.Text = "of {0}"
        Me.BindingNavigatorCountItem.ToolTipText = "Total number of items"
        '
        'BindingNavigatorMoveFirstItem
        '
        Me.BindingNavigatorMoveFirstItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMoveFirstItem.Image = CType(resources.GetObject("BindingNavigatorMoveFirstItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorMoveFirstItem.Name = "BindingNavigatorMoveFirstItem"
        Me.BindingNavigatorMoveFirstItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorMoveFirstItem.Size = New System.Drawing.Size(23, 26)
        Me.BindingNavigatorMoveFirstItem.Text = "Move first"
        '
        'BindingNavigatorMovePreviousItem
        '
        Me.BindingNavigatorMovePreviousItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMovePreviousItem.Image = CType(resources.GetObject("BindingNavigatorMovePreviousItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorMovePreviousItem.Name = "BindingNavigatorMovePreviousItem"
        Me.BindingNavigatorMovePreviousItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorMovePreviousItem.Size = New System.Drawing.Size(23, 26)
        Me.BindingNavigatorMovePreviousItem.Text = "Move previous"
        '
        'BindingNavigatorSeparator
        '
        Me.BindingNavigatorSeparator.Name = "BindingNavigatorSeparator"
        Me.BindingNavigatorSeparator.Size = New System.Drawing.Size(6, 29)
        '
        'BindingNavigatorPositionItem
        '
        Me.BindingNavigatorPositionItem.AccessibleName = "Position"
        Me.BindingNavigatorPositionItem.AutoSize = False
        Me.BindingNavigatorPositionItem.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.BindingNavigatorPositionItem.Name = "BindingNavigatorPositionItem"
        Me.BindingNavigatorPositionItem.Size = New System.Drawing.Size(50, 23)
        Me.BindingNavigatorPositionItem.Text = "0"
        Me.BindingNavigatorPositionItem.ToolTipText = "Current position"
        '
        'BindingNavigatorSeparator1
        '
        Me.BindingNavigatorSeparator1.Name = "BindingNavigatorSeparator1"
        Me.BindingNavigatorSeparator1.Size = New System.Drawing.Size(6, 29)
        '
        'BindingNavigatorMoveNextItem
        '
        Me.BindingNavigatorMoveNextItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMoveNextItem.Image = CType(resources.GetObject("BindingNavigatorMoveNextItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorMoveNextItem.Name = "BindingNavigatorMoveNextItem"
        Me.BindingNavigatorMoveNextItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorMoveNextItem.Size = New System.Drawing.Size(23, 26)
        Me.BindingNavigatorMoveNextItem.Text = "Move next"
        '
        'BindingNavigatorMoveLastItem
        '
        Me.BindingNavigatorMoveLastItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMoveLastItem.Image = CType(resources.GetObject("BindingNavigatorMoveLastItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorMoveLastItem.Name = "BindingNavigatorMoveLastItem"
        Me.BindingNavigatorMoveLastItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorMoveLastItem.Size = New System.Drawing.Size(23, 26)
        Me.BindingNavigatorMoveLastItem.Text = "Move last"
        '
        'BindingNavigatorSeparator2
        '
        Me.BindingNavigatorSeparator2.Name = "BindingNavigatorSeparator2"
        Me.BindingNavigatorSeparator2.Size = New System.Drawing.Size(6, 29)
        '
        'BindingNavigatorDeleteItem
        '
        Me.BindingNavigatorDeleteItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorDeleteItem.Image = CType(resources.GetObject("BindingNavigatorDeleteItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorDeleteItem.Name = "BindingNavigatorDeleteItem"
        Me.BindingNavigatorDeleteItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorDeleteItem.Size = New System.Drawing.Size(23, 26)
        Me.BindingNavigatorDeleteItem.Text = "Delete"
        Me.BindingNavigatorDeleteItem.ToolTipText = "Delete selected name from grid"
        '
        'BindingNavigatorSaveItem
        '
        Me.BindingNavigatorSaveItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorSaveItem.Image = CType(resources.GetObject("BindingNavigatorSaveItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorSaveItem.Name = "BindingNavigatorSaveItem"
        Me.BindingNavigatorSaveItem.Size = New System.Drawing.Size(23, 26)
        Me.BindingNavigatorSaveItem.Text = "Save Name List data"
        Me.BindingNavigatorSaveItem.ToolTipText = "Save name list to XML"
        '
        'BindingNavigatorImportEmailContacts
        '
        Me.BindingNavigatorImportEmailContacts.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorImportEmailContacts.Image = CType(resources.GetObject("BindingNavigatorImportEmailContacts.Image"), System.Drawing.Image)
        Me.BindingNavigatorImportEmailContacts.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.BindingNavigatorImportEmailContacts.Name = "BindingNavigatorImportEmailContacts"
        Me.BindingNavigatorImportEmailContacts.Size = New System.Drawing.Size(23, 26)
        Me.BindingNavigatorImportEmailContacts.Text = "Import email contacts"
        Me.BindingNavigatorImportEmailContacts.ToolTipText = "Import email contacts"
        '
        'DataGridNames
        '
        Me.DataGridNames.AllowUserToOrderColumns = True
        Me.DataGridNames.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridNames.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridNames.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridNames.Location = New System.Drawing.Point(0, 0)
        Me.DataGridNames.Name = "DataGridNames"
        Me.DataGridNames.Size = New System.Drawing.Size(478, 342)
        Me.DataGridNames.TabIndex = 0
        '
        'TabPageBackupRestore
        '
        Me.TabPageBackupRestore.CaptionText = "Backup and Restore"
        Me.TabPageBackupRestore.Controls.Add(Me.frameBackupAndRestore)
        Me.TabPageBackupRestore.Location = New System.Drawing.Point(1, 24)
        Me.TabPageBackupRestore.Name = "TabPageBackupRestore"
        Me.TabPageBackupRestore.Size = New System.Drawing.Size(478, 375)
        Me.TabPageBackupRestore.TabIndex = 3
        Me.TabPageBackupRestore.Text = "Backup and Restore"
        '
        'frameBackupAndRestore
        '
        Me.frameBackupAndRestore.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.frameBackupAndRestore.Controls.Add(Me.cmdRestore)
        Me.frameBackupAndRestore.Controls.Add(Me.cmdBackup)
        Me.frameBackupAndRestore.Controls.Add(Me.txtRestore)
        Me.frameBackupAndRestore.Controls.Add(Me.txtBackup)
        Me.frameBackupAndRestore.Location = New System.Drawing.Point(12, 15)
        Me.frameBackupAndRestore.Name = "frameBackupAndRestore"
        Me.frameBackupAndRestore.Size = New System.Drawing.Size(450, 172)
        Me.frameBackupAndRestore.TabIndex = 6
        Me.frameBackupAndRestore.TabStop = False
        Me.frameBackupAndRestore.Text = "Backup and Restore"
        '
        'cmdRestore
        '
        Me.cmdRestore.Image = CType(resources.GetObject("cmdRestore.Image"), System.Drawing.Image)
        Me.cmdRestore.Location = New System.Drawing.Point(157, 141)
        Me.cmdRestore.Name = "cmdRestore"
        Me.cmdRestore.Size = New System.Drawing.Size(102, 22)
        Me.cmdRestore.TabIndex = 5
        Me.cmdRestore.Text = "Restore"
        Me.cmdRestore.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdRestore.UseVisualStyleBackColor = True
        '
        'cmdBackup
        '
        Me.cmdBackup.Image = CType(resources.GetObject("cmdBackup.Image"), System.Drawing.Image)
        Me.cmdBackup.Location = New System.Drawing.Point(157, 59)
        Me.cmdBackup.Name = "cmdBackup"
        Me.cmdBackup.Size = New System.Drawing.Size(102, 22)
        Me.cmdBackup.TabIndex = 4
        Me.cmdBackup.Text = "Backup"
        Me.cmdBackup.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.cmdBackup.UseVisualStyleBackColor = True
        '
        'txtRestore
        '
        Me.txtRestore.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.txtRestore.Location = New System.Drawing.Point(8, 100)
        Me.txtRestore.Multiline = True
        Me.txtRestore.Name = "txtRestore"
        Me.txtRestore.ReadOnly = True
        Me.txtRestore.Size = New System.Drawing.Size(432, 35)
        Me.txtRestore.TabIndex = 2
        Me.txtRestore.Text = "This button causes the add-in to prompt for a file that was previously written by " & _
            "the Quick Text Hotkeys add-in.  It does not have to be from the same machine."
        '
        'txtBackup
        '
        Me.txtBackup.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.txtBackup.Location = New System.Drawing.Point(8, 18)
        Me.txtBackup.Multiline = True
        Me.txtBackup.Name = "txtBackup"
        Me.txtBackup.ReadOnly = True
        Me.txtBackup.Size = New System.Drawing.Size(432, 35)
        Me.txtBackup.TabIndex = 0
        Me.txtBackup.Text = "This button causes a file to be written that will contain the current settings of " & _
            "the Quick Text Hotkeys.  This file can be used to Restore settings later."
        '
        'lblRulesInstructions
        '
        Me.lblRulesInstructions.ForeColor = System.Drawing.Color.Black
        Me.lblRulesInstructions.Location = New System.Drawing.Point(33, 18)
        Me.lblRulesInstructions.Name = "lblRulesInstructions"
        Me.lblRulesInstructions.Size = New System.Drawing.Size(167, 35)
        Me.lblRulesInstructions.TabIndex = 17
        Me.lblRulesInstructions.Text = "Create, edit, and delete your Quick Text Hotkeys  rules:"
        Me.lblRulesInstructions.UseMnemonic = True
        '
        'UC1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSize = True
        Me.Controls.Add(Me.tabControl1)
        Me.Name = "UC1"
        Me.Size = New System.Drawing.Size(480, 400)
        CType(Me.tabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabControl1.ResumeLayout(False)
        Me.TabPageSetting.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.cmdEditSalutation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpRules.ResumeLayout(False)
        CType(Me.cmdShowRules, System.ComponentModel.ISupportInitialize).EndInit()
        Me.frmInvokingTheEditor.ResumeLayout(False)
        Me.frmInvokingTheEditor.PerformLayout()
        CType(Me.cmdChooseHotkeys, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageNameList.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.BindingNavigator, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BindingNavigator.ResumeLayout(False)
        Me.BindingNavigator.PerformLayout()
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridNames, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageBackupRestore.ResumeLayout(False)
        Me.frameBackupAndRestore.ResumeLayout(False)
        Me.frameBackupAndRestore.PerformLayout()
        CType(Me.cmdRestore, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdBackup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents colId As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colKey As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colTitle As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colText As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lblHotkey As System.Windows.Forms.TextBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents tabControl1 As C1.Win.C1Command.C1DockingTab
    Friend WithEvents TabPageSetting As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents frmInvokingTheEditor As System.Windows.Forms.GroupBox
    Friend WithEvents txtHotKey As System.Windows.Forms.TextBox
    Friend WithEvents chkEnableHotkey As System.Windows.Forms.CheckBox
    Friend WithEvents cmdChooseHotkeys As C1.Win.C1Input.C1Button
    Friend WithEvents TabPageNameList As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents TabPageBackupRestore As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents frameBackupAndRestore As System.Windows.Forms.GroupBox
    Friend WithEvents cmdRestore As C1.Win.C1Input.C1Button
    Friend WithEvents cmdBackup As C1.Win.C1Input.C1Button
    Friend WithEvents txtRestore As System.Windows.Forms.TextBox
    Friend WithEvents txtBackup As System.Windows.Forms.TextBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents BindingNavigator As System.Windows.Forms.BindingNavigator
    Friend WithEvents BindingNavigatorCountItem As System.Windows.Forms.ToolStripLabel
    Friend WithEvents BindingNavigatorDeleteItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorMoveFirstItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorMovePreviousItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BindingNavigatorPositionItem As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents BindingNavigatorSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BindingNavigatorMoveNextItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorMoveLastItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BindingNavigatorSaveItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorImportEmailContacts As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingSource1 As System.Windows.Forms.BindingSource
    Friend WithEvents grpRules As System.Windows.Forms.GroupBox
    Friend WithEvents cmdShowRules As C1.Win.C1Input.C1Button
    Friend WithEvents DataGridNames As System.Windows.Forms.DataGridView
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ChkEnablePromptForName As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cmdEditSalutation As C1.Win.C1Input.C1Button
    Friend WithEvents ChkEnableAutoSalutationOnReply As System.Windows.Forms.CheckBox
    Friend WithEvents ChkEnableAutoNameList As System.Windows.Forms.CheckBox
    Friend WithEvents lblRulesInstructions As C1.Win.C1SuperTooltip.C1SuperLabel

End Class
