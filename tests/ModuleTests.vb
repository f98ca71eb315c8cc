Imports QuickTextHotkeysPro.QuickTextHotkeysShared

''' <summary>The module's jobs, run through the start program.</summary>
Public Class ModuleTests
  ''' <summary>
  ''' Title of the module's dialog that asks for a correspondent's name; the tests find that dialog
  ''' by this text.
  ''' </summary>
  Private Const Prompt As String = "Quick Text Hotkeys Pro - Name Not Found"

  ''' <summary>A new mail to the address, in its compose window.</summary>
  Private Shared Function MailTo(ByVal address As String) As EngineHost.ComposeWindow
    ' Opens a compose window through the host and fills its To box, which gives the name tokens an
    ' address to resolve against.
    Dim compose = Host.NewMail()
    compose.ToBox.Text = address
    Return compose
  End Function

  ''' <summary>Presses the key once the module's one-second guard against double presses has passed.</summary>
  Private Shared Sub PressLater(ByVal hotkey As HookLibrary.KeyStroke)
    ' The module ignores a press within a second of the previous one, so 1100 ms are pumped first,
    ' letting timers run meanwhile. Without this wait the press would be dropped.
    Pump(1100)
    Host.PressHotkey(hotkey)
  End Sub

  <Test>
  Public Sub StartupAddsButtonsRulesAndHotkeys()
    ' A fresh registry is expected to give four explorer buttons and three button rules, with
    ' "Date Time Button" in slot 3. The name list starts empty but still has its Name and Email
    ' columns.
    Dim engine = StartHost()
    AssertEqual("Hot Key Button|Acknowledged Hot Key Button|Thanks Hot Key Button|Date Time Hot Key Button", String.Join("|", engine.MainWindow.ModuleButtonLabels()), "explorer buttons")
    AssertEqual(3, GlobalShared.FindRule("Date Time Button"), "button rules")
    AssertEqual("Name,Email", String.Join(",", GlobalShared.m_NamesTable.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName)), "empty name list")
    ' Restarted so that the hotkey list comes from the rules the first start saved. It should hold
    ' Ctrl-F5, Shift-F5 and Alt-F5 of the three button rules in slot order, then F5, the edit
    ' hotkey, last.
    CloseAll()
    StartHost()
    AssertEqual("Ctrl-F5|Shift-F5|Alt-F5|F5", HotkeyList(), "rule hotkeys, then the edit hotkey")
  End Sub

  <Test>
  Public Sub ComposeWindowGetsButtonsOfRulesThatWantOne()
    ' The title and text hold XML-special characters and a quote, so the ribbon XML written to the
    ' shared settings section must cope with them. In the ribbon text, the token brackets and the
    ' quote each become a tilde: Hello <FirstName>" turns into Hello ~FirstName~~.
    SaveRule(1, "Greeting & <Co>", "F7", "Hello <FirstName>""", more:="ToolbarButtonWanted=True")
    SaveRule(2, "Other", "F8", "Bye")
    Dim compose = StartHost().NewMail()
    ' Only rule 1 wants a button, so rule 2 adds none.
    AssertEqual("Greeting & <Co>", String.Join("|", compose.ModuleButtonLabels()), "compose buttons")
    Dim ribbon As String = GetSetting(App, "ElnetoSoftware", "RibbonQuickTextHotkeysProFrontTab", "")
    AssertTrue(ribbon.Contains("id=""QuickTextHotkeysPro-1""") And ribbon.Contains("Insert into body: Hello ~FirstName~~"), "ribbon XML: " & ribbon)
    Dim xml As New Xml.XmlDocument
    ' Wrapped in a root element because the stored XML is a fragment. Loading it proves it is
    ' well-formed and that the label reads back unescaped.
    xml.LoadXml("<group>" & ribbon & "</group>")
    AssertEqual("Greeting & <Co>", xml.SelectSingleNode("//button/@label").Value, "ribbon XML label")
    ' Once no rule wants a button, the next compose window rewrites the setting to empty. The "x"
    ' default tells an empty value apart from a missing one.
    SaveSetting(App, Section, "ToolbarButtonWanted1", "False")
    Host.NewMail()
    AssertEqual("", GetSetting(App, "ElnetoSoftware", "RibbonQuickTextHotkeysProFrontTab", "x"), "ribbon XML with no button")
  End Sub

  <Test>
  Public Sub RuleHotkeyRunsEveryRuleWithThatKeyOnce()
    ' Rules 1 and 3 share Ctrl-F7, so one press inserts both texts in slot order. The immediate
    ' second press falls inside the one-second guard and adds nothing, giving "one three ".
    SaveRule(1, "A", "Ctrl-F7", "one ")
    SaveRule(2, "B", "F8", "two ")
    SaveRule(3, "C", "Ctrl-F7", "three ")
    Dim compose = StartHost().NewMail()
    AssertTrue(Host.PressHotkey(Key(Keys.F7, ctrl:=True)), "hotkey registered")
    Host.PressHotkey(Key(Keys.F7, ctrl:=True))
    AssertEqual("one three ", compose.BodyBox.Text, "body after a double press")
  End Sub

  <Test>
  Public Sub PlaceholdersAreFilled()
    ' The reply's recipient is in the saved name list, so the correspondent tokens are filled from
    ' that list and the user tokens from the host's account. Day=1 makes the date tomorrow's.
    SaveNames("Christopher Jones", "chris.jones@example.com")
    SaveRule(1, "All", "F7", "<Date;yyyy-MM-dd;Day=1>/<Time;HH>/<UserInputDialog;Case>/<FirstName>.<LastName>.<FullName>/<UserFirstName>.<UserLastName>.<UserFullName>")
    Dim engine = StartHost()
    engine.MainWindow.SelectMail(engine.Mailbox.Inbox(1))
    Dim reply = engine.MainWindow.Reply(False, False)
    ' The input dialog's text box starts with the token's second part, "Case", as its default. The
    ' typed answer 42 replaces the token.
    WhenShown(Function(f) TypeOf f Is QuickTextHotkeysPro.frmUserInput, Sub(f)
                                                                           AssertEqual("Case", FindAll(Of TextBox)(f)(0).Text, "dialog default")
                                                                           FindAll(Of TextBox)(f)(0).Text = "42"
                                                                           Click(f, "OK")
                                                                         End Sub)
    engine.PressHotkey(Key(Keys.F7))
    Dim expected As String = Now.AddDays(1).ToString("yyyy-MM-dd") & "/" & Now.ToString("HH") & "/42/Christopher.Jones.Christopher Jones/Pat.Morgan.Pat Morgan"
    ' StartsWith is used because the reply body also holds the quoted original below the inserted
    ' text.
    AssertTrue(engine.FindComposeWindow(reply.GetInspector()).BodyBox.Text.StartsWith(expected), "body starts with " & expected)
  End Sub

  <Test>
  Public Sub DateTokensApplyMonthThenDayThenYear()
    ' A token applies Month, then Day, then Year, so the first one gives today plus one month,
    ' minus one day, plus two years. Lower-case "date" is accepted, and the two tokens with no
    ' closing bracket stay in the text as typed.
    SaveRule(1, "Dates", "F7", "<Date;yyyy-MM-dd;Month=1;Day=-1;Year=2>|<date;dd.MM>|<Date;MM;Year=1>|<Time;HH:mm>|<Date;yyyy-MM-dd;Day=1>|<Time;HH|<Date;MM")
    Dim compose = StartHost().NewMail()
    Host.PressHotkey(Key(Keys.F7))
    Dim today As Date = Now
    AssertEqual(String.Join("|", today.AddMonths(1).AddDays(-1).AddYears(2).ToString("yyyy-MM-dd"), today.ToString("dd.MM"), today.AddYears(1).ToString("MM"), today.ToString("HH:mm"), today.AddDays(1).ToString("yyyy-MM-dd"), "<Time;HH", "<Date;MM"), compose.BodyBox.Text, "dates, unclosed tokens kept")
  End Sub

  <Test>
  Public Sub UnknownCorrespondentIsAskedForOrGuessed()
    SaveSetting(App, Section, "EnablePromptForName", "1")
    SaveRule(1, "Hi", "F7", "Hi <FirstName>!")
    StartHost()
    Dim first = MailTo("frank.miller@example.net")
    WhenShown(Function(f) f.Text = Prompt, Sub(f)
                                            ' The dialog opens with the address and with a first
                                            ' and last name guessed from its dotted local part.
                                            ' Box 1 is the first name and box 2 the last name.
                                            AssertEqual("frank.miller@example.net|Frank|Miller", String.Join("|", FindAll(Of TextBox)(f).Select(Function(b) b.Text)), "guessed name")
                                            FindAll(Of TextBox)(f)(1).Text = "Franky"
                                            Click(f, "OK")
                                          End Sub)
    Host.PressHotkey(Key(Keys.F7))
    AssertEqual("Hi Franky!", first.BodyBox.Text, "answered name")
    ' The answer is saved to the name list file together with the guessed last name.
    AssertTrue(IO.File.ReadAllText(NameListFile()).Contains("Franky Miller"), "name list saved")

    Dim cancelled = MailTo("zoe@example.net")
    ' Cancel stops the insert, so the body stays empty.
    WhenShown(Function(f) f.Text = Prompt, Sub(f) Click(f, "Cancel"))
    PressLater(Key(Keys.F7))
    AssertEqual("", cancelled.BodyBox.Text, "text after Cancel")

    ' With the prompt off and the automatic name list on, the guessed name is added and saved
    ' without asking. The same press already uses that name.
    SaveSetting(App, Section, "EnablePromptForName", "0")
    SaveSetting(App, Section, "EnableAutoNameList", "1")
    Dim guessed = MailTo("carlos.diaz@example.net")
    PressLater(Key(Keys.F7))
    AssertTrue(IO.File.ReadAllText(NameListFile()).Contains("<Row1>Carlos Diaz</Row1>"), "guessed name added and saved without asking")
    AssertEqual("Hi Carlos!", guessed.BodyBox.Text, "guessed name used by the press that adds it")

    ' This address yields no last name. The dialog is expected to appear even with the prompt off,
    ' and once a last name is supplied the guessed first name is inserted.
    Dim lastMissing = MailTo("zoe@example.net")
    WhenShown(Function(f) f.Text = Prompt, Sub(f)
                                            FindAll(Of TextBox)(f)(2).Text = "Adams"
                                            Click(f, "OK")
                                          End Sub)
    PressLater(Key(Keys.F7))
    AssertEqual("Hi Zoe!", lastMissing.BodyBox.Text, "asked when the last name is missing")
  End Sub

  <Test>
  Public Sub SubjectGetsTextOnceBeforeOrAfter()
    ' "Subject" prepends and "SubjectAfter" appends. F7 is pressed twice, past the guard, yet the
    ' prefix appears only once, and the body is left untouched.
    SaveRule(1, "Tag", "F7", "[S] ", "Subject")
    SaveRule(2, "Tail", "F8", " [A]", "SubjectAfter")
    Dim compose = StartHost().NewMail()
    compose.SubjectBox.Text = "Report"
    Host.PressHotkey(Key(Keys.F7))
    PressLater(Key(Keys.F7))
    PressLater(Key(Keys.F8))
    AssertEqual("[S] Report [A]", compose.SubjectBox.Text, "subject")
    AssertEqual("", compose.BodyBox.Text, "body")
  End Sub

  <Test>
  Public Sub BodyPlacements()
    ' In a reply, rule 4 goes at the caret, which is set one character in. Rule 1 goes at the very
    ' top, rule 2 at the end, and rule 3 before the quoted message's header, with its RTF
    ' paragraphs becoming separate lines.
    SaveRule(1, "Top", "F7", "TOP ", "Top Of Body")
    SaveRule(2, "End", "F8", " END", "Bottom Of Body")
    SaveRule(3, "Header", "F9", "HDR1 HDR2", "Insert Before Next Email Header", "{\rtf1\ansi HDR1\par HDR2\par}")
    SaveRule(4, "Here", "F10", "CUR ")
    Dim engine = StartHost()
    engine.MainWindow.SelectMail(engine.Mailbox.Inbox(0))
    Dim reply = engine.MainWindow.Reply(False, False)
    Dim body = engine.FindComposeWindow(reply.GetInspector()).BodyBox
    body.Select(1, 0)
    engine.PressHotkey(Key(Keys.F10))
    PressLater(Key(Keys.F7))
    PressLater(Key(Keys.F8))
    PressLater(Key(Keys.F9))
    ' The expected start shows the final order: top text, then caret text, then the header rule's
    ' two lines just before the "From:" line.
    AssertTrue(body.Text.StartsWith("TOP " & vbLf & "CUR " & vbLf & "HDR1" & vbLf & "HDR2" & vbLf & "From: Anna Berg"), "top, caret, header: " & body.Text)
    AssertTrue(body.Text.EndsWith("Anna END"), "bottom")
  End Sub

  <Test>
  Public Sub RichTextUnlessPlainOrAdoptFont()
    ' The rule's bold RTF is inserted as rich text in place of its plain text. With AdoptFont, the
    ' plain text goes in instead, at the caret placed at the end.
    Dim rtf As String = "{\rtf1\ansi{\fonttbl{\f0 Arial;}}\f0\b rich words\b0}"
    SaveRule(1, "Rich", "F7", "plain words", rtf:=rtf)
    SaveRule(2, "Adopt", "F8", "adopted words", rtf:=rtf, more:="AdoptFont=True")
    Dim engine = StartHost()
    Dim compose = engine.NewMail()
    engine.PressHotkey(Key(Keys.F7))
    AssertEqual("rich words", compose.BodyBox.Text, "rich text inserted")
    compose.BodyBox.Select(1, 0)
    AssertTrue(compose.BodyBox.SelectionFont.Bold, "inserted text is bold")
    compose.BodyBox.Select(compose.BodyBox.TextLength, 0)
    PressLater(Key(Keys.F8))
    AssertEqual("rich wordsadopted words", compose.BodyBox.Text, "adopted font: plain text")
    ' This inbox item is expected to give a plain-text reply, where rule 1 inserts its plain text
    ' rather than its RTF.
    engine.MainWindow.SelectMail(engine.Mailbox.Inbox(3))
    Dim plainReply = engine.MainWindow.Reply(False, False)
    PressLater(Key(Keys.F7))
    AssertTrue(engine.FindComposeWindow(plainReply.GetInspector()).BodyBox.Text.StartsWith("plain words"), "plain body gets the plain text")
  End Sub

  <Test>
  Public Sub InlineReplyGetsTextAndSubject()
    ' In an inline reply, the body text goes to the explorer's inline editor and the subject text
    ' to the reply item itself.
    SaveRule(1, "Body", "F7", "Thanks!")
    SaveRule(2, "Tag", "F8", "[Done] ", "Subject")
    Dim engine = StartHost()
    engine.MainWindow.SelectMail(engine.Mailbox.Inbox(0))
    Dim reply = engine.MainWindow.Reply(False, True)
    engine.PressHotkey(Key(Keys.F7))
    PressLater(Key(Keys.F8))
    AssertTrue(engine.MainWindow.InlineEditor.Text.StartsWith("Thanks!"), "inline body")
    AssertEqual("[Done] RE: Project kickoff", reply.Subject, "inline subject")
  End Sub

  <Test>
  Public Sub SendAfterInsertWithAndWithoutPrompt()
    SaveRule(1, "Send", "F7", "Sent text", more:="SendEmailWanted=True")
    SaveRule(2, "Ask", "F8", "Asked text", more:="SendEmailWanted=True;PromptBeforeSend=True")
    StartHost()
    Dim plain = MailTo("dana.lee@example.com")
    Host.PressHotkey(Key(Keys.F7))
    ' The send happens on a later timer tick, not inside the press. WaitFor then waits for the
    ' item to be sent and its window disposed.
    AssertTrue(Not plain.Item.Sent, "sent only on the timer tick")
    WaitFor(Function() plain.Item.Sent AndAlso plain.IsDisposed, "send and close")
    AssertTrue(Host.Mailbox.SentItems.Contains(plain.Item), "listed as sent")

    Dim asked = MailTo("dana.lee@example.com")
    ' Ticking the prompt's check box and answering No keeps this mail unsent and saves
    ' PromptBeforeSend2 as "False", so the next press sends without asking.
    WhenShown(Function(f) f.Name = "InformationBox", Sub(f)
                                                       FindAll(Of CheckBox)(f)(0).Checked = True
                                                       Click(f, "No")
                                                     End Sub)
    PressLater(Key(Keys.F8))
    Pump(500)
    AssertTrue(Not asked.Item.Sent, "No keeps the mail")
    AssertEqual("False", GetSetting(App, Section, "PromptBeforeSend2", ""), "check box turns the prompt off")
    PressLater(Key(Keys.F8))
    WaitFor(Function() asked.Item.Sent, "send without the prompt")
  End Sub

  <Test>
  Public Sub InlineReplyIsSentThroughSafeExplorer()
    SaveRule(1, "Tag", "F7", "[OK] ", "Subject", more:="SendEmailWanted=True")
    Dim engine = StartHost()
    engine.MainWindow.SelectMail(engine.Mailbox.Inbox(0))
    Dim reply = engine.MainWindow.Reply(False, True)
    engine.PressHotkey(Key(Keys.F7))
    ' The inline send goes through the explorer. It counts as done once the reply is sent and the
    ' explorer has no active inline response left.
    WaitFor(Function() reply.Sent AndAlso engine.MainWindow.Explorer.ActiveInlineResponse Is Nothing, "inline send")
    AssertEqual("[OK] RE: Project kickoff", reply.Subject, "sent subject")
  End Sub

  <Test>
  Public Sub EditHotkeyAndHotKeyButtonRunTheChosenRule()
    SaveSetting(App, Section, "EnableEditHotkey", "1")
    SaveSetting(App, Section, "EditHotKeyKeystroke", "Ctrl-F12")
    SaveRule(1, "One", "F7", "one ")
    SaveRule(2, "Two", "F8", "two ")
    Dim engine = StartHost()
    Dim compose = engine.NewMail()
    ' Answer for the rules grid that both the edit hotkey and the Hot Key Button open: select row
    ' 2 (rule "Two") and run it.
    Dim chooseSecond As Action(Of Form) = Sub(f)
                                            FindAll(Of C1.Win.C1FlexGrid.C1FlexGrid)(f)(0).RowSel = 2
                                            Click(f, "Run Selected Rule")
                                          End Sub
    WhenShown(Function(f) TypeOf f Is QuickTextHotkeysPro.frmGridRules, chooseSecond)
    engine.PressHotkey(Key(Keys.F12, ctrl:=True))
    AssertEqual("two ", compose.BodyBox.Text, "rule chosen after the edit hotkey")

    engine.MainWindow.SelectMail(engine.Mailbox.Inbox(0))
    engine.MainWindow.Reply(False, True)
    WhenShown(Function(f) TypeOf f Is QuickTextHotkeysPro.frmGridRules, chooseSecond)
    Pump(1100)
    ' Button 100 is the first explorer button, the Hot Key Button. The pump before it waits out
    ' the one-second guard after the previous run.
    engine.MainWindow.ClickModuleButton(100)
    AssertTrue(engine.MainWindow.InlineEditor.Text.StartsWith("two "), "rule chosen after the Hot Key Button")

    Dim before As String = engine.MainWindow.InlineEditor.Text
    ' With the count set to 0 the grid lists no rules, so Run Selected Rule inserts nothing.
    SaveSetting(App, Section, "HotkeyCount", "0")
    WhenShown(Function(f) TypeOf f Is QuickTextHotkeysPro.frmGridRules, Sub(f) Click(f, "Run Selected Rule"))
    Pump(1100)
    engine.MainWindow.ClickModuleButton(100)
    AssertEqual(before, engine.MainWindow.InlineEditor.Text, "Run with no rules runs none")
  End Sub

  <Test>
  Public Sub ButtonsRunTheirRuleAndCreateAMissingOne()
    SaveRule(1, "Greeting", "F7", "Hello ", more:="ToolbarButtonWanted=True")
    Dim engine = StartHost()
    Dim compose = engine.NewMail()
    ' Compose button 1 belongs to rule 1, the only rule that wants a button.
    compose.ClickModuleButton(1)
    AssertEqual("Hello ", compose.BodyBox.Text, "compose button runs its rule")

    engine.MainWindow.SelectMail(engine.Mailbox.Inbox(0))
    engine.MainWindow.Reply(False, True)
    Pump(1100)
    ' Button 103 is the fourth explorer button, tied to the Date Time button rule. The inserted
    ' text starts with the date in MM/dd/yyyy form.
    engine.MainWindow.ClickModuleButton(103)
    AssertTrue(engine.MainWindow.InlineEditor.Text.StartsWith("Date: " & Now.ToString("MM/dd/yyyy")), "Date Time button: " & engine.MainWindow.InlineEditor.Text)

    ' Rule 1 pushes the start-up button rules into slots 2-4. Renaming slot 3 leaves no rule
    ' titled "Thanks Button", so its button opens the editor on a new rule with that title, and
    ' saving puts the rule in slot 5 and runs it.
    SaveSetting(App, Section, "Title3", "Renamed")
    WhenShown(Function(f) f.Text = "Configure a Hotkey", Sub(f)
                                                           Pump(700)
                                                           Dim title = FindAll(Of C1.Win.C1Input.C1TextBox)(f)(0)
                                                           AssertEqual("Thanks Button", title.Text, "editor opens on the new rule")
                                                           title.Text = ""
                                                           title.Text = "Thanks Button"
                                                           Click(f, "OK")
                                                         End Sub)
    Pump(1100)
    engine.MainWindow.ClickModuleButton(102)
    AssertEqual(5, GlobalShared.FindRule("Thanks Button"), "created in a new slot")
    AssertTrue(engine.MainWindow.InlineEditor.Text.Contains("Thank you"), "created rule runs")
  End Sub

  <Test>
  Public Sub RefreshMessagesSwapEditHotkeyAndDropButtons()
    SaveSetting(App, Section, "EnableEditHotkey", "1")
    ' F9 is the edit hotkey at start. RefreshHotkey takes the old key from OldHotKeyKeystroke and
    ' the new key from EditHotKeyKeystroke.
    SaveSetting(App, Section, "EditHotKeyKeystroke", "F9")
    SaveRule(1, "Greeting", "F7", "Hello", more:="ToolbarButtonWanted=True")
    Dim engine = StartHost()
    Dim compose = engine.NewMail()
    SaveSetting(App, Section, "EditHotKeyKeystroke", "F10")
    SaveSetting(App, Section, "OldHotKeyKeystroke", "F9")
    engine.YSSendMessageToModule("QuickTextHotkeysPro", "RefreshHotkey")
    AssertTrue(HotkeyList().Contains("F10") And Not HotkeyList().Contains("F9"), "new edit hotkey replaces the old: " & HotkeyList())
    ' With the edit hotkey disabled, refreshing with F10 as the old key unregisters it and
    ' registers no replacement.
    SaveSetting(App, Section, "EnableEditHotkey", "0")
    SaveSetting(App, Section, "OldHotKeyKeystroke", "F10")
    engine.YSSendMessageToModule("QuickTextHotkeysPro", "RefreshHotkey")
    AssertTrue(Not HotkeyList().Contains("F10"), "disabled: none left")
    ' After RefreshInspectorButton, the open compose window is expected to show no module buttons.
    engine.YSSendMessageToModule("QuickTextHotkeysPro", "RefreshInspectorButton")
    AssertEqual(0, compose.ModuleButtonLabels().Count, "compose buttons after RefreshInspectorButton")
  End Sub

  <Test>
  Public Sub MenuActionShowsTheOptionsPage()
    Dim engine = StartHost()
    Dim pageType As String = ""
    WhenShown(Function(f) TypeOf f Is EngineHost.OptionsDialog, Sub(f)
                                                                  ' TypeName gives the page's class name. Cancel
                                                                  ' closes the dialog without calling Apply, so no
                                                                  ' options are saved.
                                                                  pageType = TypeName(CType(f, EngineHost.OptionsDialog).Page)
                                                                  Click(f, "Cancel")
                                                                End Sub)
    ' The module's menu action is the first item of the Tools menu.
    engine.MainWindow.ToolsMenu.DropDownItems(0).PerformClick()
    AssertEqual("UC1", pageType, "options page")
  End Sub

  <Test>
  Public Sub ReplyGetsTheAutoSalutation()
    SaveSetting(App, Section, "EnableAutoSalutationOnReply", "1")
    SaveNames("Anna Berg", "anna.berg@example.org", "Christopher Jones", "chris.jones@example.com")
    ' With the auto salutation on, this rule's greeting is expected at the top of replies, filled
    ' from the name list.
    SaveRule(1, "Auto Salutation", "Ctrl-F6", "Dear <FullName>," & vbCrLf, "Top Of Body")
    Dim engine = StartHost()
    engine.MainWindow.SelectMail(engine.Mailbox.Inbox(1))
    engine.MainWindow.SelectMail(engine.Mailbox.Inbox(0))
    Dim reply = engine.MainWindow.Reply(False, False)
    ' The salutation arrives without any hotkey press, so WaitFor polls the reply window until it
    ' appears.
    WaitFor(Function() engine.FindComposeWindow(reply.GetInspector()).BodyBox.Text.StartsWith("Dear Anna Berg,"), "salutation in the reply window")
    ' Waits out the guard before the inline reply-all, which greets the other sender in the inline
    ' editor.
    Pump(1100)
    engine.MainWindow.SelectMail(engine.Mailbox.Inbox(1))
    engine.MainWindow.Reply(True, True)
    WaitFor(Function() engine.MainWindow.InlineEditor.Text.StartsWith("Dear Christopher Jones,"), "salutation in the inline reply to all")
  End Sub

  <Test>
  Public Sub ShutdownCleansUpAndLogs()
    Dim engine = StartHost()
    ' Closing the main window shuts the engine down. The module must then drop its engine
    ' reference and write its shutdown line to the log.
    engine.MainWindow.Close()
    Host = Nothing
    AssertTrue(GlobalShared.m_engine Is Nothing, "engine dropped")
    Dim folder As String = ElnetoShared.CYSUtil.YSUtil_GetAppDataFolder(False)
    AssertTrue(IO.File.ReadAllText(folder & "QuickTextHotkeysPro.log").Contains("Shutdown: QuickTextHotkeysPro is stopping"), "module log")
  End Sub

  <Test>
  Public Sub ScanForNamesGuessesFromTheAddress()
    ' A dotted local part gives a first and a last name, a single word gives only a first name,
    ' and "Last,First" is reversed. Text with no "@" becomes the whole first name, and each name
    ' is capitalized.
    Dim cases As New Dictionary(Of String, String) From {
      {"john.smith@example.com", "John|Smith"}, {"jsmith@example.com", "Jsmith|"},
      {"Smith,John@example.com", "John|Smith"}, {"Support Desk", "Support Desk|"}}
    For Each c In cases
      Dim names As New GlobalShared.NamesStut With {.Email = c.Key, .EmailWorkingCopy = c.Key}
      AssertTrue(GlobalShared.ScanForNames(names), "parsed " & c.Key)
      AssertEqual(c.Value, names.FirstName & "|" & names.LastName, c.Key)
    Next
    ' Only a last name, in capitals: it moves to the first name in proper case, and the last name
    ' ends up empty.
    Dim lastOnly As New GlobalShared.NamesStut With {.LastName = "ADAMS"}
    GlobalShared.ScanForNames(lastOnly)
    AssertEqual("Adams|", lastOnly.FirstName & "|" & lastOnly.LastName, "last name only moves to the first")
  End Sub

End Class
