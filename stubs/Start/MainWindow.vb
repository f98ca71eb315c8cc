' Stand-in for Outlook's main (explorer) window: the mail list of the stand-in mailbox (inbox and sent
' items), a reading pane that also holds an inline reply, New Mail / Reply / Reply All, the buttons the
' module adds (YSAddButtonExplorer) and a menu item for the module's options (YSMenuAction).
Imports ElnetoInterfaceEngine
Imports Microsoft.Office.Interop

Public Class MainWindow
  Inherits Form

  Public ReadOnly Property Engine As Engine
  Public ReadOnly Property Explorer As Outlook.Explorer
  Public ReadOnly MailList As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True, .HideSelection = False}
  Public ReadOnly ReadingPane As New RichTextBox With {.Dock = DockStyle.Fill, .ReadOnly = True}
  Public ReadOnly ReplyInline As New CheckBox With {.Text = "Reply inline", .AutoSize = True}
  Public ReadOnly ModuleButtons As New FlowLayoutPanel With {.AutoSize = True, .WrapContents = False}
  Public ReadOnly ToolsMenu As New ToolStripMenuItem("&Tools")
  ''' <summary>The editor of the inline reply while one is open, else Nothing.</summary>
  Public Property InlineEditor As RichTextBox
  Private ReadOnly m_inlinePanel As New Panel With {.Dock = DockStyle.Fill, .Visible = False}
  Private ReadOnly m_inlineHeader As New Label With {.Dock = DockStyle.Top, .Height = 36}
  Private ReadOnly m_tips As New ToolTip
  Private m_syncing As Boolean

  Public Sub New(ByVal engine As Engine, ByVal explorer As Outlook.Explorer)
    Me.Engine = engine
    Me.Explorer = explorer
    Text = "Inbox - " & engine.Mailbox.UserName & " - Outlook (stand-in)"
    Size = New Size(1000, 640)
    KeyPreview = True

    Dim menu As New MenuStrip
    Dim fileMenu As New ToolStripMenuItem("&File")
    fileMenu.DropDownItems.Add("E&xit", Nothing, Sub() Close())
    menu.Items.Add(fileMenu)
    menu.Items.Add(ToolsMenu)

    Dim toolbar As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
    toolbar.Controls.Add(NewButton("New Mail", Sub() engine.NewMail()))
    toolbar.Controls.Add(NewButton("Reply", Sub() Reply(False, ReplyInline.Checked)))
    toolbar.Controls.Add(NewButton("Reply All", Sub() Reply(True, ReplyInline.Checked)))
    ReplyInline.Margin = New Padding(3, 8, 12, 3)
    toolbar.Controls.Add(ReplyInline)
    toolbar.Controls.Add(ModuleButtons)

    MailList.Columns.Add("From / To", 190)
    MailList.Columns.Add("Subject", 280)
    MailList.Columns.Add("Folder", 60)
    AddHandler MailList.SelectedIndexChanged, Sub() If Not m_syncing Then SyncSelection()

    Dim inlineButtons As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
    inlineButtons.Controls.Add(NewButton("Send", Sub() CType(Explorer.ActiveInlineResponse, Outlook.MailItem).Send()))
    inlineButtons.Controls.Add(NewButton("Pop Out", Sub() CType(Explorer.ActiveInlineResponse, Outlook.MailItem).GetInspector().Activate()))
    inlineButtons.Controls.Add(NewButton("Discard", Sub() CloseInline(False)))
    m_inlinePanel.Controls.Add(m_inlineHeader)
    m_inlinePanel.Controls.Add(inlineButtons)

    Dim split As New SplitContainer With {.Dock = DockStyle.Fill}
    split.Panel1.Controls.Add(MailList)
    split.Panel2.Controls.Add(ReadingPane)
    split.Panel2.Controls.Add(m_inlinePanel)

    Controls.Add(split)
    AddHandler Load, Sub() split.SplitterDistance = 560
    Controls.Add(toolbar)
    Controls.Add(menu)
    MainMenuStrip = menu
    RefreshMailList()
  End Sub

  Private Shared Function NewButton(ByVal text As String, ByVal action As Action) As Button
    Dim b As New Button With {.Text = text, .AutoSize = True}
    AddHandler b.Click, Sub() action()
    Return b
  End Function

  Protected Overrides Sub OnActivated(ByVal e As EventArgs)
    MyBase.OnActivated(e)
    Engine.olApp.ActiveWindow = Explorer
  End Sub

  Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
    Engine.HandleKeyDown(e)
    MyBase.OnKeyDown(e)
  End Sub

  Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
    ' Closing this window shuts the engine down, which closes every open compose window and shuts
    ' the modules down; Outlook instead keeps running while a compose window is still open after
    ' its last main window has closed.
    Engine.Shutdown()
    MyBase.OnFormClosed(e)
  End Sub

  ''' <summary>Disposed without Close (as a test harness may do): the engine still shuts down.</summary>
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then Engine.Shutdown()
    MyBase.Dispose(disposing)
  End Sub

