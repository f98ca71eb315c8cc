Imports C1.Win.C1Input
Imports HookLibrary
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChooseHotkey
	Inherits System.Windows.Forms.Form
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
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents chkAlt As System.Windows.Forms.CheckBox
    Public WithEvents chkShft As System.Windows.Forms.CheckBox
    Public WithEvents chkCtrl As System.Windows.Forms.CheckBox
	Public WithEvents lblHotkey As System.Windows.Forms.Label
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmChooseHotkey))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.cboHotkey = New System.Windows.Forms.ComboBox()
		Me.chkAlt = New System.Windows.Forms.CheckBox()
		Me.chkShft = New System.Windows.Forms.CheckBox()
		Me.chkCtrl = New System.Windows.Forms.CheckBox()
		Me.lblHotkey = New System.Windows.Forms.Label()
		Me.Label10 = New System.Windows.Forms.Label()
		Me.cmdOk = New C1.Win.C1Input.C1Button()
		Me.cmdCancel = New C1.Win.C1Input.C1Button()
		Me.Frame1.SuspendLayout()
		Me.SuspendLayout()
		'
		'Frame1
		'
		Me.Frame1.AutoSize = True
		Me.Frame1.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.Frame1.Controls.Add(Me.cboHotkey)
		Me.Frame1.Controls.Add(Me.chkAlt)
		Me.Frame1.Controls.Add(Me.chkShft)
		Me.Frame1.Controls.Add(Me.chkCtrl)
		Me.Frame1.Controls.Add(Me.lblHotkey)
		Me.Frame1.Controls.Add(Me.Label10)
		Me.Frame1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(9, 7)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(342, 92)
		Me.Frame1.TabIndex = 0
		Me.Frame1.TabStop = False
		Me.Frame1.Text = "Choose Hotkey Combination"
        '
        'cboHotkey
        '
        Me.cboHotkey.BackColor = System.Drawing.SystemColors.Control
        Me.cboHotkey.FormattingEnabled = True
        Me.cboHotkey.Location = New System.Drawing.Point(243, 24)
        Me.cboHotkey.Name = "cboHotkey"
        Me.cboHotkey.Size = New System.Drawing.Size(88, 21)
        Me.cboHotkey.TabIndex = 4
        '
        'chkAlt
        '
        Me.chkAlt.AutoSize = True
        Me.chkAlt.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
		Me.chkAlt.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkAlt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkAlt.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkAlt.Location = New System.Drawing.Point(129, 25)
		Me.chkAlt.Name = "chkAlt"
		Me.chkAlt.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkAlt.Size = New System.Drawing.Size(38, 17)
		Me.chkAlt.TabIndex = 2
		Me.chkAlt.Text = "Alt"
		Me.chkAlt.UseVisualStyleBackColor = False
		'
		'chkShft
		'
		Me.chkShft.AutoSize = True
		Me.chkShft.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
		Me.chkShft.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkShft.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkShft.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkShft.Location = New System.Drawing.Point(68, 25)
		Me.chkShft.Name = "chkShft"
		Me.chkShft.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkShft.Size = New System.Drawing.Size(47, 17)
		Me.chkShft.TabIndex = 1
		Me.chkShft.Text = "Shift"
		Me.chkShft.UseVisualStyleBackColor = False
		'
		'chkCtrl
		'
		Me.chkCtrl.AutoSize = True
		Me.chkCtrl.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
		Me.chkCtrl.Cursor = System.Windows.Forms.Cursors.Default
		Me.chkCtrl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.chkCtrl.ForeColor = System.Drawing.SystemColors.ControlText
		Me.chkCtrl.Location = New System.Drawing.Point(13, 25)
		Me.chkCtrl.Name = "chkCtrl"
		Me.chkCtrl.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.chkCtrl.Size = New System.Drawing.Size(41, 17)
		Me.chkCtrl.TabIndex = 0
		Me.chkCtrl.Text = "Ctrl"
		Me.chkCtrl.UseVisualStyleBackColor = False
		'
		'lblHotkey
		'
		Me.lblHotkey.AutoSize = True
		Me.lblHotkey.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
		Me.lblHotkey.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblHotkey.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblHotkey.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblHotkey.Location = New System.Drawing.Point(16, 59)
		Me.lblHotkey.Name = "lblHotkey"
		Me.lblHotkey.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblHotkey.Size = New System.Drawing.Size(124, 13)
		Me.lblHotkey.TabIndex = 4
		Me.lblHotkey.Text = "HotKey: Ctrl+Shft+Alt+F7"
		'
		'Label10
		'
		Me.Label10.AutoSize = True
		Me.Label10.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
		Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label10.Location = New System.Drawing.Point(180, 26)
		Me.Label10.Name = "Label10"
		Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label10.Size = New System.Drawing.Size(43, 13)
		Me.Label10.TabIndex = 3
		Me.Label10.Text = "+   Key:"
		'
		'cmdOk
		'
		Me.cmdOk.AutoSize = True
		Me.cmdOk.Location = New System.Drawing.Point(170, 113)
		Me.cmdOk.Name = "cmdOk"
		Me.cmdOk.Size = New System.Drawing.Size(85, 26)
		Me.cmdOk.TabIndex = 1
		Me.cmdOk.Text = "OK"
		Me.cmdOk.UseVisualStyleBackColor = True
		Me.cmdOk.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2010Blue
		'
		'cmdCancel
		'
		Me.cmdCancel.AutoSize = True
		Me.cmdCancel.Location = New System.Drawing.Point(261, 113)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.Size = New System.Drawing.Size(85, 26)
		Me.cmdCancel.TabIndex = 2
		Me.cmdCancel.Text = "Cancel"
		Me.cmdCancel.UseVisualStyleBackColor = True
		Me.cmdCancel.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2010Blue
		'
		'frmChooseHotkey
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.AutoSize = True
		Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
		Me.ClientSize = New System.Drawing.Size(362, 146)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOk)
		Me.Controls.Add(Me.Frame1)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.KeyPreview = True
		Me.Location = New System.Drawing.Point(421, 344)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmChooseHotkey"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Choose Hotkey"
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
    Friend WithEvents cmdOk As C1Button
    Friend WithEvents cmdCancel As C1Button
    Friend WithEvents cboHotkey As System.Windows.Forms.ComboBox
#End Region
End Class
