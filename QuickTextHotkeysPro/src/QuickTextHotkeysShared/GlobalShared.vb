' Manages numbered text-hotkey rules stored through the Visual Basic GetSetting/SaveSetting
' registry functions. It also turns saved keystroke strings into hook keystrokes, exports a names
' table to XML and derives first and last names from an email string. Rules are numbered 1 to the
' HotkeyCount value, and each rule's settings sit under a key name plus its number. The same key
' names without a number hold one draft rule. The frmManageHotkeys dialog is opened while that
' draft is in place. AddRule seeds the draft and appends it as a new rule, and LoadEdit copies a
' rule into the draft and writes it back after the dialog returns OK.
Imports System.Windows.Forms
Imports ElnetoShared
Imports ElnetoInterfaceEngine


Namespace QuickTextHotkeysShared
Public Module GlobalShared

    Public m_host As Object
    Public m_NamesTable As DataTable

    ''' <summary>
    ''' Like the other m_pref key names, the bare name is the draft rule's key, and the name plus a
    ''' rule number is that rule's key, so rule 2's send flag is "SendEmailWanted2".
    ''' </summary>
    Public Const m_prefSendEmailWanted As String = "SendEmailWanted"
    Public Const m_prefPromptBeforeSend As String = "PromptBeforeSend"

    ''' <summary>
    ''' Every setting in this module is read and written under this section, with
    ''' CYSUtil.YSUtil_GetAppTitle as the application name, so all rules share one registry area.
    ''' </summary>
    Public Const m_section As String = "QuickTextHotkeysPro"

    Public Const m_friendlyName As String = "Quick Text Hotkeys Pro"

    ''' <summary>
    ''' The title key doubles as the rule's identity: FindRule finds a rule by comparing its text
    ''' against "Title1", "Title2" and so on.
    ''' </summary>
    Public Const m_prefTitle As String = "Title"
    ''' <summary>
    ''' Holds the number of committed rules, stored as text. It must parse as an Integer, or
    ''' FindRule and AddRule fall into their error handlers.
    ''' </summary>
    Public Const m_prefHotkeyCount As String = "HotkeyCount"
    Public Const m_prefHotkeyKeystroke As String = "HotkeyKeystroke"
    Public Const m_prefDateFormat As String = "DateFormat"
    Public Const m_prefTimeFormat As String = "TimeFormat"
    Public Const m_prefDateMonthMod As String = "DateMonthMod"
    Public Const m_prefDateDayMod As String = "DateDayMod"
    Public Const m_prefDateYearMod As String = "DateYearMod"
    Public Const m_prefTextToInsert As String = "TextToInsert"
    Public Const m_prefRTFToInsert As String = "RTFToInsert"
    Public Const m_prefPlacementWanted As String = "PlacementWanted"
    Public Const m_prefToolbarButtonWanted As String = "ToolbarButtonWanted"
    ''' <summary>
    ''' These four names are not used as keys in this module. AddRule compares a requested title
    ''' against them to pick a preset template, and the chosen name is then saved as the rule's
    ''' title.
    ''' </summary>
    Public Const m_prefAcknowledgedButton As String = "Acknowledged Button"
    Public Const m_prefThanksButton As String = "Thanks Button"
    Public Const m_prefDateTimeButton As String = "Date Time Button"
    Public Const m_prefAutoSalutation As String = "Auto Salutation"
    Public Const m_prefEnableAutoSalutationOnReply As String = "EnableAutoSalutationOnReply"
    Public Const m_prefAdoptFont As String = "AdoptFont"
    Public Const m_prefEditHotkeyKeystroke As String = "EditHotKeyKeystroke"
    Public Const m_prefEnableEditHotkey As String = "EnableEditHotkey"

    ''' <summary>
    ''' Handed to each frmManageHotkeys dialog that AddRule and LoadEdit open.
    ''' </summary>
    Public m_engine As IEngineAPI

    Public m_GridRefresh As Boolean

    ''' <summary>
    ''' Returns the number of the first rule whose stored title exactly equals RuleTitle, or 0 when
    ''' no rule matches. For example, with a count of 3 and "Title2" equal to RuleTitle, the result
    ''' is 2. The comparison is case-sensitive.
    ''' </summary>
    Public Function FindRule(ByVal RuleTitle As String) As Integer
        On Error GoTo ErrHandler
        Dim TotalRules As Integer
        ' A missing count reads as "0", which makes the loop run zero times and return 0.
        TotalRules = Integer.Parse(GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefHotkeyCount, "0"))
        For i = 1 To TotalRules
            Dim Title As String
            ' A missing title key reads as the placeholder text, so a RuleTitle equal to that
            ' placeholder matches the first rule number that has no title stored.
            Title = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefTitle & i.ToString, "Put Short Descriptive Title Here")
            If RuleTitle = Title Then Return i
        Next
        Return 0
' After showing the message, the function ends without a Return, so it yields the Integer default
' 0, the same value as "not found".
ErrHandler:
        CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxResult.Ok, "QuickTextHotkeysPro.FindRule")
    End Function

    ''' <summary>
    ''' Parses text such as "Ctrl-Shift-F5" into modifier flags and a Keys value. Because the
    ''' parameter is ByRef, the caller's string is left with only the key name, "F5" in this
    ''' example.
    ''' </summary>
    Public Function ConvertToKeystroke(ByRef mySavedKeystroke As String) As Global.HookLibrary.KeyStroke
        Dim newKeystroke As New Global.HookLibrary.KeyStroke
        newKeystroke.Alt = False
        newKeystroke.Ctrl = False
        newKeystroke.Shift = False
        ' Replace removes every occurrence of the prefix, so the order of the three checks does
        ' not matter: "Shift-Alt-A" and "Alt-Shift-A" both give Alt and Shift set with key "A".
        If mySavedKeystroke.Contains("Alt-") Then
            newKeystroke.Alt = True
            mySavedKeystroke = mySavedKeystroke.Replace("Alt-", "")
        End If
        If mySavedKeystroke.Contains("Ctrl-") Then
            newKeystroke.Ctrl = True
            mySavedKeystroke = mySavedKeystroke.Replace("Ctrl-", "")
        End If
        If mySavedKeystroke.Contains("Shift-") Then
            newKeystroke.Shift = True
            mySavedKeystroke = mySavedKeystroke.Replace("Shift-", "")
        End If
        ' KeysConverter parses the text that remains. A name it does not recognise throws, and
        ' with no handler here the exception goes to the caller.
        Dim c As New KeysConverter
        newKeystroke.KeyCode = c.ConvertFromString(mySavedKeystroke)
        Return newKeystroke
    End Function

    ''' <summary>
    ''' Builds a rule in the draft keys, then appends it as rule HotkeyCount + 1. When JustAdd is
    ''' True the rule is committed directly with preset values. When JustAdd is False the rule is
    ''' committed only if the frmManageHotkeys dialog closes with OK.
    ''' </summary>
    Public Sub AddRule(ByVal Title As String, ByVal JustAdd As Boolean)
        Dim HaveChanges As Boolean
        Dim TotalRules As Integer
        Dim s As String
        Dim rtfCode As String = String.Empty
        On Error GoTo ErrHandler
        ' An empty title gets the default name "Rule N+1": with 4 rules stored, the draft is
        ' titled "Rule 5". The empty Title then falls to Case Else below.
        If Title.Length = 0 Then
            TotalRules = Integer.Parse(GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefHotkeyCount, "0"))
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefTitle, "Rule " & (TotalRules + 1).ToString)
        Else
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefTitle, Title)
        End If
        ' Blank text and F5 are written before the Select, so Case Else starts from an empty text
        ' and an F5 hotkey instead of a previous draft's values.
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefTextToInsert, "")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefHotkeyKeystroke, "F5")
        ' The title must match one of the four preset names exactly to get a template. Any other
        ' title, including the generated "Rule N" name, takes Case Else.
        Select Case Title
            Case m_prefAcknowledgedButton
                rtfCode = "{\rtf1\ansi\ansicpg1252\deff0\nouicompat{\fonttbl{\f0\fnil\fcharset0 Calibri;}}" & vbNewLine
                rtfCode = rtfCode + "{\*\generator Riched20 16.0.11929}\viewkind4\uc1 " & vbNewLine
                ' Tokens in angle brackets, such as <FirstName> and <Date;MM/dd/yyyy>, are stored
                ' verbatim in both the RTF and the plain-text versions. Nothing in this module
                ' expands them.
                rtfCode = rtfCode + "\pard\f0\fs23\lang1033 Dear <FirstName>,\par" & vbNewLine
                rtfCode = rtfCode + "This email is to confirm that I have received this email on <Date;MM/dd/yyyy>.\par" & vbNewLine
                rtfCode = rtfCode + "\par" & vbNewLine
                rtfCode = rtfCode + "regards,\par" & vbNewLine
                rtfCode = rtfCode + "<UserFullName>\par" & vbNewLine
                rtfCode = rtfCode + "\par" & vbNewLine
                rtfCode = rtfCode + "}" & vbNewLine
                s = "Dear <FirstName>,"
                s = s + vbNewLine + "This email is to confirm that I have received this email on <Date;MM/dd/yyyy>."
                s = s + vbNewLine + "regards,"
                s = s + vbNewLine + "<UserFullName>"
                SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefTextToInsert, s)
                SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefRTFToInsert, rtfCode)
                ' A direct add gets a distinct preset hotkey per template (Ctrl-F5, Shift-F5,
                ' Alt-F5, Ctrl-F6). Through the dialog path, the keystroke stays at the F5 written
                ' above.
                If JustAdd = True Then
                    SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefHotkeyKeystroke, "Ctrl-F5")
                    SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefAdoptFont, "True")
                    SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefPlacementWanted, "Current Position")
                    SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefSendEmailWanted, "False")
                    SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefPromptBeforeSend, "False")
                End If
            Case m_prefThanksButton
                rtfCode = "{\rtf1\ansi\ansicpg1252\deff0\nouicompat\deflang1033{\fonttbl{\f0\fnil\fcharset0 Calibri;}}" & vbNewLine
                rtfCode = rtfCode + "{\*\generator Riched20 16.0.11929}\viewkind4\uc1 " & vbNewLine
                rtfCode = rtfCode + "\pard\f0\fs23\lang1033 Dear <FirstName>,\par" & vbNewLine
                rtfCode = rtfCode + "\pard\fs23 Thank you\par" & vbNewLine
                rtfCode = rtfCode + "\par" & vbNewLine
                rtfCode = rtfCode + "Sincerely,\par" & vbNewLine
                rtfCode = rtfCode + "<UserFullName>\par" & vbNewLine
                rtfCode = rtfCode + "}" & vbNewLine
                s = "Dear <FirstName>"
                s = s + vbNewLine
                s = s + vbNewLine + "Thank you"
                s = s + vbNewLine
                s = s + vbNewLine + "Sincerely,"
                s = s + vbNewLine + "<UserFullName>"
                SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefTextToInsert, s)
                SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefRTFToInsert, rtfCode)
                If JustAdd = True Then
                    SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefHotkeyKeystroke, "Shift-F5")
                    SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefAdoptFont, "True")
                    SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefPlacementWanted, "Current Position")
                    SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefSendEmailWanted, "False")
                    SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefPromptBeforeSend, "False")
                End If
            Case m_prefDateTimeButton
                rtfCode = "{\rtf1\ansi\ansicpg1252\deff0\nouicompat\deflang1033{\fonttbl{\f0\fnil\fcharset0 Calibri;}}" & vbNewLine
                rtfCode = rtfCode + "{\*\generator Riched20 16.0.11328}\viewkind4\uc1 " & vbNewLine
                rtfCode = rtfCode + "\pard\f0\fs23 Date: <Date;MM/dd/yyyy> <Time;HH:mm tt>\par" & vbNewLine
                rtfCode = rtfCode + "}" & vbNewLine
                s = "Date: <Date;MM/dd/yyyy> <Time;HH:mm tt>"
                SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefTextToInsert, s)
                SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefRTFToInsert, rtfCode)
                If JustAdd = True Then
                    SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefHotkeyKeystroke, "Alt-F5")
                    SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefAdoptFont, "True")
                    SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefPlacementWanted, "Current Position")
                    SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefSendEmailWanted, "False")
                    SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefPromptBeforeSend, "False")
                End If
            Case m_prefAutoSalutation
                rtfCode = "{\rtf1\ansi\ansicpg1252\deff0\nouicompat\deflang1033{\fonttbl{\f0\fnil\fcharset0 Calibri;}}" & vbNewLine
                rtfCode = rtfCode + "{\*\generator Riched20 16.0.11929}\viewkind4\uc1 " & vbNewLine
                rtfCode = rtfCode + "\pard\fs23 Dear Mr./Ms. <FullName>\par" & vbNewLine
                rtfCode = rtfCode + "\par" & vbNewLine
                rtfCode = rtfCode + "}" & vbNewLine
                ' The salutation template has content only in its RTF form. Its plain-text version
                ' is saved empty.
                s = ""
                SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefTextToInsert, s)
                SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefRTFToInsert, rtfCode)
                If JustAdd = True Then
                    SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefHotkeyKeystroke, "Ctrl-F6")
                    SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefAdoptFont, "True")
                    SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefPlacementWanted, "Current Position")
                    SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefSendEmailWanted, "False")
                    SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefPromptBeforeSend, "False")
                End If
            ' The default case writes only an empty RTF body and the two send flags. Adopt font,
            ' placement, toolbar button and the date and time fields keep whatever values the
            ' draft keys last held.
            Case Else
                rtfCode = "{\rtf1\ansi\ansicpg1252\deff0\nouicompat\deflang1033{\fonttbl{\f0\fnil\fcharset0 Calibri;}}{\*\generator Riched20 10.0.18362}\viewkind4\uc1\pard\fs23\par}"
                SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefRTFToInsert, rtfCode)
                SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefSendEmailWanted, "False")
                SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefPromptBeforeSend, "False")
        End Select
        ' The modal dialog runs while the draft keys hold the seeded rule. Only an OK result lets
        ' the commit below run.
        If JustAdd = False Then
            Dim frmManage As New frmManageHotkeys
            frmManage.Engine = m_engine
            frmManage.ShowDialog()
            If frmManage.DialogResult = DialogResult.OK Then HaveChanges = True
            frmManage.Dispose()
        End If
        ' A direct add commits with no dialog. A cancelled dialog leaves the count unchanged and
        ' writes no numbered keys, although the draft keys keep the seeded values.
        If HaveChanges = True Or JustAdd = True Then
            TotalRules = Integer.Parse(GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefHotkeyCount, "0"))
            ' The new rule's number is the current count plus one: with a count of 4, every key
            ' below is written with the suffix "5".
            TotalRules = TotalRules + 1
            ' 1. update hotkey title
            s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefTitle, "")
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefTitle & TotalRules.ToString, s)
            ' 2. update hotkey Text To Insert
            s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefTextToInsert, "")
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefTextToInsert & TotalRules.ToString, s)
            ' 3. update hotkey RTF To Insert
            s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefRTFToInsert, "")
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefRTFToInsert & TotalRules.ToString, s)
            ' 4. update hotkey Adopt Font
            s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefAdoptFont, "False")
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefAdoptFont & TotalRules.ToString, s)
            ' 5. update hotkey Placement Wanted
            s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefPlacementWanted, "Current Position")
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefPlacementWanted & TotalRules.ToString, s)
            ' 6. update Toobar button
            s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefToolbarButtonWanted, "False")
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefToolbarButtonWanted & TotalRules.ToString, s)
            ' 7. update Send Email
            s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefSendEmailWanted, "False")
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefSendEmailWanted & TotalRules.ToString, s)
            ' 8. update Prompt Before Send
            s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefPromptBeforeSend, "False")
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefPromptBeforeSend & TotalRules.ToString, s)
            'Put the rest of the setting here.  The reason for this is if the latest setting does not save the previous
            'then this code will take whatever it left in the registry and move forward with that.
            ' 22. update hotkey Keystroke
            s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefHotkeyKeystroke, "F5")
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefHotkeyKeystroke & TotalRules.ToString, s)
            ' 23. update hotkey date format
            s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefDateFormat, "MM/dd/yyyy")
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefDateFormat & TotalRules.ToString, s)
            ' 24. update hotkey time format
            s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefTimeFormat, "h:mm tt")
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefTimeFormat & TotalRules.ToString, s)
            ' 25. update hotkey date month modification
            s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefDateMonthMod, "0")
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefDateMonthMod & TotalRules.ToString, s)
            ' 26. update hotkey date day modification
            s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefDateDayMod, "0")
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefDateDayMod & TotalRules.ToString, s)
            ' 27. update hotkey date year modification
            s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefDateYearMod, "0")
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefDateYearMod & TotalRules.ToString, s)
            ' The count is written last, so an error in any earlier copy leaves the count
            ' unchanged. The next add then reuses the same number and overwrites the partly
            ' written keys.
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefHotkeyCount, TotalRules.ToString())
        End If
        Exit Sub
ErrHandler:
        ' An error reached after some SaveSetting calls leaves the draft keys, and any numbered
        ' keys already written, as they stood at that point.
        CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxResult.Ok, "QuickTextHotkeysPro.AddRule")
    End Sub

    ''' <summary>
    ''' Edits an existing rule in place. It copies the rule's numbered keys into the draft keys,
    ''' opens the dialog, and on OK copies the draft back under the same number. It returns False
    ''' only when an error reaches the handler.
    ''' </summary>
    Public Function LoadEdit(ByVal index As Integer) As Boolean
        On Error GoTo ErrHandler
        Dim s As String
        Dim editIndex As Integer
        ' A number of 0 or less does nothing and still returns True, so a 0 result from FindRule
        ' passed straight in is a silent no-op.
        If index > 0 Then
            ' These reads use the same keys and defaults as the commit block in AddRule. A rule
            ' missing some keys is therefore loaded with the values AddRule would give.
            s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefTitle & index.ToString, "")
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefTitle, s)
            s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefTextToInsert & index.ToString, "")
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefTextToInsert, s)
            s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefRTFToInsert & index.ToString, "")
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefRTFToInsert, s)
            s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefAdoptFont & index.ToString, "False")
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefAdoptFont, s)
            s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefPlacementWanted & index.ToString, "Current Position")
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefPlacementWanted, s)
            s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefToolbarButtonWanted & index.ToString, "False")
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefToolbarButtonWanted, s)
            s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefSendEmailWanted & index.ToString, "False")
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefSendEmailWanted, s)
            s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefPromptBeforeSend & index.ToString, "False")
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefPromptBeforeSend, s)
            s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefDateFormat & index.ToString, "MM/dd/yyyy")
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefDateFormat, s)
            s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefTimeFormat & index.ToString, "h:mm tt")
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefTimeFormat, s)
            s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefDateMonthMod & index.ToString, "0")
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefDateMonthMod, s)
            s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefDateDayMod & index.ToString, "0")
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefDateDayMod, s)
            s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefDateYearMod & index.ToString, "0")
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefDateYearMod, s)
            s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefHotkeyKeystroke & index.ToString, "F5")
            SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefHotkeyKeystroke, s)
            Dim frmManage As New frmManageHotkeys
            frmManage.Engine = m_engine
            frmManage.ShowDialog()
            ' The rule keeps its number and the count is not touched, so editing never adds or
            ' removes rules. A cancel leaves the numbered keys unchanged, while the draft keys
            ' still hold the loaded copy.
            If frmManage.DialogResult = DialogResult.OK Then
                ' editIndex is only a copy of index. Every write below goes back to the slot the
                ' rule was read from.
                editIndex = index
                s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefTitle, "")
                SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefTitle & editIndex.ToString, s)
                s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefTextToInsert, "")
                SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefTextToInsert & editIndex.ToString, s)
                s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefRTFToInsert, "")
                SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefRTFToInsert & editIndex.ToString, s)
                s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefAdoptFont, "False")
                SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefAdoptFont & editIndex.ToString, s)
                s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefPlacementWanted, "Current Position")
                SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefPlacementWanted & editIndex.ToString, s)
                s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefToolbarButtonWanted, "False")
                SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefToolbarButtonWanted & editIndex.ToString, s)
                s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefSendEmailWanted, "False")
                SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefSendEmailWanted & editIndex.ToString, s)
                s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefPromptBeforeSend, "False")
                SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefPromptBeforeSend & editIndex.ToString, s)
                s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefDateFormat, "MM/dd/yyyy")
                SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefDateFormat & editIndex.ToString, s)
                s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefTimeFormat, "h:mm tt")
                SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefTimeFormat & editIndex.ToString, s)
                s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefDateMonthMod, "0")
                SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefDateMonthMod & editIndex.ToString, s)
                s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefDateDayMod, "0")
                SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefDateDayMod & editIndex.ToString, s)
                s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefDateYearMod, "0")
                SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefDateYearMod & editIndex.ToString, s)
                s = GetSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefHotkeyKeystroke, "F5")
                SaveSetting(CYSUtil.YSUtil_GetAppTitle, m_section, m_prefHotkeyKeystroke & editIndex.ToString, s)
            End If
            frmManage.Dispose()
        End If
        ' Reached on both dialog results and when the number is not positive. Only the handler
        ' returns False.
        Return True
