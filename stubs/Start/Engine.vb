' Stand-in for the maker's add-in engine (ElnetoSoftware Engine) and for Outlook's windows, the host
' program the add-in runs in. The engine loads the module and its options page from its own folder as
' the real engine loads plug-ins, creates the module by ProgId, opens the main (explorer) window over the
' stand-in mailbox, and passes hotkeys, button clicks, menu actions, item events and messages on to the
' module (IEngineAPI).
Imports System.IO
Imports System.Reflection
Imports ElnetoInterfaceEngine
Imports ElnetoSoftwareEngine
Imports HookLibrary
Imports Microsoft.Office.Interop
Imports OutlookStandIn

Public Module Program
  <STAThread>
  Public Sub Main()
    Application.EnableVisualStyles()
    Dim engine As New Engine
    ' Like Outlook, an exception in an add-in's window is logged, not the end of the program. No message
    ' box: Mono ends the program on an exception raised while another is handled.
    AddHandler Application.ThreadException, Sub(s, e) engine.WriteToLog(Nothing, "Add-in error", e.Exception.ToString())
    Application.Run(engine.Start())
  End Sub
End Module

''' <summary>A button a module added to a window; a click calls the module's YSButtonAction.</summary>
Public Class ModuleButton
  Inherits Button
  Public Property Owner As IModuleAPI
  Public Property ButtonId As Integer
  Public Property ButtonTag As String
End Class

Public Class Engine
  Implements IEngineAPI

  ' The plug-in the engine loads: the module and its options page, by file and ProgId.
  Public Const ModuleFile As String = "QuickTextHotkeysPro.dll"
  Public Const ModuleProgId As String = "CQuickTextHotkeysPro_NET.CQuickTextHotkeysPro"
  Public Const OptionsFile As String = "QuickTextHotkeysProProp.dll"
  Public Const OptionsProgId As String = "UC1_NET.UC1"

  Private WithEvents m_app As New Outlook.Application
  Private ReadOnly m_hotkeys As New List(Of CUIElement)
  Private ReadOnly m_itemSubscribers As New List(Of IModuleAPI)
  Private ReadOnly m_optionPages As New Dictionary(Of String, String)
  Private m_lastItem As Object
  Private m_running As Boolean

  Public ReadOnly Property Mailbox As Mailbox
  Public ReadOnly Property Modules As New List(Of IModuleAPI)
  Public ReadOnly Property MainWindow As MainWindow
  Public ReadOnly Property ComposeWindows As New List(Of ComposeWindow)

  ''' <summary>
  ''' Loads the mailbox (default: Mailbox.xml beside the program) and the plug-in, starts the module,
  ''' opens the main window and returns it once shown.
  ''' </summary>
  Public Function Start(Optional ByVal mailboxPath As String = Nothing) As MainWindow
    Dim folder As String = Path.GetDirectoryName(GetType(Engine).Assembly.Location)
    If mailboxPath Is Nothing Then mailboxPath = Path.Combine(folder, "Mailbox.xml")
    _Mailbox = Mailbox.Load(mailboxPath, m_app)

    Assembly.LoadFrom(Path.Combine(folder, ModuleFile))
    Assembly.LoadFrom(Path.Combine(folder, OptionsFile))
    Dim addIn As IModuleAPI = CreateObject(ModuleProgId)
    Modules.Add(addIn)
    m_optionPages(addIn.RegistryName) = OptionsProgId
    Dim engineRef As Object = Me
    addIn.YSStartup(engineRef)
    m_running = True

    Dim explorer As New Outlook.Explorer(m_app)
    AddHandler explorer.SelectionChange, AddressOf Explorer_SelectionChange
    m_app.ActiveWindow = explorer
    _MainWindow = New MainWindow(Me, explorer)
    For Each m As IModuleAPI In Modules
      MainWindow.AddModuleMenu(m)
      m.YSExplorerOpen(explorer)
    Next
    MainWindow.Show()
    Return MainWindow
  End Function

  ''' <summary>Closes the compose windows and shuts the modules down; the main window calls it on close.</summary>
  Public Sub Shutdown()
    If Not m_running Then Exit Sub
    m_running = False
    For Each w As ComposeWindow In ComposeWindows.ToArray()
      w.Close()
    Next
    For Each m As IModuleAPI In Modules
      m.YSExplorerClose(MainWindow.Explorer)
      m.YSShutdown()
    Next
    Modules.Clear()
    m_hotkeys.Clear()
    m_itemSubscribers.Clear()
  End Sub

