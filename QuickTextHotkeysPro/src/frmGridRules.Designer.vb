<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGridRules
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGridRules))
        Me.grdHotkeys = New C1.Win.C1FlexGrid.C1FlexGrid()
        Me.cmdDelete = New C1.Win.C1Input.C1Button()
        Me.cmdEdit = New C1.Win.C1Input.C1Button()
        Me.cmdAdd = New C1.Win.C1Input.C1Button()
        Me.cmdRunRule = New C1.Win.C1Input.C1Button()
        Me.cmdClose = New C1.Win.C1Input.C1Button()
        Me.GridRefreshTimer = New System.Windows.Forms.Timer(Me.components)
        CType(Me.grdHotkeys, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdDelete, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdAdd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdRunRule, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdClose, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grdHotkeys
        '
        Me.grdHotkeys.AutoSearch = C1.Win.C1FlexGrid.AutoSearchEnum.FromCursor
        Me.grdHotkeys.ColumnInfo = "7,0,0,0,0,95,Columns:0{ShowSparkline:False;}" & Global.Microsoft.VisualBasic.ChrW(9) & "1{ShowSparkline:False;}" & Global.Microsoft.VisualBasic.ChrW(9) & "2{ShowSparkline:False;}" & Global.Microsoft.VisualBasic.ChrW(9) & "3{ShowSparkline:False;}" & Global.Microsoft.VisualBasic.ChrW(9) & "4{ShowS" & _
            "parkline:False;}" & Global.Microsoft.VisualBasic.ChrW(9) & "5{ShowSparkline:False;}" & Global.Microsoft.VisualBasic.ChrW(9) & "6{ShowSparkline:False;}" & Global.Microsoft.VisualBasic.ChrW(9)
        Me.grdHotkeys.Dock = System.Windows.Forms.DockStyle.Top
        Me.grdHotkeys.ExtendLastCol = True
        Me.grdHotkeys.KeyActionTab = C1.Win.C1FlexGrid.KeyActionEnum.MoveAcross
        Me.grdHotkeys.Location = New System.Drawing.Point(0, 0)
        Me.grdHotkeys.Name = "grdHotkeys"
        Me.grdHotkeys.Rows.DefaultSize = 19
        Me.grdHotkeys.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.grdHotkeys.ScrollOptions = C1.Win.C1FlexGrid.ScrollFlags.AlwaysVisible
        Me.grdHotkeys.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
        Me.grdHotkeys.ShowCellLabels = True
        Me.grdHotkeys.Size = New System.Drawing.Size(939, 378)
        Me.grdHotkeys.StyleInfo = resources.GetString("grdHotkeys.StyleInfo")
        Me.grdHotkeys.TabIndex = 24
        Me.grdHotkeys.VisualStyle = C1.Win.C1FlexGrid.VisualStyle.Office2007Blue
        '
        'cmdDelete
        '
        Me.cmdDelete.Location = New System.Drawing.Point(528, 400)
        Me.cmdDelete.Name = "cmdDelete"
        Me.cmdDelete.Size = New System.Drawing.Size(103, 26)
        Me.cmdDelete.TabIndex = 28
        Me.cmdDelete.Text = "&Delete"
        Me.cmdDelete.UseVisualStyleBackColor = True
        Me.cmdDelete.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        Me.cmdDelete.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'cmdEdit
        '
        Me.cmdEdit.Location = New System.Drawing.Point(419, 400)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.Size = New System.Drawing.Size(103, 26)
        Me.cmdEdit.TabIndex = 27
        Me.cmdEdit.Text = "&Edit..."
        Me.cmdEdit.UseVisualStyleBackColor = True
        Me.cmdEdit.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        Me.cmdEdit.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'cmdAdd
        '
        Me.cmdAdd.Location = New System.Drawing.Point(310, 400)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(103, 26)
        Me.cmdAdd.TabIndex = 26
        Me.cmdAdd.Text = "&Add..."
        Me.cmdAdd.UseVisualStyleBackColor = True
        Me.cmdAdd.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        Me.cmdAdd.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'cmdRunRule
        '
        Me.cmdRunRule.Location = New System.Drawing.Point(103, 400)
        Me.cmdRunRule.Name = "cmdRunRule"
        Me.cmdRunRule.Size = New System.Drawing.Size(148, 26)
        Me.cmdRunRule.TabIndex = 29
        Me.cmdRunRule.Text = "&Run Selected Rule"
        Me.cmdRunRule.UseVisualStyleBackColor = True
        Me.cmdRunRule.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        Me.cmdRunRule.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'cmdClose
        '
        Me.cmdClose.Location = New System.Drawing.Point(687, 400)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(103, 26)
        Me.cmdClose.TabIndex = 30
        Me.cmdClose.Text = "&Close"
        Me.cmdClose.UseVisualStyleBackColor = True
        Me.cmdClose.VisualStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        Me.cmdClose.VisualStyleBaseStyle = C1.Win.C1Input.VisualStyle.Office2007Blue
        '
        'GridRefreshTimer
        '
        Me.GridRefreshTimer.Interval = 1000
        '
        'frmGridRules
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(939, 437)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdRunRule)
        Me.Controls.Add(Me.cmdDelete)
        Me.Controls.Add(Me.cmdEdit)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.grdHotkeys)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmGridRules"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Quick Text Hotkeys Pro Rules"
        CType(Me.grdHotkeys, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdDelete, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdEdit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdAdd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdRunRule, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdClose, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grdHotkeys As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents cmdDelete As C1.Win.C1Input.C1Button
    Friend WithEvents cmdEdit As C1.Win.C1Input.C1Button
    Friend WithEvents cmdAdd As C1.Win.C1Input.C1Button
    Friend WithEvents cmdRunRule As C1.Win.C1Input.C1Button
    Friend WithEvents cmdClose As C1.Win.C1Input.C1Button
    Friend WithEvents GridRefreshTimer As System.Windows.Forms.Timer
End Class
