#Region "Imports"
Imports ElnetoShared.CYSUtil
Imports HookLibrary
Imports ElnetoInterfaceEngine
Imports System.Collections.ObjectModel
Imports QuickTextHotkeysPro.QuickTextHotkeysShared.GlobalShared

#End Region

Partial Friend Class frmManageHotkeys
    Inherits System.Windows.Forms.Form
#Region "Private Members"
    '' CLASS: frmManageHotkeys
    '' PURPOSE: Manages editing Hotkey information.

    'last hotkey keystroke chosen from ChooseHotkey dialog
    Private m_hotkeyKeystroke As KeyStroke = Nothing

    'Dictionary of language-dependent strings keyed by their ID
    Private m_langStrings As Dictionary(Of String, String)

    'Preference constants.
    Private Const m_prefTitle As String = "Title"
    ''' <summary>
    ''' These are registry value names under the QuickTextHotkeysPro section. Load and cmdOk_Click
    ''' must use the same names.
    ''' </summary>
    Private Const m_prefTextToInsert As String = "TextToInsert"
    Private Const m_prefRTFToInsert As String = "RTFToInsert"
    Private Const m_prefPlacementWanted As String = "PlacementWanted"
    Private Const m_prefAdoptFont As String = "AdoptFont"


    ''' <summary>
    ''' While this is True, SetDirty does nothing. Loading stored values into the controls therefore
    ''' leaves OK disabled.
    ''' </summary>
    Private m_initializing As Boolean = True

    'last closing result
    Private m_result As MsgBoxResult

    'TRUE iff we're currently saving data
    Private m_saving As Boolean

    'TRUE iff user tried to close this form
    Private m_formClosing As Boolean

    ''' <summary>
    ''' Set by the caller through Engine before the hotkey chooser is used.
    ''' </summary>
    Private m_engine As IEngineAPI

#End Region
#Region "Public Members"

    '' NAME: AllDoneEvent
    '' INPUT: 
    ''    ByVal results As MsgBoxResult
    '' RETURN: RaiseEvent void
    ''
    '' PURPOSE: Handles closing this form
    Public Event AllDone(ByVal results As MsgBoxResult)

    '' NAME: Engine
    '' INPUT: 
    ''   Set engine has IEngineAPI
    '' RETURN: Return engine has IEngineAPI 
    ''
    '' PURPOSE: Calls when the engine initialize in this form 
    Public Property Engine() As IEngineAPI
        Get
            Engine = m_engine
        End Get
        Set(ByVal Value As IEngineAPI)
            m_engine = Value
        End Set
    End Property

#End Region

#Region "Private Methods"

    '' NAME: txtTitle_TextChanged
    '' INPUT: Text of object being changed and argument
    '' RETURN: Nothing
    '' PURPOSE: Changes settings
    Private Sub txtTitle_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtTitle.TextChanged
        SetDirty()

    End Sub

    '' NAME: chkToolbarButtonWanted_CheckedChanged
    '' INPUT: Toolbar button check status (ByVal sender As System.Object, ByVal e As System.EventArgs)
    '' RETURN: Nothing
    '' PURPOSE: Changes settings of Toolbar button check status
    Private Sub chkToolbarButtonWanted_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkToolbarButtonWanted.CheckedChanged
        Call SetDirty()

    End Sub

    '' NAME: optPlacementSubjectWanted_CheckedChanged
    '' INPUT: Insert Placement Subject checked status Placement check status (ByVal sender As System.Object, ByVal e As System.EventArgs)
    '' RETURN: Nothing
    '' PURPOSE: Changes settings of Subject Placement checked status
    Private Sub optPlacementSubjectWanted_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optPlacementSubjectWanted.CheckedChanged
        Call SetDirty()

    End Sub

    '' NAME: optPlacementCurrentWanted_CheckedChanged
    '' INPUT: Insert Placement Current checked status Placement check status (ByVal sender As System.Object, ByVal e As System.EventArgs)
    '' RETURN: Nothing
    '' PURPOSE: Changes settings of Current Placement checked status
    Private Sub optPlacementCurrentWanted_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optPlacementCurrentWanted.CheckedChanged
        Call SetDirty()

    End Sub

    '' NAME: optPlacementTopWanted_CheckedChanged
    '' INPUT: Insert Placement Top checked status Placement check status (ByVal sender As System.Object, ByVal e As System.EventArgs)
    '' RETURN: Nothing
    '' PURPOSE: Changes settings of Top Placement checked status
    Private Sub optPlacementTopWanted_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optPlacementTopWanted.CheckedChanged
        Call SetDirty()

    End Sub

    '' NAME: optPlacementBottomWanted_CheckedChanged
    '' INPUT: Insert Placement Bottom checked status Placement check status (ByVal sender As System.Object, ByVal e As System.EventArgs)
    '' RETURN: Nothing
    '' PURPOSE: Changes settings of Bottom Placement checked status
    Private Sub optPlacementBottomWanted_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optPlacementBottomWanted.CheckedChanged
        Call SetDirty()

    End Sub

    '' NAME: lblHotkey_Change
    '' INPUT: None
    '' RETURN: Nothing
    '' PURPOSE: Change to Hotkey char
    Private Sub lblHotkey_Change() Handles lblHotkey.TextChanged
        ' This also fires when Load or the chooser sets the label. During the initializing phase
        ' SetDirty ignores it.
        Call SetDirty()

    End Sub

    '' NAME: cmdChooseHotkeys_Click
    '' INPUT: Event given Hotkey to choose (ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) 
    '' RETURN: Set Hotkey
    '' PURPOSE: Set chosen Hotkey
    Private Sub cmdChooseHotkeys_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChooseHotkeys.Click
        On Error GoTo ErrHandler
        ' lastLineNumber is a progress marker shown in the error message, not a source line. Keep
        ' the values distinct when adding steps.
        Dim lastLineNumber As Integer = 2

        Dim result As MsgBoxResult
        Dim hotkeyKeystroke As New KeyStroke

        ' Clearing TopMost keeps this form from staying above the chooser dialog.
        TopMost = False

        hotkeyKeystroke = m_hotkeyKeystroke

        lastLineNumber = 4
        result = ChooseHotkey("QuickTextHotkeysPro", hotkeyKeystroke)

        lastLineNumber = 6
        ' m_hotkeyKeystroke and the label change only when the chooser returns Ok.
        If result = MsgBoxResult.Ok Then
            m_hotkeyKeystroke = hotkeyKeystroke
            lblHotkey.Text = hotkeyKeystroke.ToString

            lastLineNumber = 8
            SetDirty()
        End If

        Exit Sub

ErrHandler:
        YSUtil_MsgBox("Error occurred. lastLineNumber = " & lastLineNumber _
        & " Reason: " & Err.Description, MsgBoxResult.Ok, "QuickTextHotkeysPro.frmManagerHotKeys.cmdChooseHotkeys")

    End Sub

    '' NAME: ChooseHotkey
    '' INPUT: Calls to choose Hotkey (ByVal callerRegistryName As String, ByRef ioHotkey As KeyStroke) 
    '' RETURN: MsgBoxResult
    '' PURPOSE: Uses frmChooseHotkey to choose Hotkey
    Private Function ChooseHotkey(ByVal callerRegistryName As String, ByRef ioHotkey As KeyStroke) As MsgBoxResult
        Dim result As MsgBoxResult
        Dim form As New frmChooseHotkey
        Dim hotkeys As Collection(Of Object)

        ' Engine must be set before this runs. Any error here surfaces in the caller's ErrHandler.
        hotkeys = Engine.YSGetHotkeyList
        result = form.ShowChooseHotkey(callerRegistryName, ioHotkey, hotkeys)

        ' The chooser is disposed once its modal result is taken.
        form.Dispose()

        ChooseHotkey = result

    End Function

    '' NAME: frmManageHotkeys_Load
    '' INPUT: Event given to load Hotkey to form (ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    '' RETURN: Nothing
    '' PURPOSE: Choose and load Hotkey to form 
    Private Sub frmManageHotkeys_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrHandler
        Dim lastLineNumber As Integer = 2

        Dim strToInsert As String
        Dim hotKeySetting As String
        Dim placementWanted As String
        Dim strRTFToInsert As String
        Dim font As Font

        m_initializing = True

        YSUtil_SetTheme(Me)

        ' Unless OK completes, the reported result stays Cancel.
        m_result = MsgBoxResult.Cancel
        m_saving = False
        m_formClosing = False

        ' Set the strings with language specific values
        Call YSUtil_LoadLanguageStrings(m_langStrings, "QuickTextHotkeysPro")
        ' Runs before the stored hotkey is read, so the lblHotkey caption set here is then
        ' replaced by the stored keystroke.
        Call SetControlsWithLocalStrings()


        lastLineNumber = 4
        txtTitle.Text = GetSetting(YSUtil_GetAppTitle(), _
                                            "QuickTextHotkeysPro", _
                                            m_prefTitle, _
                                            YSUtil_GetHelpForControl(m_langStrings, "|Title"))
        lastLineNumber = 5

        'get RTF and display whereever possible
        strRTFToInsert = GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefRTFToInsert, "")

        lastLineNumber = 6
        ' Stored RTF wins. Plain text is used only when the stored RTF is empty or whitespace, and
        ' then TextToInsert, or localized help text if that is missing, fills the box.
        If strRTFToInsert.Trim <> String.Empty Then
            RichTextBoxEx1.Rtf = strRTFToInsert
            lastLineNumber = 7
        Else
            strToInsert = GetSetting(YSUtil_GetAppTitle(), _
                        "QuickTextHotkeysPro", _
                        m_prefTextToInsert, _
                        YSUtil_GetHelpForControl(m_langStrings, "|TextToInsert"))
            lastLineNumber = 8
            RichTextBoxEx1.Text = strToInsert
            lastLineNumber = 9
        End If

        lastLineNumber = 10
        ' This runs after the content is loaded, so the Calibri 11 black setting is applied over
        ' what was just loaded.
        font = New Font("Calibri", 11, FontStyle.Regular)
        RichTextBoxEx1.Font = font
        RichTextBoxEx1.ForeColor = Color.Black
        lastLineNumber = 30

        lastLineNumber = 32
        placementWanted = GetSetting(YSUtil_GetAppTitle(), _
                "QuickTextHotkeysPro", _
                 m_prefPlacementWanted, _
                 "Current Position")
        lastLineNumber = 34

        ' These strings must match the ones written in cmdOk_Click. Any other stored value selects
        ' Current Position.
        If placementWanted = "Subject" Then
            optPlacementSubjectWanted.Checked = True
        ElseIf placementWanted = "Current Position" Then
            optPlacementCurrentWanted.Checked = True
        ElseIf placementWanted = "Top Of Body" Then
            optPlacementTopWanted.Checked = True
        ElseIf placementWanted = "Bottom Of Body" Then
            optPlacementBottomWanted.Checked = True
        Else
            optPlacementCurrentWanted.Checked = True
        End If


        ' Booleans are stored as CStr output, "True" or "False". A stored value CBool cannot parse
        ' raises an error that jumps to ErrHandler and skips the rest of Load.
        chkToolbarButtonWanted.Checked = CBool(GetSetting(YSUtil_GetAppTitle(), _
                        "QuickTextHotkeysPro", _
                         "ToolbarButtonWanted", _
                         CStr(False)))

        chkSendEmailWanted.Checked = CBool(GetSetting(YSUtil_GetAppTitle(), _
                        "QuickTextHotkeysPro", _
                         "SendEmailWanted", _
                         CStr(False)))

        ChkAdoptFont.Checked = CBool(GetSetting(YSUtil_GetAppTitle(), _
                        "QuickTextHotkeysPro", _
                         m_prefAdoptFont, _
                         CStr(False)))

        chkPromptBeforeSend.Checked = CBool(GetSetting(YSUtil_GetAppTitle(), _
                        "QuickTextHotkeysPro", _
                         "PromptBeforeSend", _
                         CStr(False)))


        lastLineNumber = 36
        ' When no hotkey is stored, "0" is shown and passed to ConvertToKeystroke.
        hotKeySetting = GetSetting(YSUtil_GetAppTitle(), _
            "QuickTextHotkeysPro", _
            "HotkeyKeystroke", _
            CStr(0))

        lblHotkey.Text = hotKeySetting
        m_hotkeyKeystroke = ConvertToKeystroke(hotKeySetting)

        lastLineNumber = 38

        cmdOK.Enabled = False

        cboDateFormat.Items.Add("M/d/yy")
        cboDateFormat.Items.Add("d/M/yy")
        cboDateFormat.Items.Add("MM/dd/yy")
        cboDateFormat.Items.Add("dd/MM/yy")
        cboDateFormat.Items.Add("MMM dd, yyyy")
        cboDateFormat.Items.Add("dd MMM, yyyy")
        cboDateFormat.Items.Add("ddd, MMM dd, yyyy")
        cboDateFormat.Items.Add("ddd, dd MMM, yyyy")

        cboDateFormat.Items.Add("M/d/yyyy")
        cboDateFormat.Items.Add("d/M/yyyy")
        cboDateFormat.Items.Add("MM/dd/yyyy")
        cboDateFormat.Items.Add("dd/MM/yyyy")
        cboDateFormat.Items.Add("yyyy/MM/dd")
        cboDateFormat.Items.Add("yyyy")
        cboDateFormat.Items.Add("MM")
        cboDateFormat.Items.Add("MMM")
        cboDateFormat.Items.Add("MMMM")
        cboDateFormat.Items.Add("dd")
        cboDateFormat.Items.Add("ddd")
        cboDateFormat.Items.Add("dddd")

        ' Text is assigned directly, so a stored format that is not in the list is still shown and
        ' saved back unchanged.
        cboDateFormat.Text = GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "DateFormat", "MM/dd/yyyy")

        cboTimeFormat.Items.Add("h:mm:ss tt")
        cboTimeFormat.Items.Add("hh:mm:ss tt")
        cboTimeFormat.Items.Add("h:mm tt")
        cboTimeFormat.Items.Add("hh:mm tt")
        cboTimeFormat.Items.Add("H:mm:ss")
        cboTimeFormat.Items.Add("HH:mm:ss")
        cboTimeFormat.Items.Add("H:mm")
        cboTimeFormat.Items.Add("HH:mm")
        cboTimeFormat.Text = GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "TimeFormat", "h:mm tt")
        NumMonth.Value = GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "DateMonthMod", "0")
        NumDay.Value = GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "DateDayMod", "0")
        NumYear.Value = GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "DateYearMod", "0")

        ' BtnRenameAdd_Click relies on each item starting with its tag up to the first ">". The
        ' date and time items must keep the exact text "<Date;date format>" and "<Time;time
        ' format>".
        cboKeyword.Items.Add("<Date;date format> - insert the date using current format as part of the text")
        cboKeyword.Items.Add("<Time;time format> - insert the time using current format as part of the text")
        cboKeyword.Items.Add("<FirstName> - insert the first name as part of the text using Name List")
        cboKeyword.Items.Add("<LastName> - insert the last name as part of the text using Name List")
        cboKeyword.Items.Add("<FullName> - insert the full name as part of the text using Name List")
        cboKeyword.Items.Add("<UserFirstName> - insert the current user first name as part of the text using Name List")
        cboKeyword.Items.Add("<UserLastName> - insert the current user last name as part of the text using Name List")
        cboKeyword.Items.Add("<UserFullName> - insert the current user full name as part of the text using Name List")
        cboKeyword.Items.Add("<UserInputDialog;> - insert the text from a pop up dialog. Add dialog default text after semicolon")
        cboKeyword.Text = "<Date;date format> - insert the date using current format as part of the text"

        YSUtil_CenterForm(Me)

        cmdOK.Enabled = False

        ' Change events raised during Load, or within 500 ms after it, are ignored by SetDirty.
        ' Only the first timer tick clears m_initializing.
        m_InitializingTimer.Interval = 500
        m_InitializingTimer.Start()


        Exit Sub

ErrHandler:
        YSUtil_MsgBox("Error occurred. lastLineNumber = " & lastLineNumber _
        & "  Reason: " & Err.Description, MsgBoxResult.Ok, "QuickTextHotkeysPro.frmManageKeys.FormLoad")
    End Sub

#End Region
#Region "Event Handlers and GUI"
    '-- Private helper methods -----------------------------------------

    '' NAME: SetDirty
    '' INPUT: NIL
    '' RETURN: Nothing
    '' PURPOSE: Set changes 
    Private Sub SetDirty()
        ' OK is enabled only here, and only after the initializing phase has ended.
        If m_initializing = False Then
            cmdOK.Enabled = True
        End If

    End Sub

    '' NAME: cmdCancel_Click
    '' INPUT: Close form (ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    '' RETURN: Nothing
    '' PURPOSE: Close form
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        Me.Close()

    End Sub

    '' NAME: cmdOk_Click
    '' INPUT: Saves form (ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    '' RETURN: Nothing
    '' PURPOSE: Save form
    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim placementWanted As String
        Dim hotK As String
        Dim lastLineNumber As Integer = 2
        On Error GoTo ErrHandler

        If Me.txtTitle.TextLength = 0 Then
            MsgBox("Please give the hotkey a title.", , "Quick Text Hotkeys Pro")
            ' The form stays open; its OK result is set only once the rule is saved.
            Me.DialogResult = Windows.Forms.DialogResult.None
            Exit Sub
        ElseIf RichTextBoxEx1.Text = "" Then
            MsgBox(YSUtil_GetHelpForControl(m_langStrings, "|M0040"), , "Quick Text Hotkeys Pro")
            Exit Sub
        ElseIf lblHotkey.Text = "" Then
            MsgBox("A hotkey must be chosen.", , "Quick Text Hotkeys Pro")
            Exit Sub
        Else
            lastLineNumber = 4
            SaveSetting(YSUtil_GetAppTitle(), _
                        "QuickTextHotkeysPro", _
                        m_prefTitle, _
                        Me.txtTitle.Text)

            lastLineNumber = 6
            ' Both plain text and RTF are saved. Load reads the RTF first and falls back to the
            ' plain text.
            SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefTextToInsert, RichTextBoxEx1.Text)

            lastLineNumber = 8
            SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefRTFToInsert, RichTextBoxEx1.Rtf)
            lastLineNumber = 8
            ' These values are read back by the string comparisons in Load, so renaming one breaks
            ' the round trip.
            If optPlacementSubjectWanted.Checked Then
                placementWanted = "Subject"
            ElseIf optPlacementCurrentWanted.Checked Then
                placementWanted = "Current Position"
            ElseIf optPlacementTopWanted.Checked Then
                placementWanted = "Top Of Body"
            ElseIf optPlacementBottomWanted.Checked Then
                placementWanted = "Bottom Of Body"
            Else
                placementWanted = "Current Position"
            End If

            SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefPlacementWanted, placementWanted)

            lastLineNumber = 10

            SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "ToolbarButtonWanted", CStr(chkToolbarButtonWanted.Checked))

            SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "SendEmailWanted", CStr(chkSendEmailWanted.Checked))
            SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefAdoptFont, CStr(ChkAdoptFont.Checked))
            SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "PromptBeforeSend", CStr(chkPromptBeforeSend.Checked))

            SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "DateFormat", cboDateFormat.Text)
            SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "TimeFormat", cboTimeFormat.Text)

            ' Offsets are stored as decimal strings, for example "-3".
            SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "DateMonthMod", NumMonth.Value.ToString)
            SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "DateDayMod", NumDay.Value.ToString)
            SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "DateYearMod", NumYear.Value.ToString)

            ' hotK is read before the new keystroke is written, so the comparison below sees the
            ' old stored value. Value names are case-sensitive in some settings stores, so Load
            ' reads it under the same spelling, "HotkeyKeystroke".
            hotK = GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "HotkeyKeystroke", "F5")
            lastLineNumber = 12
            ' When there is no keystroke, no hotkey value is written.
            If (m_hotkeyKeystroke IsNot Nothing) Then
                SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "HotkeyKeystroke", m_hotkeyKeystroke.ToString)
            End If
            lastLineNumber = 14

            If m_hotkeyKeystroke IsNot Nothing AndAlso hotK <> m_hotkeyKeystroke.ToString Then
                MsgBox(YSUtil_GetHelpForControl(m_langStrings, "|M0020"), , YSUtil_GetHelpForControl(m_langStrings, "|M0019"))
            End If

        End If

        ' AllDone is raised with Ok before Close. Because m_saving is set, the FormClosing pass
        ' started by Close neither prompts nor raises AllDone a second time.
        m_saving = True
        ' The OK result is set here rather than on the button, so that the close it starts comes
        ' after the save on every WinForms (Mono closes as soon as a button sets the result).
        Me.DialogResult = Windows.Forms.DialogResult.OK
        m_result = MsgBoxResult.Ok
        RaiseEvent AllDone(m_result)

        If m_formClosing = False Then
            Me.Close()
        End If
        m_saving = False

        Exit Sub

ErrHandler:
        YSUtil_MsgBox("Error occurred. lastLineNumber = " & lastLineNumber _
        & " Reason: " & Err.Description, MsgBoxResult.Ok, "QuickTextHotkeysPro.frmManageHotkeys.cmdOK")
    End Sub

    '' NAME: SetControlsWithLocalStrings
    '' INPUT: None
    '' RETURN: Nothing
    '' PURPOSE: Sets the captions of the controls with language specific strings
    Private Sub SetControlsWithLocalStrings()

        Me.Text = YSUtil_GetHelpForControl(m_langStrings, "|Form")
        Label2.Text = YSUtil_GetHelpForControl(m_langStrings, "|A1000")
        Label5.Text = YSUtil_GetHelpForControl(m_langStrings, "|A1003")
        lblHotkey.Text = YSUtil_GetHelpForControl(m_langStrings, "|Hotkey")
        cmdChooseHotkeys.Text = YSUtil_GetHelpForControl(m_langStrings, "|ChooseHotkey")
        cmdOK.Text = YSUtil_GetHelpForControl(m_langStrings, "|Ok")
        cmdCancel.Text = YSUtil_GetHelpForControl(m_langStrings, "|Cancel")

    End Sub

    '' NAME: frmManageHotkeys_KeyPress
    '' INPUT: Escape key (ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs)
    '' RETURN: Nothing
    '' PURPOSE: Close form on Escape key
    Private Sub frmManageHotkeys_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' Escape arrives as character 27 and goes through cmdCancel_Click. The resulting Close
        ' leads to the save prompt in FormClosing when there are unsaved edits.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = System.Windows.Forms.Keys.Escape Then
            cmdCancel_Click(cmdCancel, New System.EventArgs())
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    '' NAME: C1Editor1_KeyDown
    '' INPUT: Enter key pressed  (ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    '' RETURN: Nothing 
    '' PURPOSE: Replaces Enter with Shift+Enter and marks changes
    Private Sub C1Editor1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Select Case e.KeyData

            Case Keys.Enter

                If Not e.Shift Then
                    e.Handled = True
                    SendKeys.Send("+{ENTER}")
                End If
        End Select
        Call SetDirty()

    End Sub

    '' NAME: RichTextBoxEx1_TextChanged
    '' INPUT: No input (ByVal sender As System.Object, ByVal e As System.EventArgs) 
    '' RETURN: Nothing 
    '' PURPOSE: Marks changes to the text
    Private Sub RichTextBoxEx1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RichTextBoxEx1.TextChanged
        Call SetDirty()

    End Sub

    '' NAME: chkSendEmailWanted_CheckedChanged
    '' INPUT: Email Send checked status (ByVal sender As System.Object, ByVal e As System.EventArgs)
    '' RETURN: Nothing
    '' PURPOSE: Changes settings of Email Send checked status
    Private Sub chkSendEmailWanted_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSendEmailWanted.CheckedChanged
        Call SetDirty()

    End Sub

    '' NAME: BtnRenameAdd_Click
    '' INPUT: Add format and selected keyword (ByVal sender As System.Object, ByVal e As System.EventArgs)
    '' RETURN: keyword and format inserted at cursor point.
    '' PURPOSE: This function adds format and selected keyword for user
    Private Sub BtnRenameAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRenameAdd.Click


        Dim sorceText As String = String.Empty
        Dim dateSorceText As String = String.Empty
        ' Each keyword item is reduced to the text up to its first ">". For example, "<FirstName>
        ' - insert..." becomes "<FirstName>", and the Case labels below must match that exactly.
        sorceText = SplitKeyword(cboKeyword.Text)
        Select Case sorceText

            Case "<Date;date format>"
                Dim cboDateFormatText As String = Me.cboDateFormat.Text
                ' The designer limits the offset controls to -999..999. A value of 0 means no
                ' offset part is added, and a month of 2 gives ";Month=2".
                If Me.NumMonth.Value <> 0 Then
                    dateSorceText = ";Month=" & NumMonth.Value.ToString
                End If

                If Me.NumDay.Value <> 0 Then
                    dateSorceText &= ";Day=" & NumDay.Value.ToString
                End If


                If Me.NumYear.Value <> 0 Then
                    dateSorceText &= ";Year=" & NumYear.Value.ToString
                End If

                ' This cuts "<Date;date format>" down to "<Date", and the chosen format is then
                ' appended.
                sorceText = SplitSemicolon(sorceText)

                ' Worked example: "<Date" with format "MM/dd/yyyy" and a year offset of 1 becomes
                ' "<Date;MM/dd/yyyy;Year=1>".
                sorceText = sorceText & ";" & cboDateFormatText & dateSorceText & ">"

            Case "<Time;time format>"

                Dim cboTimeFormatText As String = Me.cboTimeFormat.Text
                sorceText = SplitSemicolon(sorceText)

                ' Worked example: "<Time" with "h:mm tt" becomes "<Time;h:mm tt>".
                sorceText = sorceText & ";" & cboTimeFormatText & ">"
            ' Keywords other than date and time are inserted as their bare tag, such as
            ' "<UserInputDialog;>".
            Case Else

        End Select


        ' Paste inserts at the caret and replaces any selection. Whatever the clipboard held
        ' before is overwritten, and the clipboard is left empty.
        Clipboard.SetText(sorceText)
        RichTextBoxEx1.Paste()
        Clipboard.Clear()

    End Sub

    '' NAME: SplitKeyword
    '' INPUT: Keyword of Date and Time (Private Function SplitKeyword(ByVal SorceText As String) As String)
    '' RETURN: keyword text inserted.
    '' PURPOSE: This function adds keyword for user
    Private Function SplitKeyword(ByVal SorceText As String) As String


        Dim returnVal As String = String.Empty
        Dim return_array() As String

        ' If the text has no ">", the whole text is returned with ">" appended. For example, "abc"
        ' gives "abc>" and an empty string gives ">".
        return_array = SorceText.Split(">"c)
        returnVal = return_array(0) & ">"

        Return returnVal
    End Function

    '' NAME: SplitSemicolon
    '' INPUT: Format of Date and Time (Private Function SplitSemicolon(ByVal SorceText As String) As String)
    '' RETURN: Format of Date and Time returned
    '' PURPOSE: This function returns format of Date and Time
    Private Function SplitSemicolon(ByVal SorceText As String) As String

        Dim returnVal As String = String.Empty
        Dim return_array() As String

        ' Returns the text before the first semicolon, or the whole text if there is none.
        return_array = SorceText.Split(";"c)
        returnVal = return_array(0)

        Return returnVal
    End Function

    '' NAME: frmManageHotkeys_FormClosing
    '' INPUT: Form closing (ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
    '' RETURN: Close form
    '' PURPOSE: This function closes form
    Private Sub frmManageHotkeys_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing


        On Error GoTo ErrHandler
        Dim result As MsgBoxResult

        ' m_saving is True only while cmdOk_Click runs its own Me.Close. That call raises this
        ' event again, and the flag makes that pass skip the save prompt and the second AllDone.
        If m_saving = False Then

            ' An enabled OK button serves as the dirty flag. The prompt appears only after
            ' SetDirty has run outside the initializing phase.
            If cmdOK.Enabled = True Then
                result = MsgBox("Save changes?", MsgBoxStyle.YesNoCancel, "Quick Text Hotkeys Pro")

                If result = MsgBoxResult.No Then
                    m_result = MsgBoxResult.Cancel
                    RaiseEvent AllDone(m_result)

                ElseIf result = MsgBoxResult.Yes Then
                    ' Setting m_formClosing makes cmdOk_Click skip its own Me.Close, because a
                    ' close is already under way. The form then closes when this handler returns
                    ' without setting e.Cancel.
                    m_formClosing = True
                    cmdOk_Click(Me, New System.EventArgs())
                    ' A rule that OK refuses, such as one without a title, keeps the form open
                    ' with its edits.
                    If m_result <> MsgBoxResult.Ok Then
                        m_formClosing = False
                        e.Cancel = True
                    End If

                Else
                    ' Choosing Cancel in the prompt keeps the form open with every edit intact.
                    e.Cancel = True

                End If

            Else
                m_result = MsgBoxResult.Cancel
                RaiseEvent AllDone(m_result)

            End If
        End If

        ' This is set on every pass through FormClosing, including when the close is canceled.
        QuickTextHotkeysShared.GlobalShared.m_GridRefresh = True
        ' The strings are released only once the form really closes; OK and a canceled close still use them.
        If Not e.Cancel Then m_langStrings = Nothing

        Exit Sub
ErrHandler:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxResult.Ok, "QuickTextHotkeysPro.frmEditRule.FormClosing")
    End Sub

    '' NAME: chkPromptBeforeSend_CheckedChanged
    '' INPUT: Prompt before sending (ByVal sender As System.Object, ByVal e As System.EventArgs) 
    '' RETURN: Nothing
    '' PURPOSE: Enables prompt before sending function
    Private Sub chkPromptBeforeSend_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkPromptBeforeSend.CheckedChanged
        Call SetDirty()

    End Sub

    '' NAME: ChkAdoptFont_CheckedChanged
    '' INPUT: Clear formatting, causing the inserted text to adopt the current font (ByVal sender As System.Object, ByVal e As System.EventArgs)
    '' RETURN: Nothing
    '' PURPOSE: Clear formatting, causing the inserted text to adopt the current font.
    Private Sub ChkAdoptFont_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkAdoptFont.CheckedChanged
        Call SetDirty()

    End Sub

    '' NAME: m_InitializingTimer_Tick
    '' INPUT: Timer tick (ByVal sender As System.Object, ByVal e As System.EventArgs)
    '' RETURN: Nothing
    '' PURPOSE: Stops the timer and ends the initializing phase
    Private Sub m_InitializingTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles m_InitializingTimer.Tick
        ' Stopping here makes the timer fire only once per Load.
        m_InitializingTimer.Stop()
        m_initializing = False

    End Sub

    '' NAME: cboKeyword_SelectedItemChanged
    '' INPUT: a combo box with the selected keyword (ByVal sender As System.Object, ByVal e As System.EventArgs)
    '' RETURN: Nothing
    '' PURPOSE: combo boxes with selected keyword
    Private Sub cboKeyword_SelectedItemChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboKeyword.SelectedItemChanged


    End Sub

    ''' <summary>
    ''' Declared WithEvents so the Handles clause on the Tick handler binds. It is created with the
    ''' form and started in Load.
    ''' </summary>
    Private WithEvents m_InitializingTimer As System.Windows.Forms.Timer = New System.Windows.Forms.Timer


#End Region

End Class
