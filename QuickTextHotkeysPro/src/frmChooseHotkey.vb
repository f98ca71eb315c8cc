' A modal dialog for picking a hotkey: a letter A–Z or F1–F12 plus any mix of Ctrl, Alt and Shift.
' A caller opens it through ShowChooseHotkey, which fills the key list, loads the incoming
' keystroke into the controls and blocks on ShowDialog. While the dialog is open, each checkbox or
' list change rebuilds the preview label. OK validates the choice and stores it in m_hotkeyChosen
' and m_dlgResult before closing. After the dialog closes, ShowChooseHotkey copies the keystroke
' back to the caller only when the result is OK.
Imports System.Collections.ObjectModel
Imports HookLibrary
Imports ElnetoShared.CYSUtil
Imports ElnetoSoftwareEngine

Partial Friend Class frmChooseHotkey
    Private m_callerRegistryName As String
    Private m_hotkeyChosen As KeyStroke
    ''' <summary>
    ''' Holds the caller's list only while ShowChooseHotkey runs; each item is read as a CUIElement
    ''' and its Hotkey compared in IsHotkeyTaken.
    ''' </summary>
    Private m_takenHotkeys As Collection(Of Object)

    Private m_langStrings As Dictionary(Of String, String)
    ''' <summary>
    ''' Written by the button handlers and read by ShowChooseHotkey after ShowDialog returns. If the
    ''' window is closed any other way, the value last set, or the default, is what gets returned.
    ''' </summary>
    Private m_dlgResult As DialogResult

    Private Sub chkCtrl_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCtrl.CheckStateChanged
        UpdatePreview()
    End Sub

    Private Sub chkAlt_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkAlt.CheckStateChanged
        UpdatePreview()
    End Sub

    Private Sub chkShft_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkShft.CheckStateChanged
        UpdatePreview()
    End Sub

    Private Sub cboHotKey_DropDownClosed(sender As Object, e As EventArgs) Handles cboHotkey.DropDownClosed
        UpdatePreview()
    End Sub

    Private Sub cboHotkey_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboHotkey.SelectedIndexChanged
        UpdatePreview()
    End Sub

    ''' <summary>
    ''' Builds a throwaway KeyStroke from the current controls and only displays it; nothing is
    ''' validated or stored here.
    ''' </summary>
    Private Sub UpdatePreview()

        Dim keystrokeToAdd As New KeyStroke
        keystrokeToAdd.Alt = chkAlt.Checked
        keystrokeToAdd.Ctrl = chkCtrl.Checked
        keystrokeToAdd.Shift = chkShft.Checked

        ' get the keycode from selected item in the combobox
        Dim keyconverter As New KeysConverter
        ' Text is converted rather than SelectedItem, so text typed into the key box is used as
        ' well. Text that is no key name shows no key.
        Try
            ' An empty box is skipped, and a failed conversion is swallowed, so the key stays
            ' unset and the label shows modifiers only.
            If cboHotkey.Text <> "" Then keystrokeToAdd.KeyCode = keyconverter.ConvertFromString(cboHotkey.Text)
        Catch ex As Exception
        End Try

        lblHotkey.Text = YSUtil_GetHotkeyDisplayText(keystrokeToAdd)
        lblHotkey.Refresh()

    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        m_dlgResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click

        ' Ignore marks an attempt in progress; while any check fails, the form stays open with
        ' this value.
        m_dlgResult = Windows.Forms.DialogResult.Ignore

        Dim dataIsValid As Boolean = True
        Dim keystrokeToValidate As New KeyStroke
        keystrokeToValidate.Alt = chkAlt.Checked
        keystrokeToValidate.Ctrl = chkCtrl.Checked
        keystrokeToValidate.Shift = chkShft.Checked

        ' get the keycode from selected item in the combobox
        Dim keyconverter As New KeysConverter
        ' Text typed into the key box that is no key name leaves no key, which is refused below.
        Try
            keystrokeToValidate.KeyCode = keyconverter.ConvertFromString(cboHotkey.Text)
        Catch ex As Exception
        End Try

        ' For example, an empty box or text such as "Foo" leaves KeyCode at None and is refused
        ' here.
        If keystrokeToValidate.KeyCode = System.Windows.Forms.Keys.None Then
            MsgBox("A key must be chosen." & vbCr & vbCr & "Please choose a letter or function key.", MsgBoxStyle.OkOnly, "Invalid Hotkey Combination")
            dataIsValid = False
        End If

        ' validate for wrong hotkey combination - must use ctrl with characters
        If keystrokeToValidate.Alt = False And keystrokeToValidate.Ctrl = False And keystrokeToValidate.Shift = False Then
            ' Only letters need a modifier, and any one of Alt, Ctrl or Shift passes this check. A
            ' plain Q is refused, Shift+Q passes, and a plain F7 passes.
            If keystrokeToValidate.KeyCode >= System.Windows.Forms.Keys.A And keystrokeToValidate.KeyCode <= System.Windows.Forms.Keys.Z Then
                MsgBox("The Ctrl key must be selected when working with letter keys." & vbCr & vbCr & "Please select the Ctrl checkbox or choose a function key.", MsgBoxStyle.OkOnly, "Invalid Hotkey Combination")
                dataIsValid = False
            End If
        End If

        ' Validate if this hotkey is the edit hotkey if edit hotkey is enabled
        ' This test is not performed if it doesn't pass the first test.
        If dataIsValid = True Then
            ' Read from the VB application settings store under the app title; a missing value
            ' counts as 0, which means disabled.
            Dim enableEditHotkey As Integer = GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "EnableEditHotkey", 0)
            If enableEditHotkey = 1 Then
                ' With no stored value, F5 is taken as the edit hotkey, so a plain F5 clashes
                ' whenever IsMatch reports it equal.
                Dim editHotkeystring As String = GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "EditHotKeyKeystroke", "F5")
                Dim editHotkeyKeystroke As KeyStroke = QuickTextHotkeysShared.GlobalShared.ConvertToKeystroke(editHotkeystring)
                If editHotkeyKeystroke.IsMatch(keystrokeToValidate) = True Then
                    MsgBox("This hotkey combination is already taken." & vbCr & vbCr & "It is use for Invoking the Rules Editor. Please choose another.", MsgBoxStyle.OkOnly, "Hotkey Already In Use")
                    dataIsValid = False
                End If
            End If
        End If


        If dataIsValid = True Then
            ' A clash with an existing entry only warns. Both branches accept the keystroke and
            ' close with OK.
            If Me.IsHotkeyTaken(keystrokeToValidate) > 0 Then
                MsgBox("This hotkey combination is already taken." & vbCr & vbCr & _
                "You will run multiple configurations if you use this hotkey.", MsgBoxStyle.OkOnly, "Hotkey Already In Use")
                m_hotkeyChosen = keystrokeToValidate
                m_dlgResult = Windows.Forms.DialogResult.OK
                Me.Close()
            Else
                m_hotkeyChosen = keystrokeToValidate
                m_dlgResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Every value in takenHotkeys must be a CUIElement, and the collection must not be Nothing,
    ''' because OK walks it in IsHotkeyTaken. ioHotkey is overwritten only on an OK result.
    ''' </summary>
    Public Function ShowChooseHotkey(ByRef callerRegistryName As String, ByRef ioHotkey As KeyStroke, ByRef takenHotkeys As Collection(Of Object)) As System.Windows.Forms.DialogResult
        m_callerRegistryName = callerRegistryName

        InitializeComboBox()
        ' Clearing first means a key code missing from the list leaves the box empty rather than
        ' keeping an earlier selection.
        cboHotkey.SelectedIndex = -1 ' FindStringExact returns -1 if not found and we'll use -1 as default

        m_hotkeyChosen = ioHotkey
        m_takenHotkeys = takenHotkeys

        ' Checking a box fires CheckStateChanged and so UpdatePreview; boxes are only ever turned
        ' on here, never off.
        If m_hotkeyChosen.Shift = True Then chkShft.CheckState = CheckState.Checked
        If m_hotkeyChosen.Ctrl = True Then chkCtrl.CheckState = CheckState.Checked
        If m_hotkeyChosen.Alt = True Then chkAlt.CheckState = CheckState.Checked

        ' Keys.ToString gives the same text the list items were built from, so F5 finds "F5".
        ' Keys.None gives "None", which is not in the list, so the box ends empty.
        Dim foundIdx As Integer = cboHotkey.FindStringExact(m_hotkeyChosen.KeyCode.ToString())
        If foundIdx < 0 Then foundIdx = -1
        cboHotkey.SelectedIndex = foundIdx
        ' Set after the control changes so the label shows the incoming keystroke, even when its
        ' key is not in the list.
        lblHotkey.Text = YSUtil_GetHotkeyDisplayText(m_hotkeyChosen)

        YSUtil_CenterForm(Me)
        Me.ShowDialog()

        ' If Cancel, return nothing
        If Me.m_dlgResult = Windows.Forms.DialogResult.OK Then
            ioHotkey = Me.m_hotkeyChosen
            System.Diagnostics.Debug.WriteLine("Valid Hotkey Chosen")
        End If

        ' Dropped after the dialog closes so the form keeps no reference to the caller's
        ' collection.
        m_takenHotkeys = Nothing

        Return m_dlgResult

    End Function

    ''' <summary>
    ''' Adds 2 for each entry that matches, so two matching entries give 4. The caller only tests
    ''' for a result above 0, so any match counts as taken.
    ''' </summary>
    Private Function IsHotkeyTaken(ByRef keystrokeWanted As KeyStroke) As Integer
        Dim isTaken As Integer = 0


        Dim aUIElement As CUIElement
        For index As Integer = 0 To m_takenHotkeys.Count - 1
            aUIElement = m_takenHotkeys(index)
            Dim keystrokeTaken As KeyStroke = aUIElement.Hotkey
            If keystrokeTaken.IsMatch(keystrokeWanted) = True Then
                isTaken += 2
                keystrokeTaken = Nothing
            End If
            aUIElement = Nothing
            keystrokeTaken = Nothing
        Next
        aUIElement = Nothing

        Return isTaken
    End Function


    ''' <summary>
    ''' Adds 38 items, A–Z then F1–F12, each as Keys.ToString text. KeysConverter in UpdatePreview
    ''' and cmdOK_Click turns this same text back into a key code, and FindStringExact matches it
    ''' when the dialog opens.
    ''' </summary>
    Private Sub InitializeComboBox()
        ' initialize the keycode combobox
        Dim keycode As System.Windows.Forms.Keys

        keycode = Keys.A
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.B
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.C
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.D
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.E
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.F
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.G
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.H
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.I
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.J
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.K
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.L
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.M
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.N
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.O
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.P
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.Q
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.R
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.S
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.T
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.U
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.V
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.W
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.X
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.Y
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.Z
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.F1
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.F2
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.F3
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.F4
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.F5
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.F6
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.F7
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.F8
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.F9
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.F10
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.F11
        Me.cboHotkey.Items.Add(keycode.ToString)
        keycode = Keys.F12
        Me.cboHotkey.Items.Add(keycode.ToString)

    End Sub
    ''' <summary>
    ''' Replaces the designer captions with texts fetched from m_langStrings by id through
    ''' YSUtil_GetHelpForControl.
    ''' </summary>
    Private Sub SetControlsWithLocalStrings()

        Me.Text = YSUtil_GetHelpForControl(m_langStrings, "132")
        Me.Frame1.Text = YSUtil_GetHelpForControl(m_langStrings, "16")
        Me.chkCtrl.Text = YSUtil_GetHelpForControl(m_langStrings, "17")
        Me.Label10.Text = YSUtil_GetHelpForControl(m_langStrings, "18")
        Me.lblHotkey.Text = YSUtil_GetHelpForControl(m_langStrings, "19")
        Me.cmdOk.Text = YSUtil_GetHelpForControl(m_langStrings, "20")
        Me.cmdCancel.Text = YSUtil_GetHelpForControl(m_langStrings, "21")
        Me.chkShft.Text = YSUtil_GetHelpForControl(m_langStrings, "100")
        Me.chkAlt.Text = YSUtil_GetHelpForControl(m_langStrings, "101")

    End Sub

    Private Sub frmChooseHotkey_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' KeyPress delivers Escape as character code 27, the same number as Keys.Escape, so this
        ' comparison catches it and cancels the dialog.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = System.Windows.Forms.Keys.Escape Then
            cmdCancel_Click(cmdCancel, New System.EventArgs())
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        ' A code of 0 is marked handled so the character is not passed on.
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Applies the shared theme before the dialog is first shown.
    ''' </summary>
    Private Sub frmChooseHotkey_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        YSUtil_SetTheme(Me)
    End Sub
End Class
