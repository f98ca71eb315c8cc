''' <summary>
''' Asks for the text of a &lt;UserInputDialog;default&gt; placeholder. DefaultText fills the box
''' before ShowDialog; UserInputText is the answer after OK and "" after Cancel.
''' </summary>
Public Class frmUserInput
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtInput As New TextBox
    Friend WithEvents cmdOK As New Button
    Friend WithEvents cmdCancel As New Button

    Public Sub New()
        Text = "Quick Text Hotkeys Pro"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        ' TopMost keeps the prompt above other windows while it waits for input.
        TopMost = True
        ClientSize = New Size(360, 80)
        txtInput.SetBounds(12, 12, 336, 20)
        cmdOK.SetBounds(192, 44, 75, 24)
        cmdOK.Text = "OK"
        ' Both buttons carry a DialogResult, so either one, or Enter and Escape through
        ' AcceptButton and CancelButton, closes the dialog without a click handler.
        cmdOK.DialogResult = DialogResult.OK
        cmdCancel.SetBounds(273, 44, 75, 24)
        cmdCancel.Text = "Cancel"
        cmdCancel.DialogResult = DialogResult.Cancel
        Controls.AddRange(New Control() {txtInput, cmdOK, cmdCancel})
        AcceptButton = cmdOK
        CancelButton = cmdCancel
    End Sub

    Public Property DefaultText As String
        Get
            Return txtInput.Text
        End Get
        Set(ByVal value As String)
            txtInput.Text = value
        End Set
    End Property

    Public ReadOnly Property UserInputText As String
        Get
            ' Any result other than OK gives "". That includes a close from the title bar, which
            ' reports Cancel, and a read before ShowDialog has returned.
            If DialogResult = DialogResult.OK Then Return txtInput.Text
            Return ""
        End Get
    End Property

End Class