#Region "Module buttons and menu"
  Friend Sub AddModuleButton(ByVal button As ModuleButton, ByVal toolTip As String)
    button.AutoSize = True
    m_tips.SetToolTip(button, toolTip)
    AddHandler button.Click, Sub() ClickModuleButton(button.ButtonId)
    ModuleButtons.Controls.Add(button)
  End Sub

  Friend Sub AddModuleMenu(ByVal owner As IModuleAPI)
    ToolsMenu.DropDownItems.Add(owner.FriendlyName & " Options...", Nothing,
      Sub()
        Dim menuId As Integer = 1
        Dim cancel As Boolean = False
        owner.YSMenuAction(menuId, cancel)
      End Sub)
  End Sub

  ''' <summary>Clicks the module button with that id, as a user does: the main window becomes active.</summary>
  Public Sub ClickModuleButton(ByVal buttonId As Integer)
    Engine.ActivateWindow(Me)
    Engine.ClickButton(ModuleButtons.Controls.OfType(Of ModuleButton)().First(Function(b) b.ButtonId = buttonId))
  End Sub

  ''' <summary>The labels of the module buttons shown.</summary>
  Public Function ModuleButtonLabels() As List(Of String)
    Return ModuleButtons.Controls.OfType(Of ModuleButton)().Select(Function(b) b.Text).ToList()
  End Function
#End Region

#Region "Mail list"
  ''' <summary>Lists the inbox and the sent items (marked "Sent"), keeping the selection.</summary>
  Public Sub RefreshMailList()
    Dim selected As List(Of Object) = MailList.SelectedItems.Cast(Of ListViewItem)().Select(Function(i) i.Tag).ToList()
    m_syncing = True
    MailList.BeginUpdate()
    MailList.Items.Clear()
    For Each m As Outlook.MailItem In Engine.Mailbox.Inbox
      AddRow(m, m.Sender.Name, "Inbox")
    Next
    For Each m As Outlook.MailItem In Engine.Mailbox.SentItems
      AddRow(m, "To: " & RecipientNames(m), "Sent").ForeColor = Color.DimGray
    Next
    For Each row As ListViewItem In MailList.Items
      row.Selected = selected.Contains(row.Tag)
    Next
    MailList.EndUpdate()
    m_syncing = False
  End Sub

  Private Function AddRow(ByVal item As Outlook.MailItem, ByVal who As String, ByVal folder As String) As ListViewItem
    Dim row As ListViewItem = MailList.Items.Add(who)
    row.SubItems.Add(item.Subject)
    row.SubItems.Add(folder)
    row.Tag = item
    Return row
  End Function

  Public Shared Function RecipientNames(ByVal item As Outlook.MailItem) As String
    Dim names As New List(Of String)
    For i As Integer = 1 To item.Recipients.Count
      Dim r As Outlook.Recipient = item.Recipients(i)
      names.Add(If(r.AddressEntry Is Nothing, r.Name, r.AddressEntry.Name))
    Next
    Return String.Join("; ", names)
  End Function

  ''' <summary>Selects the one mail, as a click in the list does (Explorer.SetSelection).</summary>
  Public Sub SelectMail(ByVal item As Outlook.MailItem)
    m_syncing = True
    For Each row As ListViewItem In MailList.Items
      row.Selected = row.Tag Is item
    Next
    m_syncing = False
    SyncSelection()
  End Sub

  Private Sub SyncSelection()
    Dim items As List(Of Object) = MailList.SelectedItems.Cast(Of ListViewItem)().Select(Function(i) i.Tag).ToList()
    Explorer.SetSelection(items)
    If items.Count = 0 Then Exit Sub
    Dim item As Outlook.MailItem = items(items.Count - 1)
    Engine.LoadBody(ReadingPane, item)
    ReadingPane.Select(0, 0)
    ' The From, To and Subject lines are inserted into the pane's own text ahead of the body, so
    ' they scroll and select with it; Outlook shows them in a header area kept apart from the
    ' message body.
    ReadingPane.SelectedText = "From: " & item.Sender.Name & vbLf & "To: " & RecipientNames(item) & vbLf & "Subject: " & item.Subject & vbLf & vbLf
  End Sub