#Region "Windows"
  ''' <summary>A compose window for a new mail.</summary>
  Public Function NewMail() As ComposeWindow
    Return OpenInspector(m_app.CreateMailItem())
  End Function

  ''' <summary>Opens the item in a compose window (or brings its open window forward) and makes it active.</summary>
  Public Function OpenInspector(ByVal item As Outlook.MailItem) As ComposeWindow
    Dim inspector As Outlook.Inspector = item.GetInspector()
    Dim w As ComposeWindow = FindComposeWindow(inspector)
    If w Is Nothing Then
      w = New ComposeWindow(Me, inspector)
      ComposeWindows.Add(w)
      For Each m As IModuleAPI In Modules
        m.YSInspectorOpen(inspector)
      Next
      w.Show()
    End If
    ActivateWindow(w)
    Return w
  End Function

  Public Function FindComposeWindow(ByVal inspector As Outlook.Inspector) As ComposeWindow
    Return ComposeWindows.FirstOrDefault(Function(w) w.Inspector Is inspector)
  End Function

  ''' <summary>
  ''' Makes a window the active one: a MainWindow or ComposeWindow, or its Explorer or Inspector.
  ''' Application.ActiveWindow is set at once (focus under Xvfb is unreliable).
  ''' </summary>
  Public Sub ActivateWindow(ByVal window As Object)
    Dim form As Form = TryCast(window, Form)
    If TypeOf window Is Outlook.Explorer Then form = MainWindow
    If TypeOf window Is Outlook.Inspector Then form = FindComposeWindow(window)
    If TypeOf form Is ComposeWindow Then
      m_app.ActiveWindow = CType(form, ComposeWindow).Inspector
    ElseIf form IsNot Nothing Then
      m_app.ActiveWindow = MainWindow.Explorer
    End If
    If form IsNot Nothing Then form.Activate()
  End Sub

  ''' <summary>Called by a compose window as it closes.</summary>
  Friend Sub ComposeClosed(ByVal w As ComposeWindow)
    ComposeWindows.Remove(w)
    For Each m As IModuleAPI In Modules
      m.YSInspectorClose(w.Inspector)
    Next
    If m_app.ActiveWindow Is w.Inspector Then m_app.ActiveWindow = MainWindow.Explorer
  End Sub

  ''' <summary>The module asked an inspector to show itself: pop an inline reply out into a compose window.</summary>
  Private Sub m_app_InspectorActivating(ByVal inspector As Outlook.Inspector) Handles m_app.InspectorActivating
    Dim item As Outlook.MailItem = inspector.CurrentItem
    If item Is MainWindow.Explorer.ActiveInlineResponse Then MainWindow.CloseInline(True)
    OpenInspector(item)
  End Sub

  ''' <summary>After a send: keep the editor's text in the item, close its window or inline reply, file it as sent.</summary>
  Private Sub m_app_ItemSent(ByVal item As Outlook.MailItem) Handles m_app.ItemSent
    Dim w As ComposeWindow = FindComposeWindow(item.GetInspector())
    If w IsNot Nothing Then
      StoreBody(w.BodyBox, item)
      w.Close()
    ElseIf item Is MainWindow.Explorer.ActiveInlineResponse Then
      MainWindow.CloseInline(True)
    End If
    Mailbox.AddSent(item)
    MainWindow.RefreshMailList()
  End Sub

  ''' <summary>Fills an editor from the item's body: RTF when it starts with {\rtf, else plain text.</summary>
  Public Shared Sub LoadBody(ByVal box As RichTextBox, ByVal item As Outlook.MailItem)
    If item.Body.StartsWith("{\rtf") Then
      box.Rtf = item.Body
    Else
      box.Text = item.Body
    End If
  End Sub

  ''' <summary>Writes an editor back to the item's body, as RTF unless the item is plain text.</summary>
  Public Shared Sub StoreBody(ByVal box As RichTextBox, ByVal item As Outlook.MailItem)
    If item.BodyFormat = Outlook.OlBodyFormat.olFormatPlain Then
      item.Body = box.Text
    Else
      item.Body = box.Rtf
    End If
  End Sub
#End Region

#Region "Input from the windows"
  ''' <summary>Passes a keystroke to every module that registered it; True when one did.</summary>
  Public Function PressHotkey(ByVal hotkey As KeyStroke) As Boolean
    Dim owners As List(Of IModuleAPI) = m_hotkeys.Where(Function(h) h.Hotkey.IsMatch(hotkey)).Select(Function(h) h.Owner).Distinct().ToList()
    For Each owner As IModuleAPI In owners
      Dim key As KeyStroke = hotkey
      owner.YSHotkeyAction(key)
    Next
    Return owners.Count > 0
  End Function

  ''' <summary>KeyDown of every window (KeyPreview): a registered hotkey goes to its module and is handled.</summary>
  Friend Sub HandleKeyDown(ByVal e As KeyEventArgs)
    Select Case e.KeyCode
      Case Keys.ControlKey, Keys.ShiftKey, Keys.Menu
        Exit Sub
    End Select
    Dim key As New KeyStroke With {.KeyCode = e.KeyCode, .Alt = e.Alt, .Ctrl = e.Control, .Shift = e.Shift}
    If PressHotkey(key) Then
      e.Handled = True
      e.SuppressKeyPress = True
    End If
  End Sub

  ''' <summary>A click on a module's button.</summary>
  Public Sub ClickButton(ByVal button As ModuleButton)
    Dim id As Integer = button.ButtonId
    Dim cancel As Boolean = False
    button.Owner.YSButtonAction(id, cancel)
  End Sub

  Private Sub Explorer_SelectionChange()
    Dim selection As Outlook.Selection = MainWindow.Explorer.Selection
    If selection.Count = 0 Then Exit Sub
    Dim item As Object = selection.Item(selection.Count)
    If item Is m_lastItem Then Exit Sub
    m_lastItem = item
    For Each m As IModuleAPI In m_itemSubscribers.ToArray()
      Dim selector As EventSelectors.EventSelectorType = EventSelectors.EventSelectorType.olexplorer_ItemChange
      Dim cancel As Boolean = False
      m.YSItemEvent(selector, item, cancel, "", "")
    Next
  End Sub
