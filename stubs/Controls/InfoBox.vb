' Stand-in for InfoBox (InformationBox, a MessageBox with a "do not show again" check box) : the
' Show overload and the enum values that CQuickTextHotkeysPro.vb uses. Show opens a small modal form
' (Name "InformationBox") with the text, the icon, the buttons "btnYes" and "btnNo" and, when asked
' for, the check box "chkDontShow".

Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Windows.Forms

Namespace InfoBox

  Public Enum InformationBoxResult
    None
    Yes
    No
  End Enum

  Public Enum InformationBoxButtons
    YesNo
  End Enum

  Public Enum InformationBoxCheckBox
    Show
  End Enum

  Public Enum InformationBoxOrder
    TopMost
  End Enum

  Public NotInheritable Class InformationBox
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Shows the box modally and returns the button clicked (None when it is closed otherwise).
    ''' When the check box is shown, its state is written back to checkState.
    ''' </summary>
    Public Shared Function Show(ByVal text As String, ByRef checkState As CheckState, ByVal title As String,
                                ByVal buttons As InformationBoxButtons, ByVal icon As Icon,
                                ByVal checkBox As InformationBoxCheckBox, ByVal order As InformationBoxOrder) As InformationBoxResult
      Using box As New InformationBoxForm(text, title, icon, checkBox = InformationBoxCheckBox.Show)
        box.TopMost = (order = InformationBoxOrder.TopMost)
        If box.DontShow IsNot Nothing AndAlso checkState <> CheckState.Indeterminate Then box.DontShow.CheckState = checkState
        Dim answer As DialogResult = box.ShowDialog()
        If box.DontShow IsNot Nothing Then
          checkState = If(box.DontShow.Checked, CheckState.Checked, CheckState.Unchecked)
        End If
        Select Case answer
          Case DialogResult.Yes
            Return InformationBoxResult.Yes
          Case DialogResult.No
            Return InformationBoxResult.No
          Case Else
            Return InformationBoxResult.None
        End Select
      End Using
    End Function
  End Class

  Friend Class InformationBoxForm
    Inherits Form

    Friend ReadOnly DontShow As CheckBox

    Friend Sub New(ByVal text As String, ByVal title As String, ByVal icon As Icon, ByVal showCheckBox As Boolean)
      MyBase.New()
      Me.Name = "InformationBox"
      Me.Text = If(title, "")
      Me.FormBorderStyle = FormBorderStyle.FixedDialog
      Me.StartPosition = FormStartPosition.CenterScreen
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.ShowInTaskbar = False
      Me.ClientSize = New Size(320, If(showCheckBox, 130, 105))

      Dim textLeft As Integer = 12
      If icon IsNot Nothing Then
        Dim picture As New PictureBox()
        picture.Name = "picIcon"
        picture.Location = New Point(12, 12)
        picture.Size = New Size(32, 32)
        picture.SizeMode = PictureBoxSizeMode.CenterImage
        picture.Image = icon.ToBitmap()
        Me.Controls.Add(picture)
        Me.Icon = icon
        textLeft = 56
      End If

      Dim message As New Label()
      message.Name = "lblText"
      message.Text = If(text, "")
      message.Location = New Point(textLeft, 12)
      message.Size = New Size(Me.ClientSize.Width - textLeft - 12, 40)
      Me.Controls.Add(message)

      If showCheckBox Then
        DontShow = New CheckBox()
        DontShow.Name = "chkDontShow"
        DontShow.Text = "Do not show this again"
        DontShow.Location = New Point(textLeft, 58)
        DontShow.Size = New Size(Me.ClientSize.Width - textLeft - 12, 20)
        Me.Controls.Add(DontShow)
      End If

      Dim yes As New Button()
      yes.Name = "btnYes"
      yes.Text = "&Yes"
      yes.DialogResult = DialogResult.Yes
      yes.Size = New Size(80, 26)
      yes.Location = New Point(Me.ClientSize.Width - 2 * 80 - 2 * 12 + 4, Me.ClientSize.Height - 26 - 12)
      Me.Controls.Add(yes)

      Dim no As New Button()
      no.Name = "btnNo"
      no.Text = "&No"
      no.DialogResult = DialogResult.No
      no.Size = New Size(80, 26)
      no.Location = New Point(Me.ClientSize.Width - 80 - 12, Me.ClientSize.Height - 26 - 12)
      Me.Controls.Add(no)

      Me.AcceptButton = yes
      Me.CancelButton = no
    End Sub
  End Class

End Namespace
