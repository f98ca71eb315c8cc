Imports C1.Win.C1FlexGrid
Imports QuickTextHotkeysPro
Imports Tests.OptionsTests

''' <summary>The rules editor's jobs: the rules grid, the rule editor and the hotkey chooser.</summary>
Public Class EditorTests
  ''' <summary>
  ''' Title of the module's own message boxes, such as the missing title, missing text and
  ''' save-changes questions. Answer matches on it, so several different boxes share this one title
  ''' and only the order they are registered in tells them apart.
  ''' </summary>
  Private Const Product As String = "Quick Text Hotkeys Pro"
  ''' <summary>
  ''' Log of "title:button" entries, one for each box that Answer actually answered, in the order
  ''' they were answered. Tests join it with "|" to prove that each prompt came, how often it came
  ''' and in what order.
  ''' </summary>
  Private ReadOnly m_answered As New List(Of String)

  ''' <summary>Opens the rules grid through the options page's Show Rules button.</summary>
  Private Shared Function ShowRules() As frmGridRules
    ' Press, OpenOptions and Ctl come from the imported OptionsTests. Single throws unless exactly
    ' one rules grid is open after the press, so a grid left open by an earlier step also fails
    ' here.
    Press(OpenOptions(), "cmdShowRules")
    Return Application.OpenForms.OfType(Of frmGridRules).Single()
  End Function

  Private Shared Function Grid(ByVal rules As Form) As C1FlexGrid
    ' Finds the grid by its control name. Row 0 is the header, so rule n sits in row n, which is
    ' what the tests' row indexes assume.
    Return Ctl(Of C1FlexGrid)(rules, "grdHotkeys")
  End Function

  ''' <summary>
  ''' Once a matching form is shown, runs the action on it from the message loop, outside the
  ''' harness's poll (Mono does not tick a timer again while its Tick runs), so that the dialogs the
  ''' action opens are answered too.
  ''' </summary>
  Private Shared Sub WhenOpen(ByVal test As Func(Of Form, Boolean), ByVal action As Action(Of Form))
    ' BeginInvoke only queues the action and returns, so the poll's Tick finishes first. The
    ' action then runs from the message loop of the dialog it waits on, and later ticks can still
    ' match any box it opens. The action must be registered before the click that opens the form,
    ' because that click blocks until the form closes.
    WhenShown(test, Sub(f) f.BeginInvoke(Sub() action(f)))
  End Sub

  ''' <summary>Once the rule editor is shown and past its initializing half second, runs the action on it.</summary>
  Private Shared Sub WhenEditor(ByVal action As Action(Of Form))
    WhenOpen(Function(f) f.Text = "Configure a Hotkey", Sub(f)
      ' The wait is pumped rather than slept, so the editor's own timer gets to run. 700 ms leaves
      ' 200 ms over the half second before any field is touched.
      Pump(700)
      action(f)
    End Sub)
  End Sub

  ''' <summary>Answers the next message box with this title, and notes that it was asked.</summary>
  Private Sub Answer(ByVal title As String, ByVal button As String)
    ' The poll only tries the oldest pending answer, so boxes must be registered in the order they
    ' will appear. The entry is logged before the click, because the click may itself open the
    ' next box.
    WhenShown(Function(f) f.Text = title, Sub(f)
      m_answered.Add(title & ":" & button)
      Click(f, button)
    End Sub)
  End Sub

  ''' <summary>Sets the modifiers and the key in the hotkey chooser.</summary>
  Private Shared Sub Pick(ByVal chooser As Form, ByVal ctrl As Boolean, ByVal alt As Boolean, ByVal key As String)
    ' Shift is always cleared, so a chooser preset from an existing rule cannot carry Shift into
    ' the pick. The key goes in through Text, so values that are not list items, such as "" or
    ' "Foo", reach the chooser's own checks.
    Ctl(Of CheckBox)(chooser, "chkCtrl").Checked = ctrl
    Ctl(Of CheckBox)(chooser, "chkAlt").Checked = alt
    Ctl(Of CheckBox)(chooser, "chkShft").Checked = False
    Ctl(Of ComboBox)(chooser, "cboHotkey").Text = key
  End Sub

  ''' <summary>The settings of rule slot n joined by "|" (n = 0: the unnumbered names).</summary>
  Private Shared Function Settings(ByVal n As Integer, ByVal ParamArray names As String()) As String
    ' Reads one value per name from the module's section and gives "?" for any value that is
    ' missing. For example, Settings(4, "Title", "TextToInsert") reads Title4 and TextToInsert4,
    ' while Settings(0, "HotkeyCount") reads HotkeyCount itself.
    Return String.Join("|", names.Select(Function(k) GetSetting(App, Section, k & If(n = 0, "", CStr(n)), "?")))
  End Function

  <Test>
  Public Sub RulesGridAddsEditsAndCloses()
    StartHost()
    Dim rules = ShowRules()
    Dim g = Grid(rules)
    ' Registered before the click on "Add...", which opens the editor modally. That click returns
    ' only once the action has pressed OK, as the assertions that follow it assume.
    WhenEditor(Sub(f)
      Ctl(Of Control)(f, "txtTitle").Text = "Greeting"
      Ctl(Of RichTextBox)(f, "RichTextBoxEx1").SelectedText = "Hello"
      Click(f, "OK")
    End Sub)
    Click(rules, "Add...")
    ' A fresh start has three button rules, so the new rule is the fourth, and with its header row
    ' the grid reaches five rows. WaitFor pumps the message loop until the refill shows that row.
    WaitFor(Function() g.Rows.Count = 5, "new row listed")
    ' Column 0 holds the slot number, column 2 the title and column 7 the text. The grid cell is
    ' expected to end in a space, while the saved setting keeps the text exactly as typed.
    AssertEqual("4|Greeting|Hello ", g(4, 0) & "|" & g(4, 2) & "|" & g(4, 7), "new row")
    g.RowSel = 4
    Dim shown As String = ""
    WhenEditor(Sub(f)
      ' Read before the rename, so it shows which rule the editor opened on: the one in the
      ' selected row 4.
      shown = Ctl(Of Control)(f, "txtTitle").Text
      Ctl(Of Control)(f, "txtTitle").Text = "Hello rule"
      Click(f, "OK")
    End Sub)
    Click(rules, "Edit...")
    AssertEqual("Greeting", shown, "editor on the selected rule")
    ' The rule count stays at 4, so Edit rewrites slot 4 in place instead of adding a rule.
    AssertEqual("4|Hello rule|Hello", Settings(0, "HotkeyCount") & "|" & Settings(4, "Title", "TextToInsert"), "edited in its slot, text as typed")
    WaitFor(Function() CStr(g(4, 2)) = "Hello rule", "edited row listed")
    Click(rules, "Close")
    ' Closing may either hide or dispose the grid, and both count as closed.
    AssertTrue(rules.IsDisposed OrElse Not rules.Visible, "grid closed")
  End Sub

  <Test>
  Public Sub DeleteMovesTheFollowingRulesUpWithAllTheirFields()
    ' The three saved rules take slots 1-3 and start-up adds its three button rules after them,
    ' giving six. Deleting row 2 ("Two") leaves five rules, moves "Three" to slot 2 and moves the
    ' first button rule to slot 3.
    SaveRule(1, "One", "F6", "one", "Top Of Body")
    SaveRule(2, "Two", "F7", "two")
    SaveRule(3, "Three", "Ctrl-F8", "three", "Subject", "{\rtf1 three}", "AdoptFont=True;ToolbarButtonWanted=True;SendEmailWanted=True;PromptBeforeSend=True")
    StartHost()
    Dim rules = ShowRules()
    Grid(rules).Rows(2).Selected = True
    Click(rules, "Delete")
    AssertEqual("5|One|Three|Acknowledged Button", Settings(0, "HotkeyCount", "Title1", "Title2", "Title3"), "renumbered")
    ' Every per-rule field of rule 3 must arrive in slot 2, not just its title: rich text, flags,
    ' placement and keystroke.
    AssertEqual("three|{\rtf1 three}|True|Subject|True|True|True|Ctrl-F8", Settings(2, "TextToInsert", "RTFToInsert", "AdoptFont", "PlacementWanted", "ToolbarButtonWanted", "SendEmailWanted", "PromptBeforeSend", "HotkeyKeystroke"), "slot 2 holds rule 3")
    AssertEqual("Three", Grid(rules)(2, 2), "grid refilled")
  End Sub

  <Test>
  Public Sub DoubleClickOpensTheRuleWithItsFields()
    ' The rule carries its own date format and month offset, while a different unnumbered
    ' DateFormat is saved. The editor must show the rule's own values, and leaving with Cancel
    ' must keep them.
    SaveRule(1, "Tag", "Ctrl-F7", "tagged", "Subject", more:="ToolbarButtonWanted=True;SendEmailWanted=True;PromptBeforeSend=True;AdoptFont=True;DateFormat=yyyy-MM-dd;DateMonthMod=2")
    SaveSetting(App, Section, "DateFormat", "dd.MM")
    StartHost()
    Dim rules = ShowRules()
    Dim shown As String = ""
    WhenShown(Function(f) f.Text = "Configure a Hotkey", Sub(f)
      ' The Subject radio button and the four boxes are folded with And into one value, so the
      ' expected string holds a single True for all five.
      Dim boxes = {"chkToolbarButtonWanted", "chkSendEmailWanted", "chkPromptBeforeSend", "ChkAdoptFont"}
      shown = String.Join("|", Ctl(Of Control)(f, "txtTitle").Text, Ctl(Of Control)(f, "lblHotkey").Text, Ctl(Of Control)(f, "RichTextBoxEx1").Text,
        Ctl(Of RadioButton)(f, "optPlacementSubjectWanted").Checked And boxes.All(Function(b) Ctl(Of CheckBox)(f, b).Checked),
        Ctl(Of ComboBox)(f, "cboDateFormat").Text, Ctl(Of NumericUpDown)(f, "NumMonth").Value)
      Click(f, "Cancel")
    End Sub)
    Grid(rules).RowSel = 1
    ' Opens the editor through the grid's double-click on the selected row 1 rather than through a
    ' button.
    Raise(Grid(rules), "OnDoubleClick", EventArgs.Empty)
    AssertEqual("Tag|Ctrl-F7|tagged|True|yyyy-MM-dd|2", shown, "editor fields")
    AssertEqual("yyyy-MM-dd|2", Settings(1, "DateFormat", "DateMonthMod"), "rule's date values kept")
  End Sub

  <Test>
  Public Sub EditorSavesEveryFieldOfANewRule()
    StartHost()
    Dim rules = ShowRules()
    Dim chosen As String = ""
    WhenEditor(Sub(f)
      Ctl(Of Control)(f, "txtTitle").Text = "Sign-off"
      Ctl(Of RichTextBox)(f, "RichTextBoxEx1").Text = "Regards"
      Ctl(Of RadioButton)(f, "optPlacementBottomWanted").Checked = True
      For Each box As String In {"chkToolbarButtonWanted", "chkSendEmailWanted", "chkPromptBeforeSend"}
        Ctl(Of CheckBox)(f, box).Checked = True
      Next
      Ctl(Of CheckBox)(f, "ChkAdoptFont").Checked = False
      ' Registered before the chooser button is clicked, because that click shows the chooser
      ' modally. WhenOpen lets the chooser's OK run from the message loop while the outer editor
      ' action is still waiting.
      WhenOpen(Function(c) c.Name = "frmChooseHotkey", Sub(c)
        Pick(c, True, True, "F9")
        Click(c, "OK")
      End Sub)
      Ctl(Of Button)(f, "cmdChooseHotkeys").PerformClick()
      ' The label puts Alt before Ctrl, so the Ctrl+Alt pick reads "Alt-Ctrl-F9", the same form
      ' that is saved as HotkeyKeystroke4.
      chosen = Ctl(Of Control)(f, "lblHotkey").Text
      ' Registered before OK, because saving a rule whose hotkey changed shows a "Hotkey Changed"
      ' box. The last assertion checks that this box was shown exactly once.
      Answer("Hotkey Changed", "OK")
      Click(f, "OK")
    End Sub)
    Click(rules, "Add...")
    AssertEqual("Alt-Ctrl-F9", chosen, "chosen hotkey shown")
    AssertEqual("4|Sign-off|Regards|Bottom Of Body|True|True|True|False|Alt-Ctrl-F9", Settings(0, "HotkeyCount") & "|" & Settings(4, "Title", "TextToInsert", "PlacementWanted", "ToolbarButtonWanted", "SendEmailWanted", "PromptBeforeSend", "AdoptFont", "HotkeyKeystroke"), "new rule")
    ' Only Contains is checked, since the rich text box wraps the typed text in its own RTF.
    AssertTrue(Settings(4, "RTFToInsert").Contains("Regards"), "rich text saved")
    AssertEqual("Hotkey Changed:OK", String.Join("|", m_answered), "told that the hotkey changed")
  End Sub

  <Test>
  Public Sub KeywordButtonInsertsDateTimeAndNameTags()
    StartHost()
    Dim rules = ShowRules()
    Dim text As String = ""
    WhenEditor(Sub(f)
      Dim box = Ctl(Of RichTextBox)(f, "RichTextBoxEx1")
      Dim keyword = Ctl(Of ComboBox)(f, "cboKeyword")
      Dim insert = Ctl(Of Button)(f, "BtnRenameAdd")
      box.Text = ""
      ' Keyword index 0 inserts a date tag, 1 a time tag and 2 a first-name tag. Each tag takes
      ' the format and offsets set just before its insert, so Month=1 and Day=-2 go into the date
      ' tag but not into the time tag.
      keyword.SelectedIndex = 0
      Ctl(Of ComboBox)(f, "cboDateFormat").Text = "yyyy-MM-dd"
      Ctl(Of NumericUpDown)(f, "NumMonth").Value = 1
      Ctl(Of NumericUpDown)(f, "NumDay").Value = -2
      insert.PerformClick()
      keyword.SelectedIndex = 1
      Ctl(Of ComboBox)(f, "cboTimeFormat").Text = "HH:mm"
      insert.PerformClick()
      keyword.SelectedIndex = 2
      insert.PerformClick()
      text = box.Text
      ' The inserted tags change the text, so Cancel asks whether to save, and "No" closes the
      ' editor without saving.
      Answer(Product, "No")
      Click(f, "Cancel")
    End Sub)
    Click(rules, "Add...")
    AssertEqual("<Date;yyyy-MM-dd;Month=1;Day=-2><Time;HH:mm><FirstName>", text, "inserted tags")
  End Sub

  <Test>
  Public Sub ChooserRefusesLettersAloneAndTheEditHotkeyButOnlyWarnsOnATakenOne()
    ' Ctrl-F12 becomes the edit hotkey and Alt-F7 belongs to rule 2. This lets the chooser's two
    ' kinds of refusal be told apart: invalid combinations and keys that are already in use.
    SaveSetting(App, Section, "EnableEditHotkey", "1")
    SaveSetting(App, Section, "EditHotKeyKeystroke", "Ctrl-F12")
    SaveRule(1, "One", "Ctrl-F7", "one")
    SaveRule(2, "Two", "Alt-F7", "two")
    StartHost()
    Dim rules = ShowRules()
    Dim stayed As New List(Of Boolean)
    Dim chosen As String = ""
    WhenEditor(Sub(f)
      WhenOpen(Function(c) c.Name = "frmChooseHotkey", Sub(c)
        ' A letter with no modifier is invalid, and so is Ctrl with an empty key or with a name
        ' that is not in the list. Each refusal leaves the chooser visible.
        Pick(c, False, False, "A")
        Answer("Invalid Hotkey Combination", "OK")
        Click(c, "OK")
        stayed.Add(c.Visible)
        For Each typed As String In {"", "Foo"}
          Pick(c, True, False, typed)
          Answer("Invalid Hotkey Combination", "OK")
          Click(c, "OK")
          stayed.Add(c.Visible)
        Next
        ' The edit hotkey is refused after its warning, so the chooser stays open, as the fourth
        ' entry of stayed shows.
        Pick(c, True, False, "F12")
        Answer("Hotkey Already In Use", "OK")
        Click(c, "OK")
        stayed.Add(c.Visible)
        ' A key taken by another rule only warns. After OK the chooser closes and the editor's
        ' label shows Alt-F7.
        Pick(c, False, True, "F7")
        Answer("Hotkey Already In Use", "OK")
        Click(c, "OK")
      End Sub)
      Ctl(Of Button)(f, "cmdChooseHotkeys").PerformClick()
      chosen = Ctl(Of Control)(f, "lblHotkey").Text
      ' The hotkey changed, so Cancel on the editor asks whether to save, and "No" leaves rule 1
      ' as it was.
      Answer(Product, "No")
      Click(f, "Cancel")
    End Sub)
    Grid(rules).RowSel = 1
    Click(rules, "Edit...")
    AssertEqual("True|True|True|True", String.Join("|", stayed), "refusals keep the chooser open")
    AssertEqual("Invalid Hotkey Combination:OK|Invalid Hotkey Combination:OK|Invalid Hotkey Combination:OK|Hotkey Already In Use:OK|Hotkey Already In Use:OK|" & Product & ":No", String.Join("|", m_answered), "messages")
    AssertEqual("Alt-F7", chosen, "taken hotkey (rule 2) accepted")
  End Sub

  <Test>
  Public Sub OkWithAnEmptyTitleIsRefused()
    StartHost()
    Dim rules = ShowRules()
    Dim stayed As Boolean
    WhenEditor(Sub(f)
      Dim title = Ctl(Of Control)(f, "txtTitle")
      ' An empty title is refused first, then an empty text. Each refusal shows one box with the
      ' module's title and keeps the editor open.
      title.Text = ""
      Answer(Product, "OK")
      Click(f, "OK")
      stayed = f.Visible
      title.Text = "Named"
      Ctl(Of RichTextBox)(f, "RichTextBoxEx1").Text = ""
      Answer(Product, "OK")
      Click(f, "OK")
      stayed = stayed And f.Visible
      Ctl(Of RichTextBox)(f, "RichTextBoxEx1").Text = "Text"
      ' With both title and text set, OK saves without any box, so no further answer is
      ' registered. The new rule lands in slot 4, after the three button rules.
      Click(f, "OK")
    End Sub)
    Click(rules, "Add...")
    AssertTrue(stayed, "editor stays open")
    AssertEqual(Product & ":OK|" & Product & ":OK", String.Join("|", m_answered), "asked for a title, then for text")
    AssertEqual("4|Named", Settings(0, "HotkeyCount") & "|" & Settings(4, "Title"), "saved once named")
  End Sub

  <Test>
  Public Sub ClosingWithChangesAsksToSave()
    StartHost()
    Dim rules = ShowRules()
    Grid(rules).RowSel = 1
    WhenEditor(Sub(f)
      Ctl(Of Control)(f, "txtTitle").Text = "Renamed"
      ' "No" closes the editor and drops the rename, so slot 1 keeps its start-up title.
      Answer(Product, "No")
      Click(f, "Cancel")
    End Sub)
    Click(rules, "Edit...")
    AssertEqual("Acknowledged Button", Settings(1, "Title"), "No keeps the rule")
    Dim stayed As Boolean
    WhenEditor(Sub(f)
      Ctl(Of Control)(f, "txtTitle").Text = "Renamed"
      ' "Cancel" on the save question keeps the editor open with its changes.
      Answer(Product, "Cancel")
      Click(f, "Cancel")
      stayed = f.Visible
      Ctl(Of Control)(f, "txtTitle").Text = ""
      ' "Yes" with an empty title tries to save and is refused with the title box, answered OK,
      ' and the editor stays open. The two answers are registered in the order the boxes appear.
      Answer(Product, "Yes")
      Answer(Product, "OK")
      ' Closing the window itself asks the same save question as the Cancel button does.
      f.Close()
      stayed = stayed And f.Visible
      Ctl(Of Control)(f, "txtTitle").Text = "Renamed"
      ' With the title set, "Yes" saves the rename to slot 1 and closes the editor.
      Answer(Product, "Yes")
      f.Close()
    End Sub)
    Click(rules, "Edit...")
    AssertTrue(stayed, "Cancel, and Yes with no title, keep the editor open")
    AssertEqual(String.Join("|", {"No", "Cancel", "Yes", "OK", "Yes"}.Select(Function(b) Product & ":" & b)), String.Join("|", m_answered), "asked once each time")
    AssertEqual("Renamed", Settings(1, "Title"), "Yes saves the rule")
  End Sub

End Class