#End Region

#Region "Replies"
  ''' <summary>
  ''' Replies to the selected mail (CreateReply raises Reply or ReplyAll) and opens the response
  ''' inline in the reading pane or in a compose window. Returns the response, or Nothing.
  ''' </summary>
  Public Function Reply(ByVal toAll As Boolean, ByVal inline As Boolean) As Outlook.MailItem
    If Explorer.Selection.Count = 0 Then Return Nothing
    Dim item As Outlook.MailItem = TryCast(Explorer.Selection.Item(Explorer.Selection.Count), Outlook.MailItem)
    If item Is Nothing Then Return Nothing
    Dim response As Outlook.MailItem = item.CreateReply(toAll)
    If response Is Nothing Then Return Nothing
    If inline Then
      ShowInline(response)
    Else
      Engine.OpenInspector(response)
    End If
    Return response
  End Function

  ''' <summary>Opens the response in an editable box in the reading pane; it becomes the explorer's inline response.</summary>
  Public Sub ShowInline(ByVal response As Outlook.MailItem)
    If InlineEditor IsNot Nothing Then CloseInline(False)
    InlineEditor = New RichTextBox With {.Dock = DockStyle.Fill}
    Engine.LoadBody(InlineEditor, response)
    m_inlinePanel.Controls.Add(InlineEditor)
    InlineEditor.BringToFront()
    m_inlinePanel.Visible = True
    m_inlinePanel.BringToFront()
    Explorer.ActiveInlineResponse = response
    Explorer.ActiveInlineResponseWordEditor = New Word.Document(InlineEditor)
    AddHandler response.PropertyChange, AddressOf Inline_PropertyChange
    Inline_PropertyChange("Subject")
    Engine.ActivateWindow(Me)
    InlineEditor.Focus()
  End Sub

  Private Sub Inline_PropertyChange(ByVal name As String)
    Dim response As Outlook.MailItem = Explorer.ActiveInlineResponse
    m_inlineHeader.Text = "To: " & RecipientNames(response) & vbLf & "Subject: " & response.Subject
  End Sub

  ''' <summary>Ends the inline reply; with keep the editor's text is written to the item first.</summary>
  Public Sub CloseInline(ByVal keep As Boolean)
    Dim response As Outlook.MailItem = Explorer.ActiveInlineResponse
    If response Is Nothing Then Exit Sub
    If keep Then Engine.StoreBody(InlineEditor, response)
    RemoveHandler response.PropertyChange, AddressOf Inline_PropertyChange
    Explorer.ActiveInlineResponse = Nothing
    Explorer.ActiveInlineResponseWordEditor = Nothing
    m_inlinePanel.Visible = False
    InlineEditor.Dispose()
    InlineEditor = Nothing
  End Sub
#End Region

End Class