ErrHandler:
        CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxResult.Ok, "QuickTextHotkeysPro.LoadEdit")
        Return False
    End Function

    ''' <summary>
    ''' Opens the grid form without a dialog loop and returns at once, with the run-selected option
    ''' turned off before it is shown.
    ''' </summary>
    Public Sub ShowGrid()
        Dim frmGrid As New frmGridRules
        frmGrid.ShowRunSelected = False
        frmGrid.Show()
    End Sub

    ''' <summary>
    ''' Writes the table to FilePath as a DataNames element. Inside it is a Data element holding two
    ''' elements per row, the name first and then the email, followed by a DataNamesCount element.
    ''' An exception anywhere is reported in a message box instead of being thrown.
    ''' </summary>
    Public Sub SaveXMLNames(ByVal FilePath As String, ByRef NamesTable As DataTable)
        Dim myXmlWriterSettings As New System.Xml.XmlWriterSettings()
        myXmlWriterSettings.Indent = True
        Try
            ' XmlWriter.Create replaces any existing file at FilePath. The Using block disposes
            ' the writer even when an exception leaves the loop early.
            Using xmlFile As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(FilePath, myXmlWriterSettings)
                xmlFile.WriteStartDocument()
                xmlFile.WriteStartElement("DataNames")
                xmlFile.WriteStartElement("Data")
                Dim i As Integer
                For i = 0 To NamesTable.Rows.Count - 1
                    Try
                        ' Both elements of row i are named "Row" plus i, so readers must tell name
                        ' from email by their order. A missing column or a DBNull value makes the
                        ' cast throw, and the catch writes an empty element instead, so each row
                        ' still yields two elements.
                        xmlFile.WriteElementString("Row" + i.ToString, CType(NamesTable.Rows(i).Item("Name"), String))
                    Catch ex As Exception
                        xmlFile.WriteElementString("Row" + i.ToString, "")
                    End Try
                    Try
                        xmlFile.WriteElementString("Row" + i.ToString, CType(NamesTable.Rows(i).Item("Email"), String))
                    Catch ex As Exception
                        xmlFile.WriteElementString("Row" + i.ToString, "")
                    End Try
                Next
                xmlFile.WriteEndElement()
                ' After a VB For loop ends, i holds the first value past the limit, which equals
                ' Rows.Count. Three rows give "3", and an empty table gives "0" because the loop
                ' body never runs.
                xmlFile.WriteElementString("DataNamesCount", i.ToString)
                xmlFile.WriteEndElement()
                xmlFile.Flush()
                xmlFile.Close()
                xmlFile.Dispose()
            End Using
        Catch ex As Exception
            CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & ex.Message, MsgBoxResult.Ok, "QuickTextHotkeysPro.SaveXMLNames")
        End Try
    End Sub

    ''' <summary>
    ''' Fills in missing first and last names in the caller's structure, which is passed ByRef, then
    ''' title-cases them. It returns False when there is no email to parse or when any step throws,
    ''' and True otherwise.
    ''' </summary>
    Public Function ScanForNames(ByRef Names As NamesStut) As Boolean
        Try
            ' When only a last name is present, that value becomes the first name and the last
            ' name is cleared. For example, FirstName Nothing and LastName "SMITH" give FirstName
            ' "Smith" and LastName "" with True.
            If Names.FirstName Is Nothing Then
                Names.FirstName = ""
                If Not Names.LastName Is Nothing Then
                    Names.FirstName = Names.LastName
                    Names.LastName = ""
                    Names.FirstName = ProperCase(Names.FirstName)
                    Names.LastName = ProperCase(Names.LastName)
                    Return True
                End If
            End If
            If Names.LastName Is Nothing Then Names.LastName = ""
            ' With no email, an empty first or last name cannot be derived, so the function
            ' returns False before any title-casing. Fields already present are left as they were.
            If Names.Email Is Nothing Then
                Names.Email = ""
                Return False
            End If
            ' Parsing runs when either name is empty, and it can overwrite a name that was already
            ' filled in. When both names are present, only the title-casing at the end applies.
            If Names.FirstName.Length = 0 Or Names.LastName.Length = 0 Then
                If Names.Email.Contains(",") Then
                    Dim Items() As String
                    Items = Names.Email.Split(",".ToCharArray)
                    If Items.Length > 0 Then If Not Items(0) Is Nothing Then Names.LastName = Items(0)
                    If Items.Length > 1 Then
                        If Not Items(1) Is Nothing Then
                            Names.FirstName = Items(1)
                            If Names.FirstName.Contains("@") Then Names.FirstName = Names.FirstName.Substring(0, Names.FirstName.IndexOf("@"))
                        End If
                    End If
                    Names.FirstName = ProperCase(Names.FirstName)
                    Names.LastName = ProperCase(Names.LastName)
                    Return True
                Else
                    ' EmailWorkingCopy must be set before the call: a Nothing value throws here,
                    ' and the catch returns False. The test uses the working copy, but the split
                    ' below uses Email itself.
                    If Names.EmailWorkingCopy.Contains("@") Then
                        Dim Items() As String
                        Items = Names.Email.Split("@".ToCharArray)
                        ' The working copy is reduced to the part before "@", and only that part
                        ' is tested for a dot.
                        If Not Items(0) Is Nothing Then Names.EmailWorkingCopy = Items(0)
                        If Names.EmailWorkingCopy.Contains(".") Then
                            Items = Names.Email.Split(".".ToCharArray)
                            If Items.Length > 0 Then If Not Items(0) Is Nothing Then Names.FirstName = Items(0)
                            If Items.Length > 1 Then
                                If Not Items(1) Is Nothing Then
                                    Names.LastName = Items(1)
                                    If Names.LastName.Contains("@") Then Names.LastName = Names.LastName.Substring(0, Names.LastName.IndexOf("@"))
                                End If
                            End If
                        Else
                            If Not Items(0) Is Nothing Then Names.FirstName = Items(0)
                        End If
                    Else
                        ' A working copy with no "@" is taken whole as the first name.
                        Names.FirstName = Names.EmailWorkingCopy
                    End If
                End If
            End If
            ' Title-casing is applied on every path that returns True.
            Names.FirstName = ProperCase(Names.FirstName)
            Names.LastName = ProperCase(Names.LastName)
            Return True
        Catch ex As Exception
            ' Any exception, including ProperCase receiving Nothing, is turned into a False result
            ' with no message.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Lower-cases the input before title-casing because TextInfo.ToTitleCase leaves all-uppercase
    ''' words unchanged. For example, "SMITH" becomes "Smith" instead of staying "SMITH". The
    ''' current thread culture sets the casing rules, and a Nothing input throws.
    ''' </summary>
    Public Function ProperCase(ByVal sInput As String) As String
        Dim TextInfo As System.Globalization.TextInfo = System.Threading.Thread.CurrentThread.CurrentCulture.TextInfo
        Return TextInfo.ToTitleCase(sInput.ToLower)
    End Function

    ''' <summary>
    ''' Passed ByRef to ScanForNames, which fills the fields in the caller's copy. EmailWorkingCopy
    ''' is a scratch field the parser reads and shortens, apart from Email.
    ''' </summary>
    Public Structure NamesStut
        Dim FirstName As String
        Dim LastName As String
        Dim Email As String
        Dim EmailWorkingCopy As String
    End Structure

End Module
End Namespace
