' Stand-in for the engine's options dialog: it creates a module's options page by ProgId, hands it a
' host object (OptionsHost: engine, OutlookApplication, ChooseHotkey, SetHotHelp, OnStatusChange),
' shows it with OK, Cancel and Apply, and shows the page's hot help at the bottom.
Imports ElnetoInterfaceEngine
Imports HookLibrary
Imports Microsoft.Office.Interop

Public Class OptionsDialog
  Inherits Form

  Public ReadOnly Property Host As OptionsHost
  ''' <summary>The options page: a UserControl implementing IModulePropAPI.</summary>
  Public ReadOnly Property Page As Object
  Public ReadOnly ButtonOk As New Button With {.Text = "OK", .AutoSize = True}
  Public ReadOnly ButtonCancel As New Button With {.Text = "Cancel", .AutoSize = True}
  Public ReadOnly ButtonApply As New Button With {.Text = "Apply", .AutoSize = True, .Enabled = False}
  Public ReadOnly HotHelp As New Label With {.Dock = DockStyle.Bottom, .Height = 44, .BorderStyle = BorderStyle.Fixed3D}

  Public Sub New(ByVal engine As Engine, ByVal owner As IModuleAPI, ByVal pageProgId As String)
    Text = owner.FriendlyName & " Options"
    Host = New OptionsHost(engine, Me)
    Page = CreateObject(pageProgId)
    Dim hostRef As Object = Host
    PropPage.SetHost(hostRef)

    Dim pageControl As Control = Page
    ClientSize = New Size(pageControl.Width + 16, pageControl.Height + 100)
    pageControl.Dock = DockStyle.Fill
    Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft}
    buttons.Controls.Add(ButtonApply)
    buttons.Controls.Add(ButtonCancel)
    buttons.Controls.Add(ButtonOk)
    Controls.Add(pageControl)
    Controls.Add(HotHelp)
    Controls.Add(buttons)
    PropPage.Enabled = True
    AcceptButton = ButtonOk
    CancelButton = ButtonCancel

    AddHandler ButtonApply.Click, Sub() Apply()
    AddHandler ButtonOk.Click, Sub()
                                 Apply()
                                 DialogResult = DialogResult.OK
                                 Close()
                               End Sub
    AddHandler ButtonCancel.Click, Sub()
                                     DialogResult = DialogResult.Cancel
                                     Close()
                                   End Sub
  End Sub

  Public ReadOnly Property PropPage As IModulePropAPI
    Get
      Return CType(Page, IModulePropAPI)
    End Get
  End Property

  ''' <summary>OK and Apply: the page saves its values.</summary>
  Public Sub Apply()
    PropPage.Apply()
    ButtonApply.Enabled = PropPage.Dirty
  End Sub
End Class

''' <summary>The host object an options page gets through SetHost; the page calls it late-bound.</summary>
Public Class OptionsHost
  Private ReadOnly m_engine As Engine
  Private ReadOnly m_dialog As OptionsDialog

  Public Sub New(ByVal engine As Engine, ByVal dialog As OptionsDialog)
    m_engine = engine
    m_dialog = dialog
  End Sub

  Public ReadOnly Property Engine As IEngineAPI
    Get
      Return m_engine
    End Get
  End Property

  Public ReadOnly Property OutlookApplication As Outlook.Application
    Get
      Return m_engine.olApp
    End Get
  End Property

  ''' <summary>Lets the user choose a keystroke; on OK it is written back and Ok returned, else Cancel.</summary>
  Public Function ChooseHotkey(ByVal registryName As String, ByRef hotkey As KeyStroke) As MsgBoxResult
    Using chooser As New HotkeyChooser(hotkey)
      If chooser.ShowDialog(m_dialog) <> DialogResult.OK Then Return MsgBoxResult.Cancel
      hotkey = chooser.Hotkey
      Return MsgBoxResult.Ok
    End Using
  End Function

  ''' <summary>Shows the help for the control under the mouse, after the page's error state if any.</summary>
  Public Sub SetHotHelp(ByVal help As String, ByVal errorState As String)
    m_dialog.HotHelp.Text = Trim(errorState & " " & help)
  End Sub

  ''' <summary>The page changed: Apply is enabled while it is dirty.</summary>
  Public Sub OnStatusChange()
    m_dialog.ButtonApply.Enabled = m_dialog.PropPage.Dirty
  End Sub
End Class

''' <summary>A small key chooser: Ctrl, Alt, Shift and a key (A-Z, F1-F12).</summary>
Public Class HotkeyChooser
  Inherits Form

  Public ReadOnly CtrlBox As New CheckBox With {.Text = "Ctrl", .AutoSize = True}
  Public ReadOnly AltBox As New CheckBox With {.Text = "Alt", .AutoSize = True}
  Public ReadOnly ShiftBox As New CheckBox With {.Text = "Shift", .AutoSize = True}
  Public ReadOnly KeyBox As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 70}
  Public ReadOnly ButtonOk As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
  Public ReadOnly ButtonCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}

  Public Sub New(ByVal current As KeyStroke)
    Text = "Choose Hotkey"
    FormBorderStyle = FormBorderStyle.FixedDialog
    StartPosition = FormStartPosition.CenterParent
    ClientSize = New Size(300, 80)
    For c As Integer = Asc("A") To Asc("Z")
      KeyBox.Items.Add(Chr(c).ToString())
    Next
    For f As Integer = 1 To 12
      KeyBox.Items.Add("F" & f)
    Next
    If current IsNot Nothing Then
      CtrlBox.Checked = current.Ctrl
      AltBox.Checked = current.Alt
      ShiftBox.Checked = current.Shift
      KeyBox.SelectedItem = current.KeyCode.ToString()
    End If
    Dim keyRow As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
    keyRow.Controls.AddRange(New Control() {CtrlBox, AltBox, ShiftBox, KeyBox})
    Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft}
    buttons.Controls.AddRange(New Control() {ButtonCancel, ButtonOk})
    Controls.Add(keyRow)
    Controls.Add(buttons)
    AcceptButton = ButtonOk
    CancelButton = ButtonCancel
    AddHandler ButtonOk.Click, Sub() If KeyBox.SelectedIndex < 0 Then DialogResult = DialogResult.None
  End Sub

  ''' <summary>The chosen keystroke.</summary>
  Public ReadOnly Property Hotkey As KeyStroke
    Get
      Return New KeyStroke With {.KeyCode = [Enum].Parse(GetType(Keys), KeyBox.Text), .Ctrl = CtrlBox.Checked, .Alt = AltBox.Checked, .Shift = ShiftBox.Checked}
    End Get
  End Property
End Class
