' Stand-in for Outlook's compose (inspector) window: To, Subject and a rich-text body that is the
' inspector's Word document, a Send button, and the buttons the module adds (YSAddButtonInspector).
Imports Microsoft.Office.Interop

Public Class ComposeWindow
  Inherits Form

  Public ReadOnly Property Engine As Engine
  Public ReadOnly Property Inspector As Outlook.Inspector
  Public ReadOnly Property Item As Outlook.MailItem
  Public ReadOnly ToBox As New TextBox With {.Dock = DockStyle.Fill}
  Public ReadOnly SubjectBox As New TextBox With {.Dock = DockStyle.Fill}
  ''' <summary>The body; read-only while the window opens, editable once shown.</summary>
  Public ReadOnly BodyBox As New RichTextBox With {.Dock = DockStyle.Fill, .ReadOnly = True}
  Public ReadOnly SendButton As New Button With {.Text = "Send", .AutoSize = True}
  Public ReadOnly ModuleButtons As New FlowLayoutPanel With {.AutoSize = True, .WrapContents = False}
  Private ReadOnly m_tips As New ToolTip
  Private ReadOnly m_document As Word.Document
  Private m_closed As Boolean

  Public Sub New(ByVal engine As Engine, ByVal inspector As Outlook.Inspector)
    Me.Engine = engine
    Me.Inspector = inspector
    Item = inspector.CurrentItem
    Size = New Size(760, 560)
    KeyPreview = True

    Engine.LoadBody(BodyBox, Item)
    m_document = New Word.Document(BodyBox)
    inspector.WordEditor = m_document
    ToBox.Text = MainWindow.RecipientNames(Item)
    SubjectBox.Text = Item.Subject
    UpdateTitle()
    AddHandler ToBox.TextChanged, Sub() UpdateRecipients()
    AddHandler SubjectBox.TextChanged, Sub() If Item.Subject <> SubjectBox.Text Then Item.Subject = SubjectBox.Text
    AddHandler Item.PropertyChange, AddressOf Item_PropertyChange
    AddHandler SendButton.Click, Sub() Send()

    Dim toolbar As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
    toolbar.Controls.Add(SendButton)
    toolbar.Controls.Add(ModuleButtons)
    Dim fields As New TableLayoutPanel With {.Dock = DockStyle.Top, .ColumnCount = 2, .RowCount = 2, .Height = 56}
    fields.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 60))
    fields.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100))
    fields.Controls.Add(New Label With {.Text = "To...", .AutoSize = True, .Anchor = AnchorStyles.Left}, 0, 0)
    fields.Controls.Add(ToBox, 1, 0)
    fields.Controls.Add(New Label With {.Text = "Subject", .AutoSize = True, .Anchor = AnchorStyles.Left}, 0, 1)
    fields.Controls.Add(SubjectBox, 1, 1)

    Controls.Add(BodyBox)
    Controls.Add(fields)
    Controls.Add(toolbar)
  End Sub

  Private Sub UpdateTitle()
    Text = If(Item.Subject = "", "Untitled", Item.Subject) & " - Message"
  End Sub

  ''' <summary>The module changed the item: show its subject.</summary>
  Private Sub Item_PropertyChange(ByVal name As String)
    If name = "Subject" AndAlso SubjectBox.Text <> Item.Subject Then SubjectBox.Text = Item.Subject
    UpdateTitle()
  End Sub

  ''' <summary>
  ''' Makes the typed recipients (separated by ";" or ",") the item's recipients, resolved through the
  ''' mailbox; recipients still shown by their name keep their address entry.
  ''' </summary>
  Private Sub UpdateRecipients()
    Dim known As New Dictionary(Of String, Outlook.Recipient)(StringComparer.OrdinalIgnoreCase)
    For i As Integer = 1 To Item.Recipients.Count
      Dim r As Outlook.Recipient = Item.Recipients(i)
      Dim shown As String = If(r.AddressEntry Is Nothing, r.Name, r.AddressEntry.Name)
      If Not known.ContainsKey(shown) Then known(shown) = r
    Next
    Item.Recipients.Clear()
    For Each part As String In ToBox.Text.Split(";"c, ","c)
      Dim text As String = part.Trim()
      If text = "" Then Continue For
      Dim old As Outlook.Recipient = Nothing
      If known.TryGetValue(text, old) AndAlso old.AddressEntry IsNot Nothing Then
        Item.Recipients.Add(old.Name).AddressEntry = old.AddressEntry
      Else
        Item.Recipients.Add(text).AddressEntry = Engine.olApp.AddressResolver(text)
      End If
    Next
  End Sub

  ''' <summary>The Send button: MailItem.Send (the engine then closes this window).</summary>
  Public Sub Send()
    Item.Send()
  End Sub

  Protected Overrides Sub OnShown(ByVal e As EventArgs)
    MyBase.OnShown(e)
    BodyBox.ReadOnly = False
  End Sub

  Protected Overrides Sub OnActivated(ByVal e As EventArgs)
    MyBase.OnActivated(e)
    Engine.olApp.ActiveWindow = Inspector
  End Sub

  Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
    Engine.HandleKeyDown(e)
    MyBase.OnKeyDown(e)
  End Sub

  Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
    CloseDown()
    MyBase.OnFormClosed(e)
  End Sub

  ''' <summary>Disposed without Close (as a test harness may do): still tell the engine.</summary>
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing Then CloseDown()
    MyBase.Dispose(disposing)
  End Sub

  Private Sub CloseDown()
    If m_closed Then Exit Sub
    m_closed = True
    RemoveHandler Item.PropertyChange, AddressOf Item_PropertyChange
    If Inspector.WordEditor Is m_document Then Inspector.WordEditor = Nothing
    Engine.ComposeClosed(Me)
  End Sub

#Region "Module buttons"
  Friend Sub AddModuleButton(ByVal button As ModuleButton, ByVal toolTip As String)
    RemoveModuleButtons(Function(b) b.Owner Is button.Owner AndAlso b.ButtonId = button.ButtonId)
    button.AutoSize = True
    m_tips.SetToolTip(button, toolTip)
    AddHandler button.Click, Sub() ClickModuleButton(button.ButtonId)
    ModuleButtons.Controls.Add(button)
  End Sub

  Friend Sub RemoveModuleButtons(ByVal match As Func(Of ModuleButton, Boolean))
    For Each b As ModuleButton In ModuleButtons.Controls.OfType(Of ModuleButton)().Where(match).ToList()
      ModuleButtons.Controls.Remove(b)
      b.Dispose()
    Next
  End Sub

  ''' <summary>Clicks the module button with that id, as a user does: this window becomes active.</summary>
  Public Sub ClickModuleButton(ByVal buttonId As Integer)
    Engine.ActivateWindow(Me)
    Engine.ClickButton(ModuleButtons.Controls.OfType(Of ModuleButton)().First(Function(b) b.ButtonId = buttonId))
  End Sub

  ''' <summary>The labels of the module buttons shown.</summary>
  Public Function ModuleButtonLabels() As List(Of String)
    Return ModuleButtons.Controls.OfType(Of ModuleButton)().Select(Function(b) b.Text).ToList()
  End Function
#End Region

End Class