#End Region

#Region "Options dialog"
  ''' <summary>Creates a module's options dialog (its page created by ProgId) and shows it without blocking.</summary>
  Public Function ShowOptionsDialog(ByVal registryName As String) As OptionsDialog
    Dim dialog As New OptionsDialog(Me, FindModule(registryName), m_optionPages(registryName))
    dialog.Show(MainWindow)
    Return dialog
  End Function

  Public Function FindModule(ByVal registryName As String) As IModuleAPI
    Return Modules.FirstOrDefault(Function(m) m.RegistryName = registryName)
  End Function
#End Region

#Region "IEngineAPI"
  Public ReadOnly Property olApp As Outlook.Application Implements IEngineAPI.olApp
    Get
      Return m_app
    End Get
  End Property

  Public Function YSAddHotkey(ByVal caller As IModuleAPI, ByVal hotkey As KeyStroke) As Integer Implements IEngineAPI.YSAddHotkey
    m_hotkeys.Add(New CUIElement With {.Hotkey = hotkey, .Owner = caller})
  End Function

  Public Function YSRemoveHotkey(ByVal caller As IModuleAPI, ByVal hotkey As KeyStroke) As Integer Implements IEngineAPI.YSRemoveHotkey
    Dim found As CUIElement = m_hotkeys.FirstOrDefault(Function(h) h.Owner Is caller AndAlso h.Hotkey.IsMatch(hotkey))
    If found IsNot Nothing Then m_hotkeys.Remove(found)
  End Function

  Public Function YSGetHotkeyList() As System.Collections.ObjectModel.Collection(Of Object) Implements IEngineAPI.YSGetHotkeyList
    Dim list As New System.Collections.ObjectModel.Collection(Of Object)
    For Each h As CUIElement In m_hotkeys
      list.Add(h)
    Next
    Return list
  End Function

  Public Function YSAddButtonExplorer(ByVal caller As IModuleAPI, ByVal buttonId As Integer, ByVal faceId As Integer, ByVal toolTip As String, ByVal beginGroup As Boolean, ByVal explorer As Outlook.Explorer, ByVal tag As String, ByVal label As String) As Integer Implements IEngineAPI.YSAddButtonExplorer
    MainWindow.AddModuleButton(New ModuleButton With {.Owner = caller, .ButtonId = buttonId, .ButtonTag = tag, .Text = label}, toolTip)
  End Function

  Public Function YSAddButtonInspector(ByVal caller As IModuleAPI, ByVal buttonId As Integer, ByVal faceId As Integer, ByVal toolTip As String, ByVal beginGroup As Boolean, ByVal inspector As Outlook.Inspector, ByVal tag As String, ByVal label As String) As Integer Implements IEngineAPI.YSAddButtonInspector
    Dim w As ComposeWindow = FindComposeWindow(inspector)
    If w IsNot Nothing Then w.AddModuleButton(New ModuleButton With {.Owner = caller, .ButtonId = buttonId, .ButtonTag = tag, .Text = label}, toolTip)
  End Function

  ''' <summary>Drops the compose-window buttons of the module with that friendly name, or with that tag.</summary>
  Public Function YSRemoveButtonInspector(ByVal caller As IModuleAPI, ByVal friendlyName As String) As Integer Implements IEngineAPI.YSRemoveButtonInspector
    For Each w As ComposeWindow In ComposeWindows
      w.RemoveModuleButtons(Function(b) b.Owner.FriendlyName = friendlyName OrElse b.ButtonTag = friendlyName)
    Next
  End Function

  Public Function YSSubscribeToItemEvent(ByVal caller As IModuleAPI, ByVal eventSelector As EventSelectors.EventSelectorType, ByVal folderEntryId As String, ByVal folderStoreId As String) As Integer Implements IEngineAPI.YSSubscribeToItemEvent
    If eventSelector = EventSelectors.EventSelectorType.olexplorer_ItemChange AndAlso Not m_itemSubscribers.Contains(caller) Then m_itemSubscribers.Add(caller)
  End Function

  ''' <summary>Shows the module's options dialog modally.</summary>
  Public Function YSShowPerformDialog(ByVal registryName As String) As Integer Implements IEngineAPI.YSShowPerformDialog
    Using dialog As New OptionsDialog(Me, FindModule(registryName), m_optionPages(registryName))
      dialog.ShowDialog(MainWindow)
    End Using
  End Function

  Public Function YSSendMessageToModule(ByVal registryName As String, ByVal theMessage As String) As String Implements IEngineAPI.YSSendMessageToModule
    Dim target As IModuleAPI = FindModule(registryName)
    If target Is Nothing Then Return ""
    Return target.YSSendMessage(theMessage)
  End Function

  ''' <summary>Appends "time module function: msg" to ElnetoEngine.log in the data folder.</summary>
  Public Sub WriteToLog(ByVal caller As IModuleAPI, ByVal functionName As String, ByVal msg As String) Implements IEngineAPI.WriteToLog
    Dim folder As String = ElnetoShared.CYSUtil.YSUtil_GetAppDataFolder(False)
    Directory.CreateDirectory(folder)
    Dim name As String = If(caller Is Nothing, "", caller.RegistryName)
    File.AppendAllText(folder & "ElnetoEngine.log", Now.ToString("s") & " " & name & " " & functionName & ": " & msg & Environment.NewLine)
  End Sub
#End Region

End Class
