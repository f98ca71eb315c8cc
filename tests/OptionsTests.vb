Imports QuickTextHotkeysPro.QuickTextHotkeysShared

''' <summary>The options page's jobs, through the engine's options dialog.</summary>
Public Class OptionsTests
  ''' <summary>
  ''' Window title that the tests use to recognise the rule editor form when it opens.
  ''' </summary>
  Private Const Editor As String = "Configure a Hotkey"
  ''' <summary>
  ''' Caption of the message boxes that AnswerMessage answers during a restore.
  ''' </summary>
  Private Const Product As String = "Quick Text Hotkeys Pro"

  ''' <summary>The control of that name on a form or page (the project's forms and controls are Friend).</summary>
  Friend Shared Function Ctl(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
    ' Find searches all nested children and the first match is taken. If no control has that name,
    ' index 0 throws IndexOutOfRangeException, and a control of another type makes CType throw
    ' InvalidCastException.
    Return CType(parent.Controls.Find(name, True)(0), T)
  End Function

  ''' <summary>Starts the program and opens the module's options dialog as the engine does.</summary>
  Friend Shared Function OpenOptions() As EngineHost.OptionsDialog
    ' The host is started only when none exists yet. Tests that call StartHost first (to save
    ' rules or open a compose window) therefore get the dialog on that same host.
    If Host Is Nothing Then StartHost()
    Return Host.ShowOptionsDialog(Section)
  End Function

  ''' <summary>Shows the tab page that holds the button, then clicks it, as a user does.</summary>
  Friend Shared Sub Press(ByVal dialog As EngineHost.OptionsDialog, ByVal name As String)
    ' The search runs over the whole options page, so the button may sit inside frames nested
    ' within its tab page.
    Dim button As Control = Ctl(Of Control)(dialog.Page, name)
    Dim page As Control = button.Parent
    ' The walk climbs parents until it reaches a TabPage. A button that is not on any tab page
    ' reaches Nothing, and page.Parent then throws NullReferenceException.
    While Not TypeOf page Is TabPage
      page = page.Parent
    End While
    ' The owning tab is shown first, because WinForms' PerformClick clicks only a control that can
    ' be selected, which needs it visible on the current tab.
    CType(page.Parent, TabControl).SelectedTab = CType(page, TabPage)
    CType(button, Button).PerformClick()
  End Sub

  ''' <summary>Clicks a button of the name list's tool strip.</summary>
  Private Shared Sub PressTool(ByVal dialog As EngineHost.OptionsDialog, ByVal name As String)
    ' Index 1 is the tab that holds the name grid and its navigator strip. Selecting it shows the
    ' strip before one of its items is clicked by name.
    Ctl(Of TabControl)(dialog.Page, "tabControl1").SelectedIndex = 1
    Ctl(Of ToolStrip)(dialog.Page, "BindingNavigator").Items(name).PerformClick()
  End Sub

  ''' <summary>Raises a control's event as the mouse or keyboard would (e.g. "OnMouseMove").</summary>
  Friend Shared Sub Raise(ByVal c As Control, ByVal method As String, ByVal e As EventArgs)
    ' The method is looked up among non-public instance methods, which reaches protected handlers
    ' such as OnMouseMove. A missing name leaves GetMethod returning Nothing and Invoke failing. e
    ' is passed as the single argument.
    c.GetType().GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(c, {e})
  End Sub

  ''' <summary>Answers Mono's open or save file dialog (a form in Application.OpenForms) with this file.</summary>
  Private Shared Sub ChooseFile(ByVal path As String, ByVal button As String)
    ' The file dialog is modal, so the answer has to be registered before the press that opens it,
    ' as the backup test does with ChooseFile before Press.
    WhenShown(Function(f) f.GetType().Name = "DialogForm", Sub(f)
      ' Any combo box whose text shows a filter pattern such as "(*.xml)" is skipped, and the path
      ' goes into the first other one. First throws if every combo box shows a pattern.
      FindAll(Of ComboBox)(f).First(Function(c) Not c.Text.Contains("(*.")).Text = path
      Click(f, button)
    End Sub)
  End Sub

  Private Shared Function Emails() As String
    ' Joins the Email column of every row of the module's names table with "|", in row order. An
    ' empty table gives "".
    Return String.Join("|", GlobalShared.m_NamesTable.Rows.Cast(Of DataRow).Select(Function(r) r("Email")))
  End Function

  <Test>
  Public Sub ApplySavesTheOptions()
    SaveSetting(App, Section, "EnableEditHotkey", "1")
    SaveSetting(App, Section, "EditHotKeyKeystroke", "F9")
    SaveSetting(App, Section, "EnableAutoSalutationOnReply", "1")
    Dim dialog = OpenOptions()
    Dim page = dialog.Page
    AssertTrue(Ctl(Of CheckBox)(page, "chkEnableHotkey").Checked And Ctl(Of CheckBox)(page, "ChkEnableAutoSalutationOnReply").Checked, "loaded boxes")
    AssertEqual("F9", Ctl(Of TextBox)(page, "txtHotKey").Text, "loaded edit hotkey")
    AssertTrue(Not dialog.ButtonApply.Enabled, "Apply disabled before a change")
    Ctl(Of CheckBox)(page, "chkEnableHotkey").Checked = False
    Ctl(Of CheckBox)(page, "ChkEnableAutoSalutationOnReply").Checked = False
    Ctl(Of CheckBox)(page, "ChkEnablePromptForName").Checked = True
    dialog.ButtonApply.PerformClick()
    ' The keys map in order onto "0|0|1|0|F9". Both unchecked boxes save 0, the prompt box saves
    ' 1, the untouched auto list saves 0, and the keystroke stays F9 even though its hotkey is now
    ' disabled.
    AssertEqual("0|0|1|0|F9", String.Join("|", {"EnableEditHotkey", "EnableAutoSalutationOnReply", "EnablePromptForName", "EnableAutoNameList", "EditHotKeyKeystroke"}.Select(Function(k) GetSetting(App, Section, k, ""))), "saved options")
    ' Disabling the edit hotkey takes F9 out of the host's registered hotkeys as soon as Apply
    ' runs.
    AssertTrue(Not HotkeyList().Contains("F9"), "edit hotkey dropped: " & HotkeyList())
    AssertTrue(Not page.Dirty And Not dialog.ButtonApply.Enabled, "clean after Apply")
    Ctl(Of CheckBox)(page, "ChkEnablePromptForName").Checked = False
    dialog.ButtonOk.PerformClick()
    ' OK saves the prompt box unchecked. A fresh dialog then shows the auto name list unchecked,
    ' as it was saved.
    AssertTrue(Not Ctl(Of CheckBox)(OpenOptions().Page, "ChkEnableAutoNameList").Checked, "auto name list loaded as saved")
  End Sub

  <Test>
  Public Sub ApplyRefreshesTheHotkeyOnlyWhenItChangedAndAlwaysTheButtons()
    SaveSetting(App, Section, "EnableEditHotkey", "1")
    SaveSetting(App, Section, "EditHotKeyKeystroke", "F9")
    SaveRule(1, "Greeting", "F7", "Hello", more:="ToolbarButtonWanted=True")
    StartHost()
    Dim compose = Host.NewMail()
    ' Rule 1 asks for a toolbar button, so the compose window starts with exactly one module
    ' button.
    AssertEqual(1, compose.ModuleButtonLabels().Count, "compose button")
    ' The engine forgets the edit hotkey, so only a RefreshHotkey would register it again.
    Host.YSRemoveHotkey(Host.FindModule(Section), Key(Keys.F9))
    ' OK with nothing changed. F9 was removed from the engine just before, so it stays absent
    ' unless the page re-registers it.
    OpenOptions().ButtonOk.PerformClick()
    AssertTrue(Not HotkeyList().Contains("F9"), "unchanged: no RefreshHotkey")
    AssertEqual(0, compose.ModuleButtonLabels().Count, "RefreshInspectorButton drops the compose buttons")
    Dim dialog = OpenOptions()
    Dim enable = Ctl(Of CheckBox)(dialog.Page, "chkEnableHotkey")
    ' Unchecking then rechecking with an Apply after each makes the second Apply see a real change
    ' of the hotkey setting, which re-registers F9.
    enable.Checked = False
    dialog.ButtonApply.PerformClick()
    enable.Checked = True
    dialog.ButtonApply.PerformClick()
    AssertTrue(HotkeyList().Split("|"c).Contains("F9"), "changed: RefreshHotkey registers it: " & HotkeyList())
  End Sub

  <Test>
  Public Sub PromptForNameAndAutoNameListExcludeEachOther()
    SaveSetting(App, Section, "EnablePromptForName", "1")
    Dim page = OpenOptions().Page
    Dim prompt = Ctl(Of CheckBox)(page, "ChkEnablePromptForName")
    Dim auto = Ctl(Of CheckBox)(page, "ChkEnableAutoNameList")
    AssertTrue(prompt.Checked And Not auto.Checked, "loaded: prompt only")
    auto.Checked = True
    AssertTrue(Not prompt.Checked, "auto list clears prompt")
    prompt.Checked = True
    AssertTrue(Not auto.Checked, "prompt clears auto list")
  End Sub

  <Test>
  Public Sub EnabledHonoursTheUIEnabledSetting()
    ' The setting is stored as the text "False". It wins over the Enabled value the dialog sets
    ' when it opens.
    SaveSetting(App, Section, "UIEnabled", "False")
    Dim dialog = OpenOptions()
    Dim tabs = Ctl(Of TabControl)(dialog.Page, "tabControl1")
    AssertTrue(Not tabs.Enabled, "UIEnabled False overrides the dialog's Enabled = True")
    DeleteSetting(App, Section, "UIEnabled")
    ' With the setting deleted, the property value passed in is applied to the tab control
    ' directly.
    dialog.PropPage.Enabled = True
    AssertTrue(tabs.Enabled, "without the setting the value is used")
    dialog.PropPage.Enabled = False
    AssertTrue(Not tabs.Enabled And Not Ctl(Of Control)(dialog.Page, "TabPageSetting").Enabled, "disabled")
  End Sub

  <Test>
  Public Sub HotHelpReachesTheHostUntilResetHelpText()
    Dim dialog = OpenOptions()
    Dim frame = Ctl(Of Control)(dialog.Page, "frmInvokingTheEditor")
    ' No button, zero clicks, a point at (5, 5) inside the frame, and no wheel delta.
    Dim move As New MouseEventArgs(MouseButtons.None, 0, 5, 5, 0)
    Raise(frame, "OnMouseMove", move)
    AssertEqual("Choose the hotkey that opens the rules pop-up, from which any rule can be run.", dialog.HotHelp.Text, "hot help")
    ' Clearing the host's text shows whether a second move over the same control sends its help
    ' again. It does not, until ResetHelpText.
    dialog.HotHelp.Text = ""
    Raise(frame, "OnMouseMove", move)
    AssertEqual("", dialog.HotHelp.Text, "same control again: not sent")
    AssertEqual("ok", dialog.PropPage.SendPropMessage("ResetHelpText", ""), "answer")
    Raise(frame, "OnMouseMove", move)
    AssertTrue(dialog.HotHelp.Text.StartsWith("Choose the hotkey"), "sent again after ResetHelpText")
  End Sub

  <Test>
  Public Sub ChooseHotkeyUsesTheHostsChooser()
    Dim dialog = OpenOptions()
    Dim shown = Ctl(Of TextBox)(dialog.Page, "txtHotKey")
    ' The chooser is modal, so its answer is registered before Press opens it. F5 is the hotkey
    ' shown when no keystroke is saved.
    WhenShown(Function(f) TypeOf f Is EngineHost.HotkeyChooser, Sub(f) Click(f, "Cancel"))
    Press(dialog, "cmdChooseHotkeys")
    AssertEqual("F5", shown.Text, "Cancel keeps the hotkey")
    WhenShown(Function(f) TypeOf f Is EngineHost.HotkeyChooser, Sub(f)
      Dim chooser = CType(f, EngineHost.HotkeyChooser)
      chooser.CtrlBox.Checked = True
      chooser.KeyBox.SelectedItem = "F12"
      Click(f, "OK")
    End Sub)
    Press(dialog, "cmdChooseHotkeys")
    ' The page shows the chosen key as "Ctrl + F12", while the setting and the host's list use
    ' "Ctrl-F12", as the later asserts check.
    AssertEqual("Ctrl + F12", shown.Text, "chosen hotkey shown")
    AssertTrue(dialog.ButtonApply.Enabled, "page dirty")
    dialog.ButtonOk.PerformClick()
    AssertEqual("Ctrl-F12", GetSetting(App, Section, "EditHotKeyKeystroke", ""), "saved on OK")
    AssertTrue(HotkeyList().Split("|"c).Contains("Ctrl-F12"), "registered: " & HotkeyList())
  End Sub

  <Test>
  Public Sub ShowRulesOpensTheRulesGridModeless()
    Dim dialog = OpenOptions()
    Press(dialog, "cmdShowRules")
    ' Single throws unless exactly one rules grid is open, so pressing the button must not open a
    ' second one.
    Dim grid = Application.OpenForms.OfType(Of QuickTextHotkeysPro.frmGridRules).Single()
    AssertTrue(grid.Visible And Not grid.Modal And Not Ctl(Of Control)(grid, "cmdRunRule").Visible, "modeless grid without Run")
    ' Row 0 of the flex grid is its fixed header row, so three data rows mean three rules.
    AssertEqual(3, Ctl(Of C1.Win.C1FlexGrid.C1FlexGrid)(grid, "grdHotkeys").Rows.Count - 1, "rules listed")
    AssertTrue(dialog.Visible And dialog.Enabled, "options dialog still usable")
  End Sub

  <Test>
  Public Sub EditSalutationCreatesTheRuleOnceThenEditsIt()
    Dim dialog = OpenOptions()
    Dim shown As String = ""
    WhenShown(Function(f) f.Text = Editor, Sub(f)
      ' Title, hotkey label and text are joined with "|" so that one StartsWith can check all
      ' three.
      shown = Ctl(Of Control)(f, "txtTitle").Text & "|" & Ctl(Of Control)(f, "lblHotkey").Text & "|" & Ctl(Of Control)(f, "RichTextBoxEx1").Text
      Click(f, "Cancel")
    End Sub)
    Press(dialog, "cmdEditSalutation")
    AssertTrue(shown.StartsWith("Auto Salutation|Ctrl-F6|Dear Mr./Ms. <FullName>"), "editor on the new rule: " & shown)
    ' With three rules already stored, the new rule takes slot 4 and HotkeyCount becomes 4.
    AssertEqual("4|Auto Salutation", GetSetting(App, Section, "HotkeyCount", "") & "|" & GetSetting(App, Section, "Title4", ""), "created in slot 4")
    WhenShown(Function(f) f.Text = Editor, Sub(f)
      Pump(700)
      Ctl(Of RichTextBox)(f, "RichTextBoxEx1").Text = "Dear <FirstName>,"
      Click(f, "OK")
    End Sub)
    Press(dialog, "cmdEditSalutation")
    ' The second press finds the rule in slot 4 and edits it. HotkeyCount stays 4 and the new text
    ' is saved there.
    AssertEqual("4|Dear <FirstName>,", GetSetting(App, Section, "HotkeyCount", "") & "|" & GetSetting(App, Section, "TextToInsert4", ""), "edited, not added again")
  End Sub

  <Test>
  Public Sub BackupThenRestoreGivesBackRulesAndNames()
    SaveNames("Anna Berg", "anna.berg@example.org")
    ' A folder unique to this run ("N" gives 32 hex digits without hyphens) keeps backups of
    ' separate runs apart.
    Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "qthbackup-" & Guid.NewGuid().ToString("N"))
    IO.Directory.CreateDirectory(folder)
    Dim backup As String = IO.Path.Combine(folder, "Rules.xml")
    StartHost()
    ' The rule carries rich text and DateYearMod=1 before the backup, so that the restore can be
    ' seen to bring both back.
    SaveRule(4, "Auto Salutation", "Ctrl-F6", "", rtf:="{\rtf1 Dear <FullName>\par}", more:="AdoptFont=True;ToolbarButtonWanted=False;SendEmailWanted=False;PromptBeforeSend=False;DateYearMod=1")
    Dim dialog = OpenOptions()
    ChooseFile(backup, "Save")
    Press(dialog, "cmdBackup")
    AssertTrue(IO.File.Exists(IO.Path.Combine(folder, "BackupQuickTextHotkeysProNameList.xml")), "name list copied beside the backup")
    Dim names As String = IO.File.ReadAllText(NameListFile())

    ' After the backup, title, rich text, year flag, rule count and names are all changed. Each is
    ' then compared after the restore.
    SaveSetting(App, Section, "Title1", "Changed")
    SaveSetting(App, Section, "RTFToInsert4", "")
    SaveSetting(App, Section, "DateYearMod4", "0")
    SaveSetting(App, Section, "HotkeyCount", "2")
    SaveNames("Someone Else", "else@example.com")
    ChooseFile(backup, "Open")
    ' Two message boxes appear during the restore, and both are answered OK before the press that
    ' triggers them.
    AnswerMessage(Product, "OK")
    AnswerMessage(Product, "OK")
    Press(dialog, "cmdRestore")
    ' "?" is the default for a missing key. Expected: HotkeyCount back to 4, Title1 back from
    ' "Changed", and DateYearMod4 back to 1.
    AssertEqual("4|Acknowledged Button|Auto Salutation||1", String.Join("|", {"HotkeyCount", "Title1", "Title4", "TextToInsert4", "DateYearMod4"}.Select(Function(k) GetSetting(App, Section, k, "?"))), "rules restored")
    AssertEqual("{\rtf1 Dear <FullName>\par}", GetSetting(App, Section, "RTFToInsert4", ""), "rich text restored")
    AssertEqual(names, IO.File.ReadAllText(NameListFile()), "name list restored")
    ' An older backup, without FileVersion.
    IO.File.WriteAllText(backup, IO.File.ReadAllText(backup).Replace("<FileVersion>7.1</FileVersion>", ""))
    ' Title1 is changed again so that the second restore has something to undo.
    SaveSetting(App, Section, "Title1", "Changed")
    ChooseFile(backup, "Open")
    AnswerMessage(Product, "OK")
    AnswerMessage(Product, "OK")
    Press(dialog, "cmdRestore")
    AssertEqual("Acknowledged Button", GetSetting(App, Section, "Title1", ""), "older backup restored")
  End Sub

  <Test>
  Public Sub NameListTabEditsDeletesAndSaves()
    SaveNames("Anna Berg", "anna.berg@example.org", "Bob Stone", "bob@example.com", "Cara Wu", "cara@example.com", "Dan Roe", "dan@example.com", "Eve Park", "eve@example.com")
    Dim dialog = OpenOptions()
    Dim grid = Ctl(Of DataGridView)(dialog.Page, "DataGridNames")
    Ctl(Of TabControl)(dialog.Page, "tabControl1").SelectedIndex = 1
    grid.CurrentCell = grid.Rows(1).Cells(0)
    grid.BeginEdit(True)
    grid.EditingControl.Text = "Bobby Stone"
    grid.EndEdit()
    ' A clicked cell is in editing (DataGridNames_CellClick): its row goes, the next row keeps its
    ' text and is the one that the next Delete removes, and after the last row the one before it.
    For Each row As Integer In {0, 1}
      grid.CurrentCell = grid.Rows(row).Cells(0)
      grid.BeginEdit(True)
      PressTool(dialog, "BindingNavigatorDeleteItem")
    Next
    ' Worked trace: rows start as Anna, Bobby, Cara, Dan, Eve. The loop removes Anna, then Cara,
    ' leaving Bobby, Dan, Eve with Dan current. These two deletes remove Dan and then Eve, the
    ' last row, so the current row moves back to Bobby at index 0.
    PressTool(dialog, "BindingNavigatorDeleteItem")
    PressTool(dialog, "BindingNavigatorDeleteItem")
    AssertEqual(0, grid.CurrentCell.RowIndex, "current row")
    PressTool(dialog, "BindingNavigatorSaveItem")
    Dim saved As String = IO.File.ReadAllText(NameListFile())
    ' Only Bobby remains, so the saved count element reads 1 and his edited name is stored.
    AssertTrue(saved.Contains("Bobby Stone") And saved.Contains("<DataNamesCount>1<"), "saved list: " & saved)
    AssertEqual("bob@example.com", Emails(), "module's name list")
  End Sub

  <Test>
  Public Sub NameListTabAddsNamesTypedInTheNewRow()
    ' One name, as the module saves it: the new row is entered from the last row.
    SaveNames("Chris Jones", "chris.jones@example.com")
    Dim dialog = OpenOptions()
    Dim grid = Ctl(Of DataGridView)(dialog.Page, "DataGridNames")
    Ctl(Of TabControl)(dialog.Page, "tabControl1").SelectedIndex = 1
    For Each name As String In {"Grace Hopper", "Alan Turing"}
      ' NewRowIndex is the grid's placeholder row for a new entry. After each name is added it
      ' moves down.
      Dim row As Integer = grid.NewRowIndex
      grid.CurrentCell = grid.Rows(row).Cells(0)
      grid.BeginEdit(True)
      grid.EditingControl.Text = name
      ' Grace is typed as the keyboard would do it: &H100 is WM_KEYDOWN with the key in wParam,
      ' Tab moves to the email cell and Enter commits. Alan's email cell is reached by setting the
      ' current cell instead.
      If name.StartsWith("Grace") Then
        ' Tab and Enter as Mono's message loop hands them to the focused cell editor.
        grid.EditingControl.PreProcessControlMessage(Message.Create(grid.EditingControl.Handle, &H100, New IntPtr(Keys.Tab), IntPtr.Zero))
      Else
        grid.CurrentCell = grid.Rows(row).Cells(1)
      End If
      grid.BeginEdit(True)
      grid.EditingControl.Text = name.Split(" "c)(0).ToLower() & "@example.org"
      If name.StartsWith("Grace") Then grid.EditingControl.PreProcessControlMessage(Message.Create(grid.EditingControl.Handle, &H100, New IntPtr(Keys.Enter), IntPtr.Zero))
      ' The new row, entered and left with nothing typed, adds nothing.
      grid.CurrentCell = grid.Rows(grid.NewRowIndex).Cells(0)
      grid.BeginEdit(True)
      ' Leaving the placeholder row for row 0 after entering it with nothing typed checks that no
      ' empty name is added.
      grid.CurrentCell = grid.Rows(0).Cells(0)
    Next
    grid.ClearSelection()
    ' Row 1 is Grace, so the delete leaves Chris and Alan.
    grid.Rows(1).Selected = True
    PressTool(dialog, "BindingNavigatorDeleteItem")
    PressTool(dialog, "BindingNavigatorSaveItem")
    AssertEqual("chris.jones@example.com|alan@example.org", Emails(), "module's name list")
    Dim saved As String = IO.File.ReadAllText(NameListFile())
    ' Chris is saved as Row0 and Alan as Row1. A missing Row2 shows that neither Grace nor the
    ' empty new rows were written.
    AssertTrue(saved.Contains("<Row1>Alan Turing</Row1>") And Not saved.Contains("<Row2>"), "saved list")
  End Sub

  <Test>
  Public Sub ImportAddsEachAddressOnce()
    SaveNames("Dana L.", "dana.lee@example.com")
    Dim dialog = OpenOptions()
    PressTool(dialog, "BindingNavigatorImportEmailContacts")
    ' A second import must add no duplicates, so the list after two presses equals the list after
    ' one.
    PressTool(dialog, "BindingNavigatorImportEmailContacts")
    ' The existing address stays first and imported addresses follow, each once.
    AssertEqual("dana.lee@example.com|anna.berg@example.org|carlos.diaz@example.net|chris.jones@example.com|pat.morgan@example.com|erik.olsen@example.org", Emails(), "contacts, GAL (EX by SMTP), PAB, current user")
    ' The first row keeps the name it was saved with.
    AssertEqual("Dana L.", GlobalShared.m_NamesTable.Rows(0)("Name"), "existing row kept")
  End Sub

End Class
