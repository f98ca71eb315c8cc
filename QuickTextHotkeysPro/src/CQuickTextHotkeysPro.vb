' Connects the add-in engine to Outlook so that stored text snippets can be inserted into the mail
' being written, from a hotkey, a ribbon or explorer button, or a reply. The engine calls in
' through the interface methods, starting with YSStartup. That call stores the engine in
' GlobalShared.m_engine, which nearly every other method depends on. YSExplorerOpen and
' YSInspectorOpen register hotkeys and buttons, and YSHotkeyAction and YSButtonAction route a
' press to RunMultHotkeys, then to QuickTextInsert. QuickTextInsert reads index-suffixed registry
' settings, expands tokens such as date, time, input-dialog and name placeholders, and places the
' result in the subject or body. It can then hand the item to a timer that sends it, and a
' separate path watches selected mail items so a reply can run the auto-salutation rule.
Imports ElnetoInterfaceEngine
Imports ElnetoShared
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Outlook
Imports HookLibrary
Imports ElnetoTimers
Imports InfoBox
Imports QuickTextHotkeysPro.QuickTextHotkeysShared
Imports System.Windows.Forms
Imports System.Threading
Imports System.Data
Imports System.Xml
Imports System.Drawing

''' <summary>
''' All per-snippet settings share one numbering: a key such as "TextToInsert" is stored as
''' "TextToInsert1", "TextToInsert2" and so on, up to the value of HotkeyCount. That same index is
''' used as the hotkey tag, the inspector button id and the argument to QuickTextInsert.
''' </summary>
<System.Runtime.InteropServices.ProgId("CQuickTextHotkeysPro_NET.CQuickTextHotkeysPro")> _
Public Class CQuickTextHotkeysPro
  Implements ElnetoInterfaceEngine.IModuleAPI

  ''' <summary>
  ''' Both name-list switches are read as integers, and any nonzero value turns the feature on in
  ''' DoNameReplacement.
  ''' </summary>
  Private Const m_prefEnablePromptForName As String = "EnablePromptForName"
  Private Const m_prefEnableAutoNameList As String = "EnableAutoNameList"
  ''' <summary>
  ''' YSButtonAction checks these ids before falling back to treating a button id as a snippet
  ''' index, so presses with ids 100 to 103 always reach the fixed actions rather than snippets of
  ''' those numbers.
  ''' </summary>
  Private Const m_explorerRulePopupId As Integer = 100
  Private Const m_explorerAcknowledgedId As Integer = 101
  Private Const m_explorerThanksId As Integer = 102
  Private Const m_explorerDateTimeId As Integer = 103
  ''' <summary>
  ''' Returned by Key and also written to the registry under "AddInId" during YSStartup.
  ''' </summary>
  Private Const m_addInId As Integer = 75

#Region "Alt, ctrl, and shift key flag setup"
  ''' <summary>
  ''' These are bit values for a combined modifier number. ConvertOldValues decodes them by
  ''' subtracting from the largest down. For example, 6 gives Shift (6-4=2) and then Ctrl (2-2=0),
  ''' and no Alt.
  ''' </summary>
  Private Const MOD_ALT As Integer = &H1
  Private Const MOD_CONTROL As Integer = &H2
  Private Const MOD_SHIFT As Integer = &H4
  ''' <summary>
  ''' Virtual-key codes, used as offsets into the 256-byte keyboard state buffer m_keys.
  ''' </summary>
  Private Const VK_CONTROL As Integer = &H11
  Private Const VK_SHIFT As Integer = &H10
  Private Const VK_MENU As Integer = &H12
#End Region

#Region "Preference file Constants"
  ''' <summary>
  ''' The edit hotkey opens the rules grid. It is enabled by a nonzero EnableEditHotkey, and its key
  ''' is read from the literal "EditHotKeyKeystroke" setting.
  ''' </summary>
  Private Const m_prefEnableEditHotkey As String = "EnableEditHotkey"
  Private Const m_prefEditHotkeyValue As String = "EditHotKeyValue"
  Private Const m_prefEditHotkeyMods As String = "EditHotKeyMods"
  Private Const m_prefDateFormat As String = "DateFormat"
  Private Const m_prefTimeFormat As String = "TimeFormat"
  Private Const m_oldHotkeyMods = "OldMods"
  Private Const m_oldHotkeyValue = "OldValue"
  ''' <summary>
  ''' Holds the keystroke that the RefreshHotkey message unregisters before the current edit hotkey
  ''' is registered again.
  ''' </summary>
  Private Const m_oldHotkeyKeystroke = "OldHotKeyKeystroke"
  Private Const m_prefTitle As String = "Title"
  Private Const m_prefTextToInsert As String = "TextToInsert"
  Private Const m_prefTextToInsertIntoBody As String = "TextToInsertIntoBody"
  Private Const m_prefRTFToInsert As String = "RTFToInsert"
  Private Const m_prefPlacementWanted As String = "PlacementWanted"
  Private Const m_prefToolbarButtonWanted As String = "ToolbarButtonWanted"
  Private Const m_prefHotkeyMods As String = "HotKeyMods"  'added to 'key to difierentiate from m_oldHotkey Mods
  Private Const m_prefHotkeyValue As String = "HotKeyValue"  'added to 'key to difierentiate from m_oldHotkeyValue
  ''' <summary>
  ''' The keystroke text for each snippet, such as "Shift-F7", parsed by ConvertToKeystroke.
  ''' Snippets that share the same text run together in RunMultHotkeys.
  ''' </summary>
  Private Const m_prefHotkeyKeystroke As String = "HotkeyKeystroke"
  ''' <summary>
  ''' The upper bound of every snippet loop. A missing value reads as 0, so no snippet hotkeys or
  ''' buttons are registered.
  ''' </summary>
  Private Const m_prefHotkeyCount As String = "HotkeyCount"
  Private Const m_prefHotkeyAvailable As String = "HotkeyAvailable"
  Private Const m_prefDebug As String = "Debug"
  Private Const m_prefAcknowledgedToolbarButtonWanted As String = "AcknowledgedToolbarButtonWanted"
  Private Const m_prefThanksToolbarButtonWanted As String = "ThanksToolbarButtonWanted"
  Private Const m_prefDateTimeToolbarButtonWanted As String = "DateTimeToolbarButtonWanted"
#End Region

#Region "Broadcast messages"
  ''' <summary>
  ''' YSSendMessage compares incoming messages to these exact strings, and any other message is
  ''' ignored.
  ''' </summary>
  Private Const m_msgRefreshHotkey As String = "RefreshHotkey"  ' from CEngine
  Private Const m_msgRefreshInspectorButton As String = "RefreshInspectorButton"  ' from CEngine
#End Region

#Region "Hotkey variable"
  ''' <summary>
  ''' Holds the masked tick count of the last accepted run in RunMultHotkeys. YSExplorerOpen resets
  ''' it to 0.
  ''' </summary>
  Private m_lastTickCount As Integer

  Private m_keys(255) As Byte  'Used when Older Alt Control Shift Hotkeys
  ''' <summary>
  ''' A reentrancy flag for YSHotkeyAction. It is set for the whole handling of one key, including
  ''' any modal rules dialog, and every exit path clears it, so the next key is accepted.
  ''' </summary>
  Private m_Hotkey_active As Boolean = False
#End Region

#Region "Delay Send email after macro"
  ''' <summary>
  ''' QuickTextInsert fills the item and index and starts the timer. The tick handler sends the item
  ''' and uses the index to read that snippet's PromptBeforeSend setting.
  ''' </summary>
  Private WithEvents m_HotkeySendEmailTimer As COutlookTimer
  Private m_SendEmailItem As Object
  Private m_SendEmailItemIndex As Integer
#End Region

#Region "Outlook Event variables and items"
  ''' <summary>
  ''' Only the first explorer passed to YSExplorerOpen is kept. Its SelectionChange event maps the
  ''' selected mail into m_olExplorerMailItem, and only that item's Reply and ReplyAll events are
  ''' handled.
  ''' </summary>
  Private WithEvents m_olExplorer As Outlook.Explorer
  Private WithEvents m_olInsp As Outlook.Inspector
  Private WithEvents m_olExplorerMailItem As Outlook.MailItem
#End Region


#Region "Auto Salutation variables and objects"
  ''' <summary>
  ''' Polls every 500 ms after a reply is created until the reply editor is editable, and then runs
  ''' the "Auto Salutation" rule.
  ''' </summary>
  Private WithEvents m_WaitForReplyEditTimer As New System.Windows.Forms.Timer()
  Private ReplyMail As Object

#End Region

  Private Sub Class_Terminate_Renamed()
    ' destroy all objects
    GlobalShared.m_engine = Nothing
  End Sub

#Region "Interface implementation"
  ' properties
  Private ReadOnly Property Key() As String Implements IModuleAPI.Key
    Get
      ' The integer id comes back as its text form, and it is the same number that YSStartup
      ' stores.
      Return m_addInId
    End Get
  End Property

  Private ReadOnly Property RegistryName() As String Implements IModuleAPI.RegistryName
    Get
      ' The section name passed to the engine's perform dialog in YSMenuAction.
      Return "QuickTextHotkeysPro"
    End Get
  End Property

  Private ReadOnly Property FriendlyName() As String Implements IModuleAPI.FriendlyName
    Get
      Return "Quick Text Hotkeys Pro"
    End Get
  End Property

  Private ReadOnly Property User() As String Implements IModuleAPI.User
    Get
      Try
        ' The licence user name chooses the per-customer buttons in YSExplorerOpen and
        ' YSInspectorOpen and the seeded defaults in EnsureSettings. An exception from the final
        ' unguarded call reaches the caller.
        User = CYSUtil.YSUtil_GetUserNameFromVolumeLicenses
      Catch ex As Exception
        User = ""
        CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & ex.Message,,
        "QuickTextHotkeysPro.IModuleAPI_User")
      End Try
      User = CYSUtil.YSUtil_GetUserNameFromVolumeLicenses 'Having lots of trouble with this so we get it twice to hopefully fix it.

    End Get
  End Property

  Private ReadOnly Property Version() As String Implements IModuleAPI.Version
    Get
      ' EnsureSettings compares this to the stored QTHVersion to detect an upgrade.
      Return My.Application.Info.Version.ToString
    End Get
  End Property

  ' methods
  Private Function YSStartup(ByRef Engine As Object) As Integer Implements IModuleAPI.YSStartup
    ' The engine is stored only on the first call, so a later call with a different engine keeps
    ' the first one. The result is never assigned, so it is 0 on success and on error.
    On Error GoTo hell

    ' save local reference to engine interface
    If GlobalShared.m_engine Is Nothing Then
      GlobalShared.m_engine = Engine
    End If

    SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", "AddInId", m_addInId)

    Exit Function
hell:
    CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, vbOKOnly,
    "QuickTextHotkeysPro.Startup")

    Err.Clear()
  End Function

  ''' <summary>
  ''' Parses keystroke text such as "Ctrl-Shift-F7" into modifier flags and a key. Each "Alt-",
  ''' "Ctrl-" or "Shift-" prefix found sets its flag and is removed wherever it appears, so
  ''' "Shift-Ctrl-F7" gives the same result. Because the parameter is ByRef, the caller's variable
  ''' is left holding only the key name, here "F7".
  ''' </summary>
  Private Function ConvertToKeystroke(ByRef mySavedKeystroke As String) As KeyStroke

    ConvertToKeystroke = New KeyStroke
    'Find Alt, Ctrl, Shift Modifiers
    ConvertToKeystroke.Alt = False
    ConvertToKeystroke.Ctrl = False
    ConvertToKeystroke.Shift = False

    ' Contains is case-sensitive, so a lower-case "alt-" is not taken as a modifier. It is left in
    ' the string for the key converter.
    If mySavedKeystroke.Contains("Alt-") Then
      ConvertToKeystroke.Alt = True
      mySavedKeystroke = mySavedKeystroke.Replace("Alt-", "")
    End If
    If mySavedKeystroke.Contains("Ctrl-") Then
      ConvertToKeystroke.Ctrl = True
      mySavedKeystroke = mySavedKeystroke.Replace("Ctrl-", "")
    End If
    If mySavedKeystroke.Contains("Shift-") Then
      ConvertToKeystroke.Shift = True
      mySavedKeystroke = mySavedKeystroke.Replace("Shift-", "")
    End If

    Dim myConverter As New System.Windows.Forms.KeysConverter()
    ' KeysConverter turns the remaining name, such as "F7", into a Keys value. A name it does not
    ' know raises an error, which the caller's handler receives.
    ConvertToKeystroke.KeyCode = myConverter.ConvertFromString(mySavedKeystroke)


  End Function

  ''' <summary>
  ''' Releases objects in a fixed order: the mapped mail item (which detaches its Reply handlers),
  ''' the explorer, and the Redemption MAPI utilities. The engine is cleared last, because
  ''' WriteToLog at the top goes through it.
  ''' </summary>
  Private Function YSShutdown() As Integer Implements IModuleAPI.YSShutdown
    On Error GoTo hell

    WriteToLog("Shutdown", "QuickTextHotkeysPro is stopping")

    ' clean everything up
    ExplorerUnMapUnderlyingItems()
    m_olExplorer = Nothing

    ' clean up Redemption
    Dim MAPIUtils As Redemption.MAPIUtils
    ' Creates the MAPI utilities object from its registered ProgID only to call Cleanup on it, and
    ' then drops it.
    MAPIUtils = CreateObject("SSOutlook.SSMAPIUtils")

    MAPIUtils.Cleanup()
    MAPIUtils = Nothing

    ' Records the stop in the module's own log as well, which does not depend on the engine.
    Dim Log As New CLog
    Log.SaveMessage("QuickTextHotkeysPro", "Shutdown", "QuickTextHotkeysPro is stopping", False)
    Log = Nothing

    ' and the global class
    GlobalShared.m_engine = Nothing

    Exit Function
hell:
    CYSUtil.YSUtil_MsgBox("Error ocurred during shutdown.  Reason: " & Err.Description,,
    "QuickTextHotkeysPro.YSShutdown")
  End Function

  ''' <summary>
  ''' Returns "noerror" for every message, including unknown ones and ones whose handling fails,
  ''' because the value is set before any work and is never changed.
  ''' </summary>
  Private Function YSSendMessage(ByRef theMessage As String) As String Implements ElnetoInterfaceEngine.IModuleAPI.YSSendMessage
    On Error GoTo hell

    YSSendMessage = "noerror"

    ' Unregisters the previous edit hotkey and then registers the current one if it is enabled.
    ' When OldHotKeyKeystroke is missing, the key removed is F5.
    If theMessage = m_msgRefreshHotkey Then
      'Remove the old hotkey first.

      Dim myNewKeystroke As KeyStroke

      'Remove old original Hotkey
      Dim mySavedKeystroke As String = GetSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_oldHotkeyKeystroke, "F5")
      myNewKeystroke = ConvertToKeystroke(mySavedKeystroke)
      GlobalShared.m_engine.YSRemoveHotkey(Me, myNewKeystroke)
      myNewKeystroke = Nothing

      'Put new one in
      Dim boolEnableEditHotkey As Integer = GetSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefEnableEditHotkey, "0")
      ' GetSetting returns text, which is converted on assignment: "0" gives 0 and leaves the edit
      ' hotkey off.
      If boolEnableEditHotkey <> 0 Then
        mySavedKeystroke = GetSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", "EditHotKeyKeystroke", "F5")
        myNewKeystroke = ConvertToKeystroke(mySavedKeystroke)
        GlobalShared.m_engine.YSAddHotkey(Me, myNewKeystroke)
      End If

    ElseIf theMessage = m_msgRefreshInspectorButton Then
      ' Only removes the inspector button named after the module. The buttons come back when
      ' YSInspectorOpen runs for a new window.
      GlobalShared.m_engine.YSRemoveButtonInspector(Me, "Quick Text Hotkeys Pro")
    End If

    Exit Function
hell:
    CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description,,
    "QuickTextHotkeysPro.SendMessage")
  End Function

  ''' <summary>
  ''' Registers the edit hotkey in the same way as the second half of the RefreshHotkey message. The
  ''' result is never assigned, so it stays 0.
  ''' </summary>
  Private Function AddUIHotkey() As Integer
    'Edit Hotkey
    Dim boolEnableEditHotkey As Integer
    Dim mySavedKeystroke As String
    boolEnableEditHotkey = GetSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefEnableEditHotkey, 0)
    If boolEnableEditHotkey <> 0 Then
      mySavedKeystroke = GetSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", "EditHotKeyKeystroke", "F5")
      Dim myNewKeystroke As KeyStroke
      myNewKeystroke = ConvertToKeystroke(mySavedKeystroke)
      GlobalShared.m_engine.YSAddHotkey(Me, myNewKeystroke)
    End If
  End Function

  ''' <summary>
  ''' Runs for each opened explorer and does six things in order. It adds buttons, registers every
  ''' snippet hotkey and then the edit hotkey, seeds settings, subscribes to item events, and loads
  ''' the name list. Hotkeys are registered again on each call.
  ''' </summary>
  Private Function YSExplorerOpen(ByVal explorer As Outlook.Explorer) As Integer Implements IModuleAPI.YSExplorerOpen
    On Error GoTo hell

    ' Campaign Encrypt Explorer Toolbar Button
    If Me.User = "Northwind Credit Union" Then
      'Encrypt Email Button
      Dim mybutton_Id = 1
      ' For three fixed licence names, one explorer button with id 1 is added instead of the four
      ' rule buttons. YSButtonAction has no branch for id 1, so a click runs RunMultHotkeys(1),
      ' which is snippet 1.
      Dim mybuttonTextExplorer As String = "Insert [Encrypt] into the subject"
      Dim mybuttonLabel As String = "Send Securely"

      GlobalShared.m_engine.YSAddButtonExplorer(Me, mybutton_Id, 0, mybuttonTextExplorer, True, explorer, "QuickTextHotkeysPro", mybuttonLabel)
      WriteToLog("YSExplorerOpen", "Mapped button '" & mybuttonLabel & "' into engine")
    ElseIf Me.User = "Harbor Care Alliance" Then
      'Encrypt Email Button
      Dim mybutton_Id = 1
      Dim mybuttonTextExplorer As String = "Insert [SEND SECURE] into the subject"
      Dim mybuttonLabel As String = "Encrypt Email"

      GlobalShared.m_engine.YSAddButtonExplorer(Me, mybutton_Id, 0, mybuttonTextExplorer, True, explorer, "QuickTextHotkeysPro", mybuttonLabel)
      WriteToLog("YSExplorerOpen", "Mapped button '" & mybuttonLabel & "' into engine")

    ElseIf Me.User = "Meadowview Clinic" Then
      'Encrypt Email Button
      Dim mybutton_Id = 1
      Dim mybuttonTextExplorer As String = "Insert [Encrypt Email] into the subject"
      Dim mybuttonLabel As String = "Encrypt Email"

      GlobalShared.m_engine.YSAddButtonExplorer(Me, mybutton_Id, 0, mybuttonTextExplorer, True, explorer, "QuickTextHotkeysPro", mybuttonLabel)
      WriteToLog("YSExplorerOpen", "Mapped button '" & mybuttonLabel & "' into engine")

    Else
      'Rule button
      Dim strMapLabel As String = "Hot Key Button"
      Dim strSuperTip As String = "Run Hot Key Rules Pop-up"
      ' The default licence gets four buttons with ids 100 to 103. YSButtonAction handles each of
      ' them; the first two pass True to the engine and the last two pass False.
      GlobalShared.m_engine.YSAddButtonExplorer(Me, m_explorerRulePopupId, 0, strSuperTip, True, explorer, "QuickTextHotkeysPro-RulesPopup", strMapLabel)

      'Acknowledged
      strMapLabel = "Acknowledged Hot Key Button"
      strSuperTip = "Run Acknowledged Hot Key Rules"
      GlobalShared.m_engine.YSAddButtonExplorer(Me, m_explorerAcknowledgedId, 0, strSuperTip, True, explorer, "QuickTextHotkeysPro-Acknowledged", strMapLabel)

      'Thanks
      strMapLabel = "Thanks Hot Key Button"
      strSuperTip = "Run Thanks Hot Key Rules"
      GlobalShared.m_engine.YSAddButtonExplorer(Me, m_explorerThanksId, 0, strSuperTip, False, explorer, "QuickTextHotkeysPro-Thanks", strMapLabel)

      'Date_Time
      strMapLabel = "Date Time Hot Key Button"
      strSuperTip = "Run Date Time Hot Key Rules"
      GlobalShared.m_engine.YSAddButtonExplorer(Me, m_explorerDateTimeId, 0, strSuperTip, False, explorer, "QuickTextHotkeysPro-DateTime", strMapLabel)
    End If

    'Add Edit Hotkey
    Dim intNumberOfHotkeys As Integer = GetSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefHotkeyCount, 0)
    Dim mySavedKeystroke As String
    ' Registers each snippet's keystroke with the engine. If a keystroke setting is missing, the
    ' text "116" is handed to ConvertToKeystroke.
    For tag As Integer = 1 To intNumberOfHotkeys
      mySavedKeystroke = GetSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefHotkeyKeystroke & tag, "116")

      Dim mynewKeystroke As KeyStroke
      mynewKeystroke = ConvertToKeystroke(mySavedKeystroke)
      GlobalShared.m_engine.YSAddHotkey(Me, mynewKeystroke)
    Next

    AddUIHotkey()

    m_lastTickCount = 0
    ' Runs after the hotkey loop, so keystrokes that EnsureSettings writes on a first run are
    ' registered on a later explorer open. YSInspectorOpen reads settings for each window and sees
    ' them at once.
    EnsureSettings()

    ' Asks the engine for explorer item-change events, which arrive in YSItemEvent.
    GlobalShared.m_engine.YSSubscribeToItemEvent(Me, ElnetoInterfaceEngine.EventSelectors.EventSelectorType.olexplorer_ItemChange, "", "")

    'Load NameEmail table from XML
    Dim XMLDataPath As String
    ' The file name is appended straight onto the folder, so the folder value must already end
    ' with a path separator.
    XMLDataPath = CYSUtil.YSUtil_GetAppDataFolder(False)
    If Not My.Computer.FileSystem.DirectoryExists(XMLDataPath) Then
      CYSUtil.YSUtil_MakeFullPath(XMLDataPath)
    End If
    XMLDataPath = XMLDataPath & "QuickTextHotkeysProNameList.xml"

    ' Either way, GlobalShared.m_NamesTable ends up with the same two string columns, Name and
    ' Email. DoNameReplacement filters on Email, so the table must exist before any name token is
    ' expanded.
    If System.IO.File.Exists(XMLDataPath) = True Then
      GlobalShared.m_NamesTable = LoadXMLNames(XMLDataPath)
    Else
      GlobalShared.m_NamesTable = New DataTable("NamesEmails")
      GlobalShared.m_NamesTable.Columns.Add("Name", Type.GetType("System.String"))
      GlobalShared.m_NamesTable.Columns.Add("Email", Type.GetType("System.String"))
    End If

    ' Only the first explorer is kept, so SelectionChange is tracked for that window alone.
    If m_olExplorer Is Nothing Then
      m_olExplorer = explorer
    End If

    Exit Function
hell:
    CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, vbOKOnly,
    "QuickTextHotkeysPro.IModuleAPI_YSExplorerOpen")

    Exit Function
  End Function

  Private Function YSExplorerClose(ByVal explorer As Outlook.Explorer) As Integer Implements IModuleAPI.YSExplorerClose
  End Function

  Private Function YSExplorerActivate(ByVal explorer As Outlook.Explorer) As Integer Implements IModuleAPI.YSExplorerActivate
  End Function

  Private Function YSExplorerDeactivate(ByVal explorer As Outlook.Explorer) As Integer Implements IModuleAPI.YSExplorerDeactivate
  End Function

  Private Function YSInspectorDeactivate(ByVal inspector As Outlook.Inspector) As Integer
  End Function

  ''' <summary>
  ''' For the three fixed licence names, one button with id 2 is added. A click reaches
  ''' RunMultHotkeys(2), which is snippet 2, and EnsureSettings seeds snippet 2 for exactly these
  ''' licences. Otherwise, each snippet marked ToolbarButtonWanted gets a ribbon button and an
  ''' engine button whose id equals its index.
  ''' </summary>
  Private Function YSInspectorOpen(ByVal inspector As Outlook.Inspector) As Integer Implements IModuleAPI.YSInspectorOpen
    On Error GoTo hell
    If Me.User = "Northwind Credit Union" Then
      'Encrypt Email Button
      Dim mybutton_Id = 2
      Dim mybuttonTextExplorer As String = "Insert [Encrypt] into the subject"
      Dim mybuttonLabel As String = "Send Securely"

      GlobalShared.m_engine.YSAddButtonInspector(Me, mybutton_Id, 2810, mybuttonTextExplorer, False, inspector, "QuickTextHotkeysPro", mybuttonLabel)
      WriteToLog("YSInspectorOpen", "Mapped button '" & mybuttonLabel & "' into engine")
    ElseIf Me.User = "Harbor Care Alliance" Then
      'Encrypt Email Button
      Dim mybutton_Id = 2
      Dim mybuttonTextExplorer As String = "Insert [SEND SECURE] into the subject"
      Dim mybuttonLabel As String = "Encrypt Email"

      GlobalShared.m_engine.YSAddButtonInspector(Me, mybutton_Id, 2810, mybuttonTextExplorer, False, inspector, "QuickTextHotkeysPro", mybuttonLabel)
      WriteToLog("YSInspectorOpen", "Mapped button '" & mybuttonLabel & "' into engine")

    ElseIf Me.User = "Meadowview Clinic" Then
      'Encrypt Email Button
      Dim mybutton_Id = 2
      Dim mybuttonTextExplorer As String = "Insert [Encrypt Email] into the subject"
      Dim mybuttonLabel As String = "Encrypt Email"

      GlobalShared.m_engine.YSAddButtonInspector(Me, mybutton_Id, 2810, mybuttonTextExplorer, False, inspector, "QuickTextHotkeysPro", mybuttonLabel)
      WriteToLog("YSInspectorOpen", "Mapped button '" & mybuttonLabel & "' into engine")

    Else

      Dim mybuttonLabel As String
      Dim intNumButtons As Integer = GetSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefHotkeyCount, 0)
      Dim mybuttonTextInspector As String
      Dim strTextToInsert As String
      Dim strPlacementWanted As String
      Dim blnCreateToolBar As String = False
      Dim strNewToolbar As String = ""

      'Loop through calls
      For tag As Integer = 1 To intNumButtons
        'Check is toolbar wanted
        If GetSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefToolbarButtonWanted & tag, "False") Then

          blnCreateToolBar = True

          'If yes, new tree
          mybuttonLabel = GetSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefTitle & tag, "Quick Text")
          ' The supertip says "subject" only when the placement is exactly "Subject".
          strPlacementWanted = GetSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefPlacementWanted & tag, "Current Position")
          strTextToInsert = GetSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefTextToInsert & tag, "")

          If strPlacementWanted = "Subject" Then
            ' Only the first 50 characters of the snippet text go into the supertip. For example,
            ' a 120-character snippet shows characters 1 to 50.
            mybuttonTextInspector = "Insert into subject: " & Left(strTextToInsert, 50)
          Else
            mybuttonTextInspector = "Insert into body: " & Left(strTextToInsert, 50)
          End If
          ' <, >, & and " would break the XML attribute, so the supertip has them replaced with '~'.
          mybuttonTextInspector = Replace(mybuttonTextInspector, "<", "~")
          mybuttonTextInspector = Replace(mybuttonTextInspector, ">", "~")
          mybuttonTextInspector = Replace(mybuttonTextInspector, "&", "~")
          mybuttonTextInspector = Replace(mybuttonTextInspector, Chr(34), "~")
          'Now make button code.
          'button code
          Dim strbutton As String
          ' Builds one ribbon button element per snippet. The id is "QuickTextHotkeysPro-" plus
          ' the index, and the callbacks are given by name. Fragments for all wanted snippets are
          ' joined into strNewToolbar.
          strbutton = "            <button" & vbCrLf
          strbutton = strbutton & "              id=" & Chr(34) & "QuickTextHotkeysPro-" & tag & Chr(34) & vbCrLf
          ' The label keeps the title as written, escaped for the XML attribute.
          strbutton = strbutton & "              label=" & Chr(34) & System.Security.SecurityElement.Escape(mybuttonLabel) & Chr(34) & vbCrLf
          strbutton = strbutton & "              supertip=" & Chr(34) & mybuttonTextInspector & Chr(34) & vbCrLf
          strbutton = strbutton & "              tag=" & Chr(34) & "QuickTextHotkeysPro" & Chr(34) & vbCrLf
          strbutton = strbutton & "              size=" & Chr(34) & "large" & Chr(34) & vbCrLf
          strbutton = strbutton & "              getImage=" & Chr(34) & "ElnetoGroup_GetImage" & Chr(34) & vbCrLf
          strbutton = strbutton & "              onAction=" & Chr(34) & "ElnetoGroup_ButtonClick" & Chr(34) & vbCrLf
          strbutton = strbutton & "             />" & vbCrLf

          strNewToolbar = strNewToolbar & strbutton

          ' Registers the same index as the engine button id. A click therefore comes back through
          ' YSButtonAction as RunMultHotkeys(tag).
          GlobalShared.m_engine.YSAddButtonInspector(Me, tag, 2810, mybuttonTextInspector, False, inspector, "", mybuttonLabel)
        End If
      Next

      If blnCreateToolBar Then
        ' Written on every inspector open. When no snippet wants a button, an empty string is
        ' stored, so a button turned off disappears from the stored ribbon text. EnsureSettings
        ' writes the matching preamble for some licences.
        SaveSetting(CYSUtil.YSUtil_GetAppTitle(), "ElnetoSoftware", "RibbonQuickTextHotkeysProFrontTab", strNewToolbar)
      Else
        SaveSetting(CYSUtil.YSUtil_GetAppTitle(), "ElnetoSoftware", "RibbonQuickTextHotkeysProFrontTab", "")
      End If

    End If
    Exit Function
hell:
    CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, vbOKOnly,
    "QuickTextHotkeysPro.YSInspectorOpen")

  End Function

  Private Function YSInspectorClose(ByVal inspector As Outlook.Inspector) As Integer Implements IModuleAPI.YSInspectorClose
  End Function

  Private Function YSInspectorActivate(ByVal inspector As Outlook.Inspector) As Integer Implements IModuleAPI.YSInspectorActivate
  End Function

  Private Function IModuleAPI_YSInspectorDeactivate(ByVal inspector As Outlook.Inspector) As Integer Implements IModuleAPI.YSInspectorDeactivate
  End Function

  Private Function YSItemEvent(ByRef EventSelector As ElnetoInterfaceEngine.EventSelectors.EventSelectorType, ByRef item As Object, ByRef Cancel As Boolean, ByRef folderEntryId As String, ByRef folderStoreId As String) As Integer Implements IModuleAPI.YSItemEvent
    On Error GoTo hell

    Exit Function
hell:
    CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, vbOKOnly,
    "QuickTextHotkeysPro.IModuleAPI_YSExplorerOpen")

  End Function

  ''' <summary>
  ''' Sends each button id to one action. Ids 100 to 103 go to the rules grid or to a named rule;
  ''' any other id is used directly as a snippet index. None of these paths passes a keystroke to
  ''' RunMultHotkeys.
  ''' </summary>
  Private Function YSButtonAction(ByRef buttonId As Integer, ByRef CancelDefault As Boolean) As Integer Implements IModuleAPI.YSButtonAction
    On Error GoTo hell

    Dim strFunctionName As String = "YSbuttonAction"
    WriteToLog(strFunctionName, "Toolbar Button Id: " & buttonId)

    If buttonId = m_explorerRulePopupId Then
      ' Opens the rules grid as a modal window on top. A nonzero RunSelected is the index of the
      ' rule the user chose to run.
      Dim myForm As New frmGridRules
      myForm.ShowRunSelected = True
      myForm.TopMost = True
      myForm.ShowDialog()
      If myForm.RunSelected <> 0 Then
        RunMultHotkeys(myForm.RunSelected)
      End If
      myForm.Dispose()
      myForm = Nothing

    ElseIf buttonId = m_explorerAcknowledgedId Then
      ' FindRule returns 0 when no rule has that name, so the rule is created and then looked up
      ' again. If the second lookup still gives 0, nothing runs.
      Dim intAckRuleId As Integer = GlobalShared.FindRule("Acknowledged Button")

      If intAckRuleId <> 0 Then
        RunMultHotkeys(intAckRuleId)
      Else
        'Rule doesn't exist so create it
        GlobalShared.AddRule("Acknowledged Button", False)

        'It should be 1 but just in case the user created it manually look up the number.
        intAckRuleId = GlobalShared.FindRule("Acknowledged Button")
        If intAckRuleId <> 0 Then RunMultHotkeys(intAckRuleId)
      End If

    ElseIf buttonId = m_explorerThanksId Then
      Dim intThanksRuleId As Integer = GlobalShared.FindRule("Thanks Button")

      If intThanksRuleId <> 0 Then
        RunMultHotkeys(intThanksRuleId)
      Else
        'Rule doesn't exist so create it
        GlobalShared.AddRule("Thanks Button", False)

        'It should be 1 but just in case the user created it manually look up the number.
        intThanksRuleId = GlobalShared.FindRule("Thanks Button")
        If intThanksRuleId <> 0 Then RunMultHotkeys(intThanksRuleId)
      End If

    ElseIf buttonId = m_explorerDateTimeId Then
      Dim intDateTimeRuleId As Integer = GlobalShared.FindRule("Date Time Button")

      If intDateTimeRuleId <> 0 Then
        RunMultHotkeys(intDateTimeRuleId)
      Else
        'Rule doesn't exist so create it
        GlobalShared.AddRule("Date Time Button", False)

        'It should be 1 but just in case the user created it manually look up the number.
        intDateTimeRuleId = GlobalShared.FindRule("Date Time Button")
        If intDateTimeRuleId <> 0 Then RunMultHotkeys(intDateTimeRuleId)
      End If

    Else
      ' Any other id is a snippet index, such as a ribbon button id from YSInspectorOpen or id 1
      ' or 2 from the per-licence buttons.
      RunMultHotkeys(buttonId)

    End If

    Exit Function
hell:
    CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, vbOKOnly,
    "QuickTextHotkeysPro.ButtonAction")

  End Function

  Private Function YSMenuAction(ByRef menuId As Integer, ByRef CancelDefault As Boolean) As Integer Implements IModuleAPI.YSMenuAction
    ' Shows the engine's perform dialog for this module, whatever menuId is.
    GlobalShared.m_engine.YSShowPerformDialog(Me.RegistryName)
  End Function

  ''' <summary>
  ''' Called by the engine for each registered keystroke. The edit hotkey is tested first. Then the
  ''' snippet keystrokes are scanned in index order, and the first match is passed to
  ''' RunMultHotkeys, which runs every snippet sharing that keystroke.
  ''' </summary>
  Private Function YSHotkeyAction(ByRef theHotkey As KeyStroke) As Integer Implements IModuleAPI.YSHotkeyAction

    On Error GoTo hell
    ' begin loop until key action is complete
    If m_Hotkey_active Then Exit Function
    m_Hotkey_active = True

    Dim intTotalHotkeys As Integer = GetSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefHotkeyCount, 0)
    WriteToLog("Hotkey", "KeyCount: " & intTotalHotkeys)

    Dim mySavedKeystroke As String
    Dim myNewKeystroke As KeyStroke

    'Edit hotkey opens the rules pop-up.
    If CInt(GetSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefEnableEditHotkey, "0")) <> 0 Then
      mySavedKeystroke = GetSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", "EditHotKeyKeystroke", "F5")
      myNewKeystroke = ConvertToKeystroke(mySavedKeystroke)
      If myNewKeystroke.IsMatch(theHotkey) Then
        Dim myForm As New frmGridRules
        myForm.ShowRunSelected = True
        myForm.TopMost = True
        myForm.ShowDialog()
        If myForm.RunSelected <> 0 Then
          RunMultHotkeys(myForm.RunSelected)
        End If
        myForm.Dispose()
        myForm = Nothing
        ' Cleared before this early exit; otherwise every later hotkey would be ignored.
        m_Hotkey_active = False
        Exit Function
      End If
      myNewKeystroke = Nothing
    End If

    'Test key.
    For tag As Integer = 1 To intTotalHotkeys
      mySavedKeystroke = GetSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefHotkeyKeystroke & tag, "F5")

      myNewKeystroke = ConvertToKeystroke(mySavedKeystroke)
      WriteToLog("Hotkey", "Keystroke " & tag & ": " & mySavedKeystroke)

      If myNewKeystroke.IsMatch(theHotkey) Then
        WriteToLog("Hotkey", "Key codes match")
        RunMultHotkeys(tag, theHotkey)
        Exit For  'If first pass, first key wins.
      End If
    Next
    m_Hotkey_active = False

    ' terminating condition: key action is completed.
    Exit Function
hell:
    ' Cleared on error as well, so one failure does not block later hotkeys.
    m_Hotkey_active = False
    CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, vbOKOnly,
    "QuickTextHotkeysPro.HotkeyAction")
  End Function

#End Region


  Private Declare Function GetKeyState Lib "user32" _
  (ByVal nVirtKey As Integer) As Short

  Private Declare Function GetKeyboardState Lib "user32" _
  (ByRef pbKeyState As Byte) As Integer

  Private Declare Function SetKeyboardState Lib "user32" _
  (ByRef lppbKeyState As Byte) As Integer


  ''' <summary>
  ''' Inserts snippet number index into the active compose item, then optionally queues it for
  ''' sending. Both the plain text and the RTF pass through the same token expansions, in this
  ''' order: input dialog, date, time, recipient names, user names. A token typed into the input
  ''' dialog, such as "&lt;Date;MM/dd&gt;", is therefore expanded too. Placement text decides
  ''' whether the subject, the body or both are changed.
  ''' </summary>
  Private Function QuickTextInsert(ByVal index As Integer, Optional ByVal theHotkey As KeyStroke = Nothing) As Boolean
    Dim blnInserted As Boolean
    Dim strTextRTF, strText, strDateFormat, strTimeFormat As String

    On Error GoTo hell
    QuickTextInsert = False
    'get info
    strTextRTF = GetSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefRTFToInsert & index, "")
    ' A missing text setting reads as "0", which is then inserted literally.
    strText = GetSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefTextToInsert & index, "0")
    ' Only the plain text is unescaped. "&amp;" is replaced last, so "&amp;lt;" becomes the
    ' literal "&lt;" and not "<".
    strText = Replace(strText, "&lt;", "<")
    strText = Replace(strText, "&gt;", ">")
    strText = Replace(strText, "&amp;", "&")

    strDateFormat = GetSetting(CYSUtil.YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefDateFormat & index, "MM/dd/yyyy")
    strTimeFormat = GetSetting(CYSUtil.YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefTimeFormat & index, "h:mm tt")

    Dim strUserChoice As String = String.Empty
    ' strUserChoice carries the first dialog answer to the RTF pass at 655, so the user is asked
    ' once. If the answer is empty, the RTF pass asks again.
    strText = DoUserInputDialog(strText, strUserChoice)
    strText = DoDateReplacement(strText)
    strText = DoTimeReplacement(strText)
    Dim FirstName As String = String.Empty
    Dim LastName As String = String.Empty

    ' Only this plain-text pass may prompt for or add a name. The RTF pass runs with CheckForName
    ' False and only looks up the table. If the name prompt is cancelled, this pass returns "" and
    ' the plain text becomes empty.
    strText = DoNameReplacement(strText, FirstName, LastName, True)
    strText = DoUserNameReplacement(strText)

    strTextRTF = DoUserInputDialog(strTextRTF, strUserChoice)
    strTextRTF = DoDateReplacement(strTextRTF)
    strTextRTF = DoTimeReplacement(strTextRTF)
    strTextRTF = DoNameReplacement(strTextRTF, FirstName, LastName, False)
    strTextRTF = DoUserNameReplacement(strTextRTF)

    ' Placement is tested with Contains, so it can name several targets. For example,
    ' "SubjectAfter AND Insert Before Next Email Header" changes the subject here and then inserts
    ' into the body below.
    Dim placementWanted As String = GetSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefPlacementWanted & index, "Current Position")
    If placementWanted.Contains("Subject") Then
      ' Failures in the subject step are passed over silently. This setting stays in force until
      ' the next On Error statement, which is inside the body branch.
      On Error Resume Next

      Dim olApp As Outlook.Application = GlobalShared.m_engine.olApp

      ' With no pop-out compose window, the inline reply in the reading pane is used through its
      ' inspector.
      Dim InspectorActive As Outlook.Inspector = olApp.ActiveInspector()
      If InspectorActive Is Nothing Then
        Dim olExplorer As Outlook.Explorer = GlobalShared.m_engine.olApp.ActiveExplorer
        InspectorActive = olExplorer.ActiveInlineResponse.GetInspector
      End If

      With InspectorActive.CurrentItem
        .Save()
        Dim strSubject As String = .Subject

        ' The text is added only when the subject does not already contain it, compared without
        ' case. For example, with " [Restricted]" and SubjectAfter, "Report" becomes "Report
        ' [Restricted]", and a second press leaves it unchanged.
        Dim intpos As Integer = InStr(strSubject, strText, CompareMethod.Text)
        If intpos = 0 Then
          ' "SubjectAfter" appends. Any other placement containing "Subject", such as "Subject" or
          ' "SubjectBefore", prepends.
          If placementWanted.Contains("SubjectAfter") Then
            .Subject = strSubject & strText
          Else
            .Subject = strText & strSubject
          End If
        End If
      End With

      InspectorActive = Nothing
      olApp = Nothing

      WriteToLog("Hotkey", "Inserted text into Subject: " & strText)
    End If

    Dim mybodyFormat As OlBodyFormat

    If placementWanted.Contains("Current Position") Or placementWanted.Contains("Top Of Body") Or placementWanted.Contains("Bottom Of Body") Or placementWanted.Contains("Insert Before Next Email Header") Then
      ' When the subject was also changed, the body gets the separate TextToInsertIntoBody value.
      ' That value is read here, after the token expansions, so its tokens are not expanded.
      If placementWanted.Contains("Subject") Then strText = GetSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefTextToInsertIntoBody & index, "")

      'Determine if we need to use SendKeys first
      Dim blnUseSendKeys As Boolean = False

      If blnUseSendKeys Then
        'There are certain characters that need to be escaped.
        strText = Replace(strText, "{", "{{}", 1, -1, CompareMethod.Text)
        strText = Replace(strText, "}", "{}}", 1, -1, CompareMethod.Text)
        strText = Replace(strText, "+", "{+}", 1, -1, CompareMethod.Text)
        strText = Replace(strText, "^", "{^}", 1, -1, CompareMethod.Text)
        strText = Replace(strText, "%", "{%}", 1, -1, CompareMethod.Text)
        strText = Replace(strText, "~", "{~}", 1, -1, CompareMethod.Text)
        strText = Replace(strText, "(", "{(}", 1, -1, CompareMethod.Text)
        strText = Replace(strText, ")", "{)}", 1, -1, CompareMethod.Text)
        strText = Replace(strText, "[", "{[}", 1, -1, CompareMethod.Text)
        strText = Replace(strText, "]", "{]}", 1, -1, CompareMethod.Text)

        'We need to temporarily remove the alt/ctrl/shift flags
        If theHotkey.Alt Or theHotkey.Shift Or theHotkey.Ctrl Then
          Dim retval As Boolean
          retval = GetKeyboardState(m_keys(0))
          If retval = False Then
            CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: GetKeyboardState failed: " & Err.LastDllError, vbOKOnly,
            "QuickTextHotkeysPro.QuickTextInsert")
          Else


            If theHotkey.Ctrl = True Then
              If m_keys(VK_CONTROL) <> 0 Then
                m_keys(VK_CONTROL) = 0
              End If
            End If
            If theHotkey.Shift = True Then
              If m_keys(VK_SHIFT) <> 0 Then
                m_keys(VK_SHIFT) = 0
              End If
            End If
            If theHotkey.Alt = True Then
              If m_keys(VK_MENU) <> 0 Then
                m_keys(VK_MENU) = 0
              End If
            End If


            retval = SetKeyboardState(m_keys(0))
            If retval = False Then
              CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: SetKeyboardState failed: " & Err.LastDllError, vbOKOnly,
              "QuickTextHotkeysPro.QuickTextInsert")

            End If
          End If
        End If
        WriteToLog("Hotkey", "Inserting sendkeys text: " & strText)
        SendKeys.Send(strText)
      Else
        ' The format starts as rich text and becomes plain only when the item is plain, so HTML
        ' items are handled as rich text.
        mybodyFormat = OlBodyFormat.olFormatRichText
        Dim InspectorActive As Outlook.Inspector = Nothing
        Dim olExplorer As Outlook.Explorer = Nothing
        Dim maWordDocument As Word.Document
        Dim ResponseEmail As Outlook.MailItem = Nothing

        ' The compose window is located without error reports. For an inline reply, the
        ' reading-pane Word editor is used unless the snippet also sends the mail.
        On Error Resume Next
        InspectorActive = GlobalShared.m_engine.olApp.ActiveInspector()
        If InspectorActive Is Nothing Then
          olExplorer = GlobalShared.m_engine.olApp.ActiveExplorer
          ResponseEmail = olExplorer.ActiveInlineResponse
          maWordDocument = olExplorer.ActiveInlineResponseWordEditor

          InspectorActive = ResponseEmail.GetInspector

          ' When the mail will be sent, the inline reply's inspector is activated. The active
          ' inspector and its Word editor are then read again, so insertion happens in that
          ' window.
          If GetSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", "SendEmailWanted" & index, "False") Then
            InspectorActive.Activate()

            'Edit BodyFormat so that other places will work.
            InspectorActive = GlobalShared.m_engine.olApp.ActiveInspector
            maWordDocument = InspectorActive.WordEditor
          End If
        Else
          maWordDocument = InspectorActive.WordEditor
        End If

        If Not InspectorActive Is Nothing Then
          If InspectorActive.CurrentItem.BodyFormat = OlBodyFormat.olFormatPlain Then mybodyFormat = OlBodyFormat.olFormatPlain
          ' Errors from the lookup are cleared, and normal handling is restored so insertion
          ' failures are reported.
          Err.Clear()
          On Error GoTo hell
          Dim AdoptFont As Object = GetSetting(CYSUtil.YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "AdoptFont" & index, "False")

          Dim objParse As CInspectorText = New CInspectorText()

          ' Only the first matching body placement is used, in this order: Current Position, Top
          ' Of Body, Bottom Of Body, Insert Before Next Email Header.
          If placementWanted.Contains("Current Position") Then
            blnInserted = objParse.InsertTextAtCurrentPosition(InspectorActive, strText, strTextRTF, mybodyFormat, maWordDocument, AdoptFont)
          ElseIf placementWanted.Contains("Top Of Body") Then
            blnInserted = objParse.InsertTextAtStart(InspectorActive, strText, strTextRTF, mybodyFormat, maWordDocument, AdoptFont)
          ElseIf placementWanted.Contains("Bottom Of Body") Then
            blnInserted = objParse.InsertTextAtEnd(InspectorActive, strText, strTextRTF, mybodyFormat, maWordDocument, AdoptFont)
          ElseIf placementWanted.Contains("Insert Before Next Email Header") Then
            blnInserted = objParse.InsertTextBeforeNextEmailHeader(InspectorActive, strText, strTextRTF, mybodyFormat, maWordDocument, AdoptFont)
          End If

          objParse = Nothing
        Else
          WriteToLog("Hotkey", " Inspector not found. QuickTextHotkeysPro.QuickTextInsert")
        End If
        ResponseEmail = Nothing
        InspectorActive = Nothing
      End If

      WriteToLog("Hotkey", "Inserted " & mybodyFormat.ToString & " at " & placementWanted & ": " & blnInserted.ToString)

    End If

    ' Saves the current item and records it with its index for the timer, which sends it 100 ms
    ' later, after this method has returned. When one press runs several snippets that send, the
    ' last one sets the index that the tick handler uses.
    If GetSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", "SendEmailWanted" & index, "False") Then
      'Send Email
      Dim InspectorActive As Outlook.Inspector
      Dim olApp As Outlook.Application = GlobalShared.m_engine.olApp
      InspectorActive = olApp.ActiveInspector()
      If InspectorActive Is Nothing Then
        Dim olExplorer As Outlook.Explorer = GlobalShared.m_engine.olApp.ActiveExplorer
        InspectorActive = olExplorer.ActiveInlineResponse.GetInspector
      End If
      InspectorActive.CurrentItem.Save()

      m_SendEmailItem = InspectorActive.CurrentItem
      m_SendEmailItemIndex = index

      'We need to do this to make sure CheckState has time to happen
      System.Windows.Forms.Application.DoEvents()
      Thread.Sleep(10)

      StartTimer()

      InspectorActive = Nothing
      olApp = Nothing
    End If

    ' The result becomes True whenever execution reaches this line, including after steps skipped
    ' under Resume Next. The handler at the end leaves it False.
    QuickTextInsert = True

    Exit Function
hell:
    CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description,,
    "QuickTextHotkeysPro.QuickTextInsert")
  End Function

  ''' <summary>
  ''' Creates the send timer the first time it is needed and then reuses it, restarting it with a
  ''' 100 ms interval on each call.
  ''' </summary>
  Public Function StartTimer() As Boolean
    On Error GoTo hell

    If m_HotkeySendEmailTimer Is Nothing Then
      m_HotkeySendEmailTimer = New COutlookTimer
      m_HotkeySendEmailTimer.CallerSection = "QuickTextHotkeysPro"
      m_HotkeySendEmailTimer.CallerFriendlyName = "Quick Text Hotkeys Pro"
    End If
    m_HotkeySendEmailTimer.Interval = 100
    m_HotkeySendEmailTimer.StartTimer()
    Return True

hell:
    CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, vbOKOnly,
    "QuickTextHotkeysPro.StartTimer")
    Return False
  End Function

  Private Sub m_HotkeySendEmailTimer_TimerTick() Handles m_HotkeySendEmailTimer.TimerTick
    Try
      ' Stopped first so that each start sends at most once.
      m_HotkeySendEmailTimer.StopTimer()


      Dim blnPromptBeforeSending As Boolean
      ' The setting is read for the snippet recorded in m_SendEmailItemIndex when the send was
      ' queued.
      blnPromptBeforeSending = GetSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", "PromptBeforeSend" & m_SendEmailItemIndex, "False")

      If blnPromptBeforeSending Then
        Dim CheckState As CheckState
        Dim answer As InfoBox.InformationBoxResult

        ' CheckState is passed by reference and returns the state of the dialog's check box.
        ' Checked turns off this snippet's PromptBeforeSend, so later sends of that snippet skip
        ' the question.
        CheckState = CheckState.Indeterminate
        ' The icon is loaded from the Images folder beside the running assembly and disposed after
        ' the dialog.
        Dim promptIcon As New Icon(My.Application.Info.DirectoryPath & "\Images\ElnetoSoftware.ico")
        answer = InformationBox.Show("Send Email?", CheckState, "Quick Text Hotkeys Pro", InformationBoxButtons.YesNo, _
         promptIcon, InformationBoxCheckBox.Show, _
         InformationBoxOrder.TopMost)
        promptIcon.Dispose()

        If CheckState = CheckState.Checked Then
          SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", "PromptBeforeSend" & m_SendEmailItemIndex, "False")
        End If

        If answer = InformationBoxResult.Yes Then
          Try
            m_SendEmailItem.Send()
          Catch ex As Exception
            CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & ex.Message,,
           "QuickTextHotkeysPro.m_ExplorerButtonClickTimer_TimerTick")
          End Try
        End If
      Else
        Try
          WriteToLog("m_ExplorerButtonClickTimer_TimerClick", "Typeof (ActiveWindow): " & TypeName(GlobalShared.m_engine.olApp.ActiveWindow))

          ' When the explorer is the active window, the mail is an inline reply and is sent
          ' through the Redemption explorer wrapper. Otherwise the saved item is sent directly.
          If TypeName(GlobalShared.m_engine.olApp.ActiveWindow).Contains("Explorer") Then
            Dim mySafeExplorer As Redemption.SafeExplorer
            mySafeExplorer = CreateObject("SSOutlook.SSSafeExplorer")
            mySafeExplorer.Item = GlobalShared.m_engine.olApp.ActiveExplorer
            mySafeExplorer.ActiveInlineResponseSend()
          Else
            m_SendEmailItem.Send()
          End If
        Catch ex As Exception
          CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & ex.Message,,
         "QuickTextHotkeysPro.m_ExplorerButtonClickTimer_TimerTick")
        End Try
      End If

      ' The item reference is released on both the success path and the error path.
      m_SendEmailItem = Nothing
    Catch ex As Exception
      m_SendEmailItem = Nothing
      CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & ex.Message,,
      "QuickTextHotkeysPro.m_ExplorerButtonClickTimer_TimerTick")
    End Try
  End Sub

  ''' <summary>
  ''' Replaces "&lt;Date;format[;Month=n][;Day=n][;Year=n]&gt;" tokens with today's date, shifted by
  ''' the offsets and then formatted. For example, "&lt;Date;MM/dd/yyyy;Day=7&gt;" gives the date
  ''' one week from now. Offsets are applied as months, then days, then years. AddMonths keeps the
  ''' day within the target month, so Jan 31 plus Month=1 gives the last day of February. An error,
  ''' such as a non-numeric offset, shows a message and returns the text as processed so far.
  ''' </summary>
  Private Function DoDateReplacement(ByVal InputText As String) As String

    Dim blnFinished As Boolean
    Dim strNewText As String = InputText
    Dim strReplacementString As String
    Try
      ' Each pass takes the first token and replaces all identical copies, ignoring case. The loop
      ' ends when no "<Date;" is left, or when the first one left has no closing ">".
      While Not blnFinished
        If strNewText.IndexOf("<Date;", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
          Dim intStart As Integer = strNewText.IndexOf("<Date;", StringComparison.InvariantCultureIgnoreCase)
          Dim strSuspectText As String = strNewText.Substring(intStart, strNewText.Length - intStart)
          Dim selectedDate As Date = Now
          Dim intMonthChange As Integer = 0
          Dim intDayChange As Integer = 0
          Dim intYearChange As Integer = 0
          ' The token runs from "<Date;" to the first ">" after it, so the format itself must not
          ' contain ">". A token left unclosed, such as a typo, stays as typed.
          If strSuspectText.IndexOf(">") < 0 Then Exit While
          strSuspectText = strSuspectText.Substring(0, strSuspectText.IndexOf(">") + 1)
          ' The offsets start at 0 and GetDateFormat changes only the ones it finds, so a token
          ' without offsets uses today's date.
          Dim strDateFormat As String = GetDateFormat(strSuspectText, intMonthChange, intDayChange, intYearChange)
          If intMonthChange <> 0 Then selectedDate = selectedDate.AddMonths(intMonthChange)
          If intDayChange <> 0 Then selectedDate = selectedDate.AddDays(intDayChange)
          If intYearChange <> 0 Then selectedDate = selectedDate.AddYears(intYearChange)

          WriteToLog("RenameIt", "Replacement Date: " & selectedDate.ToString(strDateFormat))
          strReplacementString = selectedDate.ToString(strDateFormat)
          ' Every copy of the same token is replaced, ignoring case. Tokens that differ, such as
          ' another format, are left for a later pass.
          strNewText = Replace(strNewText, strSuspectText, strReplacementString, 1, -1, vbTextCompare)

        Else
          blnFinished = True
        End If
      End While

    Catch ex As Exception
      CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & ex.Message,,
      "QuickTextHotkeysPro.DoNameReplacement")
    End Try
    Return strNewText

  End Function 'DoDateReplacement

  ''' <summary>
  ''' Works in the same way as DoDateReplacement for "&lt;Time;format&gt;" tokens, with no offsets.
  ''' "&lt;Time;h:mm tt&gt;" gives the current time, such as "3:05 PM".
  ''' </summary>
  Private Function DoTimeReplacement(ByVal InputText As String) As String

    Dim blnFinished As Boolean
    Dim strNewText As String = InputText
    Dim strReplacementString As String
    Try
      While Not blnFinished
        If strNewText.IndexOf("<Time;", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
          Dim intStart As Integer = strNewText.IndexOf("<Time;", StringComparison.InvariantCultureIgnoreCase)
          Dim strSuspectText As String = strNewText.Substring(intStart, strNewText.Length - intStart)
          Dim selectedTime As Date = Now
          If strSuspectText.IndexOf(">") < 0 Then Exit While
          strSuspectText = strSuspectText.Substring(0, strSuspectText.IndexOf(">") + 1)
          ' GetTimeFormat returns an empty format unless the token has exactly one ";". An empty
          ' format makes ToString use the general date and time pattern.
          Dim strTimeFormat As String = GetTimeFormat(strSuspectText)
          WriteToLog("RenameIt", "Replacement Time: " & selectedTime.ToString(strTimeFormat))
          strReplacementString = selectedTime.ToString(strTimeFormat)
          strNewText = Replace(strNewText, strSuspectText, strReplacementString, 1, -1, vbTextCompare)

        Else
          blnFinished = True
        End If
      End While

    Catch ex As Exception
      CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & ex.Message,,
      "QuickTextHotkeysPro.DoNameReplacement")
    End Try
    Return strNewText

  End Function 'DoTimeReplacement


  ''' <summary>
  ''' Handles only the first "&lt;UserInputDialog;prompt&gt;" token, replacing it and all identical
  ''' copies. The text between ";" and "&gt;" is shown as the dialog's default. For example,
  ''' "&lt;UserInputDialog;Order number&gt;" opens the dialog with "Order number" filled in.
  ''' ReplacementText is both input and output: when it is already filled, the dialog is skipped and
  ''' that text is used.
  ''' </summary>
  Private Function DoUserInputDialog(ByVal InputText As String, ByRef ReplacementText As String) As String
    Dim strSuspectText As String
    Dim intStart As Integer
    Dim intMiddle As Integer
    Dim strCenterText As String
    Dim myUserInputForm As frmUserInput
    Dim strNewText As String = InputText
    Try
      If strNewText.IndexOf("<UserInputDialog;", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
        intStart = strNewText.IndexOf("<UserInputDialog;", StringComparison.InvariantCultureIgnoreCase)
        strSuspectText = strNewText.Substring(intStart, strNewText.Length - intStart)
        strSuspectText = strSuspectText.Substring(0, strSuspectText.IndexOf(">") + 1)
        If ReplacementText.Length = 0 Then


          intMiddle = strSuspectText.IndexOf(";", StringComparison.InvariantCultureIgnoreCase)
          strCenterText = strSuspectText.Substring(intMiddle, strSuspectText.Length - intMiddle)
          strCenterText = strCenterText.Substring(1, strCenterText.IndexOf(">") - 1)

          myUserInputForm = New frmUserInput
          myUserInputForm.DefaultText = strCenterText
          myUserInputForm.ShowDialog()

          ReplacementText = myUserInputForm.UserInputText
          myUserInputForm.Dispose()
        End If

        strNewText = Replace(strNewText, strSuspectText, ReplacementText, 1, -1, vbTextCompare)
      End If

    Catch ex As Exception
      CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & ex.Message,,
      "QuickTextHotkeysPro.DoNameReplacement")
    End Try
    Return strNewText
  End Function

  ''' <summary>
  ''' Splits the token on ";". With two parts, the second is the format after its trailing "&gt;" is
  ''' removed. With more parts, the second is the format and each later part may set an offset after
  ''' its "&gt;" is trimmed. For example, "&lt;Date;dd MMM;Month=-1&gt;" gives "dd MMM" and ModMonth
  ''' = -1. Keys are matched with case, and a value that is not a number raises an error for the
  ''' caller. A format containing ";" cannot be written, because it would be split.
  ''' </summary>
  Private Function GetDateFormat(ByVal SorceText As String,
   ByRef ModMonth As Integer, ByRef ModDay As Integer, ByRef ModYear As Integer) As String
    'Striping out just the date time format
    'Looks for just first occurance of <Date; '>'
    Dim strArray() As String = SorceText.Split(";")
    Dim intArray As Integer
    Dim strDateFormat As String
    If strArray.GetLength(0) = 2 Then
      strDateFormat = strArray(1).Substring(0, (strArray(1).Length - 1))
    ElseIf strArray.GetLength(0) > 2 Then
      strDateFormat = strArray(1)
    Else
      strDateFormat = String.Empty
    End If
    If strArray.GetLength(0) > 2 Then
      For intArray = 2 To strArray.GetLength(0) - 1
        If strArray(intArray).Contains("Month=") Then
          Dim strArray2() As String = strArray(intArray).TrimEnd(">"c).Split("=")
          ModMonth = strArray2(1)
        End If
        If strArray(intArray).Contains("Day=") Then
          Dim strArray2() As String = strArray(intArray).TrimEnd(">"c).Split("=")
          ModDay = strArray2(1)
        End If
        If strArray(intArray).Contains("Year=") Then
          Dim strArray2() As String = strArray(intArray).TrimEnd(">"c).Split("=")
          ModYear = strArray2(1)
        End If
      Next
    End If
    GetDateFormat = strDateFormat

  End Function

  ''' <summary>
  ''' Accepts only exactly two parts. For example, "&lt;Time;HH:mm&gt;" gives "HH:mm", while a token
  ''' with a second ";" gives an empty format.
  ''' </summary>
  Private Function GetTimeFormat(ByVal SorceText As String) As String
    'Striping out just the time format
    Dim strArray() As String = SorceText.Split(";")
    If strArray.GetLength(0) = 2 Then
      GetTimeFormat = strArray(1).Substring(0, (strArray(1).Length - 1))
    Else
      GetTimeFormat = String.Empty
    End If
  End Function

  ''' <summary>
  ''' Fills user placeholders from the current profile's display name, split on spaces: the first
  ''' word is the first name, the second word the last name, and the whole string the full name. For
  ''' example, "Ann Marie Lee" gives "Ann", "Marie" and "Ann Marie Lee". With a one-word name,
  ''' "&lt;UserLastName&gt;" stays as typed. The name is looked up only when one of the three tokens
  ''' appears with exactly this case.
  ''' </summary>
  Private Function DoUserNameReplacement(ByVal InputText As String) As String
    Dim strNewText As String = InputText

    'Replace FirstName, LastName If present.
    Try
      If strNewText.Contains("<UserFirstName>") Or strNewText.Contains("<UserLastName>") Or strNewText.Contains("<UserFullName>") Then
        Dim myUser As Redemption.SafeCurrentUser
        myUser = CreateObject("SSOutlook.SSSafeCurrentUser")
        Dim strFullName As String = myUser.Name
        Dim strNames() As String = strFullName.Split(" ")
        If strNames.Length > 0 Then
          If Not strNames(0) Is Nothing Then
            While strNewText.Contains("<UserFirstName>")
              strNewText = Replace(strNewText, "<UserFirstName>", strNames(0), 1, -1, vbTextCompare)
            End While
          End If
        End If
        If strNames.Length > 1 Then
          If Not strNames(1) Is Nothing Then
            While strNewText.Contains("<UserLastName>")
              strNewText = Replace(strNewText, "<UserLastName>", strNames(1), 1, -1, vbTextCompare)
            End While
          End If
        End If

        If Not strFullName Is Nothing Then
          While strNewText.Contains("<UserFullName>")
            strNewText = Replace(strNewText, "<UserFullName>", strFullName, 1, -1, vbTextCompare)
          End While
        End If
        myUser = Nothing
      End If

    Catch ex As Exception
      CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & ex.Message,,
   "QuickTextHotkeysPro.DoNameReplacement")
    End Try

    Return strNewText
  End Function

  ''' <summary>
  ''' Expands "&lt;FirstName&gt;", "&lt;LastName&gt;" and "&lt;FullName&gt;" for the other party of
  ''' the active compose item. The address is taken from the sender of a sent item, or from the
  ''' first resolved recipient. It is then looked up in GlobalShared.m_NamesTable by Email. A
  ''' missing entry can lead to a prompt or to an automatic addition. A cancelled prompt returns ""
  ''' for the whole text. Firstname and LastName return the names used.
  ''' </summary>
  Private Function DoNameReplacement(ByVal InputText As String, ByRef Firstname As String, ByRef LastName As String, ByVal CheckForName _
  As Boolean) As String
    Dim AddressEntry As Outlook.AddressEntry = Nothing
    Dim strNewText As String = InputText
    Dim strEmail As String = String.Empty
    Dim NamesStringSplit() As String = Nothing
    Dim NameListStructure As GlobalShared.NamesStut
    Dim ActiveMailItem As Outlook.MailItem
    Dim ActiveInspector As Outlook.Inspector
    Dim olRecipients As Outlook.Recipients

    Dim olExplorer As Outlook.Explorer

    NameListStructure = New GlobalShared.NamesStut
    Dim NameListRow As System.Data.DataRow()
    Dim Fullname As String

    'Replace user email with email address
    Try
      If strNewText.Contains("<FirstName>") Or strNewText.Contains("<LastName>") Or strNewText.Contains("<FullName>") Then
        Dim olApp As Outlook.Application = GlobalShared.m_engine.olApp
        ActiveInspector = olApp.ActiveInspector

        If ActiveInspector Is Nothing Then
          olExplorer = GlobalShared.m_engine.olApp.ActiveExplorer
          ActiveMailItem = olExplorer.ActiveInlineResponse
          ActiveInspector = ActiveMailItem.GetInspector
        End If

        ActiveMailItem = ActiveInspector.CurrentItem
        ' The item is saved and recipients are resolved before reading addresses, so names typed
        ' but not yet resolved can yield an entry.
        ActiveMailItem.Save()

        If ActiveMailItem.Sent = True Then
          AddressEntry = ActiveMailItem.Sender.AddressEntry
          strEmail = AddressEntry.Address
        Else
          ActiveMailItem.Recipients.ResolveAll()
          olRecipients = ActiveMailItem.Recipients
          If olRecipients.Count Then
            AddressEntry = olRecipients.Item(1).AddressEntry
            Try
              strEmail = AddressEntry.Address
              ' Exchange entries give a non-SMTP address here, so GetSMTPAddress reads the first
              ' recipient's SMTP address instead, matching the same recipient as Item(1) above.
              If AddressEntry.Type = "EX" Then strEmail = GetSMTPAddress(ActiveMailItem)
              ' The display name's first two words seed the suggested first and last names. With
              ' fewer than two words, both are blank.
              NamesStringSplit = AddressEntry.Name.Split(" ")
              If NamesStringSplit.Length >= 2 Then
                NameListStructure.FirstName = NamesStringSplit.GetValue(0)
                NameListStructure.LastName = NamesStringSplit.GetValue(1)
              Else
                NameListStructure.FirstName = ""
                NameListStructure.LastName = ""
              End If
            Catch
              ' If the address cannot be read, the display name becomes the lookup key.
              strEmail = AddressEntry.Name
              NameListStructure.FirstName = ""
              NameListStructure.LastName = ""
            End Try
          End If

        End If
        ' Single quotes are doubled for the DataTable filter syntax. For example, "o'neil@x" is
        ' searched as 'o''neil@x'.
        NameListRow = GlobalShared.m_NamesTable.Select("Email ='" & Replace(strEmail, "'", "''") & "'")

        'If name is not found and the users wants to use them
        If NameListRow.Length = 0 And CheckForName = True Then
          'Check if enable name prompt for name is wanted.  If yes, display task.
          Dim intEnablePromptForName As Integer
          intEnablePromptForName = GetSetting(CYSUtil.YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefEnablePromptForName, "0")
          ' When prompting is on, the dialog appears only if an address entry was found. After OK
          ' the table is queried again, so any row present for the address after the dialog is
          ' used.
          If intEnablePromptForName <> 0 Then
            If Not AddressEntry Is Nothing Then
              Dim myPromptForName As New frmPromptForName
              NameListStructure.Email = strEmail
              NameListStructure.EmailWorkingCopy = strEmail
              GlobalShared.ScanForNames(NameListStructure)
              myPromptForName.Email = NameListStructure.Email
              myPromptForName.FirstName = NameListStructure.FirstName
              myPromptForName.LastName = NameListStructure.LastName
              myPromptForName.TopMost = True
              myPromptForName.ShowDialog()
              If myPromptForName.DialogResult = System.Windows.Forms.DialogResult.OK Then
                NameListRow = GlobalShared.m_NamesTable.Select("Email ='" & Replace(strEmail, "'", "''") & "'")
                myPromptForName.Dispose()
              Else
                myPromptForName.Dispose()
                Return ""
              End If
            End If
          Else
            'Check if enable auto name match addition is wanted.

            Dim intEnableAutoNameList As Integer
            intEnableAutoNameList = GetSetting(CYSUtil.YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefEnableAutoNameList, "0")

            Dim myPromptForName As New frmPromptForName
            ' With auto-add on, the names suggested by ScanForNames are stored without asking when
            ' both are present. The dialog is shown only when either one is empty.
            If intEnableAutoNameList <> 0 Then
              'Add Name


              NameListStructure.Email = strEmail
              NameListStructure.EmailWorkingCopy = strEmail
              GlobalShared.ScanForNames(NameListStructure)
              myPromptForName.Email = NameListStructure.Email
              myPromptForName.FirstName = NameListStructure.FirstName
              myPromptForName.LastName = NameListStructure.LastName

              If myPromptForName.LastName.Length = 0 Or myPromptForName.FirstName.Length = 0 Then
                myPromptForName.TopMost = True
                myPromptForName.ShowDialog()
                If myPromptForName.DialogResult = System.Windows.Forms.DialogResult.OK Then
                  NameListRow = GlobalShared.m_NamesTable.Select("Email ='" & Replace(strEmail, "'", "''") & "'")
                  myPromptForName.Dispose()
                Else
                  myPromptForName.Dispose()
                  Return ""
                End If
              Else
                'Try adding it
                Dim rowNames As DataRow = GlobalShared.m_NamesTable.NewRow
                Dim strNames As String = myPromptForName.FirstName & " " & myPromptForName.LastName
                ' The stored name is "First Last" with an enclosing quote removed. For example,
                ' "'Ann Lee'" becomes "Ann Lee".
                rowNames("Name") = CheckForQuote(strNames).Trim()
                rowNames("Email") = strEmail.Trim()
                ' Or on the two lengths is bitwise, so the row is added when either length is
                ' nonzero. For example, 0 Or 5 = 5, which is True.
                If (rowNames("Name").ToString.Length Or rowNames("Email").ToString.Length) Then
                  GlobalShared.m_NamesTable.Rows.Add(rowNames)

                  'Save XML
                  Dim XMLDataPath As String
                  XMLDataPath = CYSUtil.YSUtil_GetAppDataFolder(False)
                  If Not My.Computer.FileSystem.DirectoryExists(XMLDataPath) Then
                    CYSUtil.YSUtil_MakeFullPath(XMLDataPath)
                  End If
                  XMLDataPath = XMLDataPath & "QuickTextHotkeysProNameList.xml"
                  ' Every automatic addition rewrites the whole XML file from the in-memory table,
                  ' and the row is then selected again for the replacement below.
                  GlobalShared.SaveXMLNames(XMLDataPath, GlobalShared.m_NamesTable)
                  NameListRow = GlobalShared.m_NamesTable.Select("Email ='" & Replace(strEmail, "'", "''") & "'")
                End If
              End If
            End If
          End If

        End If

        ' Names come from the first matching row: the first word of Name is the first name and the
        ' second word is the last name. Tokens are replaced only when an address was found.
        If NameListRow.Length > 0 Then
          Fullname = NameListRow(0).Item("Name")
          NamesStringSplit = Fullname.Split(" ")
          Firstname = NamesStringSplit(0)
          If NamesStringSplit.Length > 1 Then LastName = NamesStringSplit(1)
          If Not strEmail = "" Then
            If Not NamesStringSplit.Length <= 0 Then
              If Not NamesStringSplit(0) Is Nothing Then
                While strNewText.Contains("<FirstName>")
                  strNewText = Replace(strNewText, "<FirstName>", NamesStringSplit(0), 1, -1, vbTextCompare)
                End While
              End If
            End If
            If Not NamesStringSplit.Length <= 1 Then
              If Not NamesStringSplit(1) Is Nothing Then
                While strNewText.Contains("<LastName>")
                  strNewText = Replace(strNewText, "<LastName>", NamesStringSplit(1), 1, -1, vbTextCompare)
                End While
              End If
            End If

            If Not Fullname Is Nothing Then
              While strNewText.Contains("<FullName>")
                strNewText = Replace(strNewText, "<FullName>", Fullname, 1, -1, vbTextCompare)
              End While
            End If
          End If
        End If
      End If
    Catch ex As Exception
      CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & ex.Message,,
   "QuickTextHotkeysPro.DoNameReplacement")
    End Try
    Return strNewText
  End Function

  ''' <summary>
  ''' Opens a Redemption session on Outlook's own MAPI session and reads the SMTP address of the
  ''' item's first recipient. On error it shows a message and returns "".
  ''' </summary>
  Private Function GetSMTPAddress(ByRef olItem As Object) As String

    On Error GoTo hell

    GetSMTPAddress = ""

    Dim objOLNameSpace As Outlook.NameSpace = GlobalShared.m_engine.olApp.GetNamespace("MAPI")

    ' next bit is for >= Outlook 2003 as it uses Redemption to workaround RDO's inability to give SMTP
    ' and instead gives X.500
    Dim Session As Redemption.RDOSession
    Session = CreateObject("SSOutlook.SSRDOSession")

    Session.MAPIOBJECT = objOLNameSpace.MAPIOBJECT

    Dim mail As Redemption.RDOMail
    mail = Session.GetRDOObjectFromOutlookObject(olItem)

    Dim recipient As Redemption.RDORecipient
    recipient = mail.Recipients.Item(1)
    GetSMTPAddress = recipient.SMTPAddress

    recipient = Nothing
    mail = Nothing
    Session = Nothing
    objOLNameSpace = Nothing
    Exit Function
hell:

    CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description,,
    "QuickTextHotkeysPro.IsCampaignEmail")

  End Function

#Region "Generic"
  ''' <summary>
  ''' Seeds settings once per install, or once per version for the listed licences. For those
  ''' licences, a version change sets InitializeValuesWanted to 1 and clears both stored ribbon
  ''' strings. A missing InitializeValuesWanted reads as 1, so a first run seeds for every licence.
  ''' </summary>
  Private Sub EnsureSettings()

    On Error GoTo hell
    WriteToLog("EnsureSettings", "IModuleAPI_User=" & Me.User)

    If Me.User = "Brightlens1" Or Me.User = "Summit Fleet Services" Or Me.User = "Harbor Care Alliance" Or
 Me.User = "Northwind Credit Union" Or Me.User = "Meadowview Clinic" Then
      Dim strFunctionName As String

      strFunctionName = "EnsureSettings"
      WriteToLog(strFunctionName, "IModuleAPI_User=" & Me.User)

      ' GetSetting without a default returns "" when the key is missing, which the comparison
      ' below treats as a version change.
      Dim strOldQHT_Version As String = GetSetting(CYSUtil.YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "QTHVersion")
      Dim strNewQHT_Version As String = Me.Version
      If strOldQHT_Version = "" Or strOldQHT_Version <> strNewQHT_Version Then
        SaveSetting(CYSUtil.YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "QTHVersion", Me.Version)
        SaveSetting(CYSUtil.YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "InitializeValuesWanted", "1")

        'Force the new ribbon tabs to get erased so they can get properly made upon initiazation.
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "ElnetoSoftware", "RibbonQuickTextHotkeysProFrontTab", "")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "ElnetoSoftware", "RibbonQuickTextHotkeysProFrontTabPreamble", "")
      End If
    End If

    Dim intInit As Integer = GetSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", "InitializeValuesWanted", 1)

    If intInit = 1 Then

      'They're different so initialize values.
      SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", "InitializeValuesWanted", 0)

      If Me.User = "Summit Fleet Services" Then

        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", "UIEnabled", "False")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefHotkeyAvailable, 0)
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefDebug, "False")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefEnableEditHotkey, "0")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefHotkeyCount, 1)
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefHotkeyKeystroke & 1, "F5")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefPlacementWanted & 1, "SubjectAfter")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefRTFToInsert & 1, "")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefTextToInsert & 1, " [Restricted]")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefTitle & 1, "[Restricted]")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefToolbarButtonWanted & 1, "True")

        Dim strNewToolbarPreamble As String


        ' The preamble opens the new-mail ribbon tab and a group whose visibility is decided by a
        ' callback. The button fragments saved by YSInspectorOpen belong inside this group.
        strNewToolbarPreamble = "      <tab idMso=" & Chr(34) & "TabNewMailMessage" & Chr(34) & ">"
        strNewToolbarPreamble = strNewToolbarPreamble & vbCrLf
        strNewToolbarPreamble = strNewToolbarPreamble & "        <group id=" & Chr(34) & "ElnetoGroupFront" & Chr(34)

        strNewToolbarPreamble = strNewToolbarPreamble & " label=" & Chr(34) & "Quick Text Hotkeys Pro" & Chr(34) & vbCrLf

        strNewToolbarPreamble = strNewToolbarPreamble & "               insertAfterMso=" & Chr(34) & "GroupZoom" & Chr(34) & vbCrLf
        strNewToolbarPreamble = strNewToolbarPreamble & "               getVisible=" & Chr(34) & "ElnetoGroup_GetVisible" & Chr(34) & ">" & vbCrLf


        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "ElnetoSoftware", "RibbonQuickTextHotkeysProFrontTabPreamble", strNewToolbarPreamble)

      ElseIf Me.User = "Brightlens1" Then
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefHotkeyCount, 2)
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", "Title" & 1, "ITAR")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", "TextToInsert" & 1, " - ITAR DATA ENCLOSED")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", "TextToInsertIntoBody" & 1, vbCrLf & vbCrLf & "WARNING: This document contains technical data as defined in the ITAR and is subject to the export control laws of the U.S. Government. It may not be exported or transferred to any foreign person or foreign entity without prior written approval from Brightlens, Inc. and the U.S. State Department.")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", "PlacementWanted" & 1, "SubjectAfter AND Insert Before Next Email Header")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", "ToolbarButtonWanted" & 1, "True")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", "HotkeyKeystroke" & 1, "F5")

        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", "Title" & 2, "EAR")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", "TextToInsert" & 2, "EAR DATA ENCLOSED: ")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", "TextToInsertIntoBody" & 2, "WARNING: This document contains technical data as defined in the ITAR and is subject to the export control laws of the U.S. Government. It may not be exported or transferred to any foreign person or foreign entity without prior written approval from Brightlens, Inc. and the U.S. State Department.")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", "PlacementWanted" & 2, "SubjectBefore AND Insert Before Next Email Header")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", "ToolbarButtonWanted" & 2, "True")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", "HotkeyKeystroke" & 2, "F6")

        Dim strNewToolbarPreamble As String

        strNewToolbarPreamble = "      <tab idMso=" & Chr(34) & "TabNewMailMessage" & Chr(34) & ">"
        strNewToolbarPreamble = strNewToolbarPreamble & vbCrLf
        strNewToolbarPreamble = strNewToolbarPreamble & "        <group id=" & Chr(34) & "ElnetoGroupFront" & Chr(34)

        strNewToolbarPreamble = strNewToolbarPreamble & " label=" & Chr(34) & "Compliance Markings" & Chr(34) & vbCrLf

        strNewToolbarPreamble = strNewToolbarPreamble & "               insertBeforeMso=" & Chr(34) & "GroupClipboard" & Chr(34) & vbCrLf
        strNewToolbarPreamble = strNewToolbarPreamble & "               getVisible=" & Chr(34) & "ElnetoGroup_GetVisible" & Chr(34) & ">" & vbCrLf


        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "ElnetoSoftware", "RibbonQuickTextHotkeysProFrontTabPreamble", strNewToolbarPreamble)

      ElseIf Me.User = "Harbor Care Alliance" Then
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefHotkeyAvailable, 0)
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefDebug, "False")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefEnableEditHotkey, "0")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefHotkeyCount, 1)
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefHotkeyKeystroke & 1, "Shift-F5")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefPlacementWanted & 1, "Subject")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefRTFToInsert & 1, "")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefTextToInsert & 1, "[SEND SECURE] ")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefTitle & 1, "Encrypt Email")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefToolbarButtonWanted & 1, "True")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", "SendEmailWanted" & 1, "False")

        ' HotkeyCount is written as 1 and then as 2, so two snippets end up defined. They share
        ' the text and title but differ in keystroke.
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefHotkeyCount, 2)
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefHotkeyKeystroke & 2, "Shift-F7")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefPlacementWanted & 2, "Subject")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefRTFToInsert & 2, "")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefTextToInsert & 2, "[SEND SECURE] ")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefTitle & 2, "Encrypt Email")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefToolbarButtonWanted & 2, "True")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", "SendEmailWanted" & 2, "False")

      ElseIf Me.User = "Northwind Credit Union" Then
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefHotkeyAvailable, 0)
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefDebug, "False")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefEnableEditHotkey, "0")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefHotkeyCount, 1)
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefHotkeyKeystroke & 1, "Shift-F6")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefPlacementWanted & 1, "Subject")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefRTFToInsert & 1, "")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefTextToInsert & 1, "[Encrypt] ")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefTitle & 1, "Send Securely")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefToolbarButtonWanted & 1, "True")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", "SendEmailWanted" & 1, "True")

        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefHotkeyCount, 2)
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefHotkeyKeystroke & 2, "Shift-F7")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefPlacementWanted & 2, "Subject")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefRTFToInsert & 2, "")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefTextToInsert & 2, "[Encrypt] ")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefTitle & 2, "Send Securely")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefToolbarButtonWanted & 2, "True")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", "SendEmailWanted" & 2, "True")

      ElseIf Me.User = "Meadowview Clinic" Then
        ' This message appears only when seeding runs, that is, on a first run or after a version
        ' change.
        MsgBox("This is trial software for testing purposes only.  The final version will not have this message.", , "Quick Text Hotkeys Pro")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefHotkeyAvailable, 0)
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefDebug, "False")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefEnableEditHotkey, "0")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefHotkeyCount, 1)
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefHotkeyKeystroke & 1, "Shift-F6")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefPlacementWanted & 1, "Subject")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefRTFToInsert & 1, "")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefTextToInsert & 1, "[Encrypt Email] ")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefTitle & 1, "Encrypt Email")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefToolbarButtonWanted & 1, "True")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", "SendEmailWanted" & 1, "True")

        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefHotkeyCount, 2)
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefHotkeyKeystroke & 2, "Shift-F7")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefPlacementWanted & 2, "Subject")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefRTFToInsert & 2, "")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefTextToInsert & 2, "[Encrypt Email] ")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefTitle & 2, "Encrypt Email")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefToolbarButtonWanted & 2, "True")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", "SendEmailWanted" & 2, "True")

      Else
        Dim myGetHotKeyCount As Integer
        ' -1 tells a missing count apart from a stored 0. General defaults are written only when
        ' the count is missing, so existing snippets are kept.
        myGetHotKeyCount = GetSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefHotkeyCount, -1)
        If myGetHotKeyCount = -1 Then
          SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefHotkeyAvailable, 0)
          SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefDebug, "False")
          SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefEnableEditHotkey, "1")
          SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefEnableAutoNameList, "1")
          SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefHotkeyCount, 0)
        End If

        'Look for 3 new buttons
        Dim myRuleId As Integer
        ' The three rules behind explorer buttons 101 to 103 are created here with True if
        ' missing. YSButtonAction creates any that are still missing with False.
        myRuleId = GlobalShared.FindRule("Acknowledged Button")
        If myRuleId = 0 Then GlobalShared.AddRule("Acknowledged Button", True)

        myRuleId = GlobalShared.FindRule("Thanks Button")
        If myRuleId = 0 Then GlobalShared.AddRule("Thanks Button", True)

        myRuleId = GlobalShared.FindRule("Date Time Button")
        If myRuleId = 0 Then GlobalShared.AddRule("Date Time Button", True)

      End If
    End If

    Exit Sub
hell:
    CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description,,
    "QuickTextHotkeysPro.EnsureSettings")

  End Sub

  ''' <summary>
  ''' Copies the snippet count and each snippet's key value, modifiers, text and title from the
  ''' settings stored under the application name "QuickTextHotkeysPro" into the current
  ''' application's section. It also copies the global date and time formats. FirstTimeRun is set to
  ''' False before anything else.
  ''' </summary>
  Private Sub ImportOldValues() 'Legacy fucntioin to bring over settings from old func.
    On Error GoTo hell

    SaveSetting(CYSUtil.YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "FirstTimeRun", False)

    Dim intHotkeyCount As Integer
    intHotkeyCount = GetSetting("QuickTextHotkeysPro", "QuickTextHotkeysPro", m_prefHotkeyCount, 0)

    If intHotkeyCount > 0 Then

      SaveSetting(CYSUtil.YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefHotkeyCount, intHotkeyCount)

      Dim intHotkeyValue1 As Integer
      Dim intHotkeyMods1 As Integer
      Dim strText As String
      Dim strTitle As String
      Dim strDateFormat As String
      Dim strTimeFormat As String
      For index As Integer = 1 To intHotkeyCount
        intHotkeyValue1 = GetSetting("QuickTextHotkeysPro", "QuickTextHotkeysPro", m_prefHotkeyValue & index, 0)
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefHotkeyValue & index, intHotkeyValue1)
        intHotkeyMods1 = GetSetting("QuickTextHotkeysPro", "QuickTextHotkeysPro", m_prefHotkeyMods & index, 0)
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefHotkeyMods & index, intHotkeyMods1)

        strText = GetSetting("QuickTextHotkeysPro", "QuickTextHotkeysPro", m_prefTextToInsert & index, "")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefTextToInsert & index, strText)
        strTitle = GetSetting("QuickTextHotkeysPro", "QuickTextHotkeysPro", m_prefTitle & index, "")
        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefTitle & index, strTitle)

      Next index

      strDateFormat = GetSetting("QuickTextHotkeysPro", "QuickTextHotkeysPro", m_prefDateFormat, "MM/dd/yyyy")
      strTimeFormat = GetSetting("QuickTextHotkeysPro", "QuickTextHotkeysPro", m_prefTimeFormat, "h:mm tt")

      SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefDateFormat, strDateFormat)
      SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefTimeFormat, strTimeFormat)

    End If

    Exit Sub
hell:
    CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description,,
    "QuickTextHotkeysPro.ImportOldValues")

  End Sub

  ''' <summary>
  ''' Rebuilds each snippet's keystroke text from the stored numeric key and modifier mask. For
  ''' example, value 116 with mods 6 gives a keystroke with Shift and Ctrl set. It is stored as
  ''' HotkeyKeystroke, the setting the other methods read through ConvertToKeystroke.
  ''' </summary>
  Private Sub ConvertOldValues() 'converter

    On Error GoTo hell

    SaveSetting(CYSUtil.YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "FirstTimeRun4", False)

    Dim intHotkeyCount As Integer
    intHotkeyCount = GetSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefHotkeyCount, 0)

    If intHotkeyCount > 0 Then

      Dim intHotkeyValue1 As Integer
      Dim intHotkeyMods1 As Integer

      For index As Integer = 1 To intHotkeyCount
        intHotkeyValue1 = GetSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefHotkeyValue & index, 0)

        intHotkeyMods1 = GetSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefHotkeyMods & index, 0)

        Dim newHotkey As New KeyStroke
        newHotkey.KeyCode = intHotkeyValue1
        If intHotkeyMods1 >= MOD_SHIFT Then
          newHotkey.Shift = True
          intHotkeyMods1 = intHotkeyMods1 - MOD_SHIFT

        End If
        If intHotkeyMods1 >= MOD_CONTROL Then
          newHotkey.Ctrl = True
          intHotkeyMods1 = intHotkeyMods1 - MOD_CONTROL
        End If
        If intHotkeyMods1 >= MOD_ALT Then
          newHotkey.Alt = True
          intHotkeyMods1 = intHotkeyMods1 - MOD_ALT
        End If

        SaveSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefHotkeyKeystroke & index, newHotkey.ToString)

      Next index
    End If

    Exit Sub
hell:
    CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description,,
    "QuickTextHotkeysPro.ImportOldValues")

  End Sub

  Private Sub WriteToLog(ByRef functionName As String, ByRef msg As String)
    ' Goes through the engine, so it works only between YSStartup and the end of YSShutdown.
    GlobalShared.m_engine.WriteToLog(Me, functionName, msg)
  End Sub

#End Region

#Region "RenameIt Code"
  ''' <summary>
  ''' Expects a DataNamesCount element and, for each i from 0 to count-1, two elements named "Row"
  ''' followed by i: the first holds the name and the second the email. For example, a count of 2
  ''' reads Row0 and Row1. On any error, a message is shown and the rows read so far are returned.
  ''' </summary>
  Private Function LoadXMLNames(ByVal FilePath As String) As DataTable

    Dim dtReturntable As New DataTable("NamesEmails")

    Try
      dtReturntable.Columns.Add("Name", Type.GetType("System.String"))
      dtReturntable.Columns.Add("Email", Type.GetType("System.String"))

      Dim myDocument As New XmlDocument
      myDocument.Load(FilePath)

      Dim rowIndex As Integer
      Dim selectedRows As XmlNodeList

      rowIndex = 0

      Dim rowCount As Integer = myDocument.SelectSingleNode("/DataNames/DataNamesCount").InnerText

      For rowIndex = 0 To rowCount - 1
        selectedRows = myDocument.SelectNodes("/DataNames/Data/Row" & rowIndex)

        Dim rowAdd As DataRow = dtReturntable.NewRow
        rowAdd("Name") = selectedRows.Item(0).InnerText
        rowAdd("Email") = selectedRows.Item(1).InnerText
        dtReturntable.Rows.Add(rowAdd)
      Next


    Catch ex As Exception
      CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & ex.Message,,
      "QuickTextHotkeysPro.ReadXMLNames")
      Return dtReturntable
    End Try
    Return dtReturntable
  End Function

  ''' <summary>
  ''' Setting a WithEvents field to Nothing detaches its Reply and ReplyAll handlers from the
  ''' previous mail item.
  ''' </summary>
  Private Function ExplorerUnMapUnderlyingItems() As Boolean
    m_olExplorerMailItem = Nothing
  End Function


  Private Sub m_olExplorerMailItem_Reply(ByVal Response As Object, ByRef Cancel As Boolean) Handles m_olExplorerMailItem.Reply
    ' Auto-salutation is off unless EnableAutoSalutationOnReply is 1. Cancel is not touched, so
    ' the reply always opens.
    Dim iEnableAutoSalutationOnReply As Integer = GetSetting(CYSUtil.YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "EnableAutoSalutationOnReply", 0)

    If iEnableAutoSalutationOnReply = 1 Then
      ReplyMail = Response
      Me.m_WaitForReplyEditTimer.Interval = 500
      Me.m_WaitForReplyEditTimer.Start()
    End If
  End Sub

  Private Sub m_olExplorerMailItem_ReplyAll(ByVal Response As Object, ByRef Cancel As Boolean) Handles m_olExplorerMailItem.ReplyAll
    Dim iEnableAutoSalutationOnReply As Integer = GetSetting(CYSUtil.YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "EnableAutoSalutationOnReply", 0)

    If iEnableAutoSalutationOnReply = 1 Then
      ReplyMail = Response
      Me.m_WaitForReplyEditTimer.Interval = 500
      Me.m_WaitForReplyEditTimer.Start()
    End If
  End Sub


  Private Sub m_olExplorer_SelectionChange() Handles m_olExplorer.SelectionChange
    Dim olSelection As Outlook.Selection

    ' Reading the selection can fail; on failure it stays Nothing and the handler exits.
    On Error Resume Next
    olSelection = m_olExplorer.Selection
    Err.Clear()

    On Error GoTo hell

    WriteToLog("olExplorer.SelectionChange", "Selection changed")

    ' SelectionChange fires for both Explorer AND olInspector which is not necessarily what we want
    ' therefore need to check the item that's supposed to be getting the changes
    ' is this an inspector or an explorer?
    If olSelection Is Nothing Then ' it can't be an explorer so exit sub
      Exit Sub
    Else
      If Not olSelection Is Nothing Then

        If olSelection.Count > 0 Then
          WriteToLog("olExplorer.SelectionChange", "Selection count: " & olSelection.Count)
          ExplorerMapUnderlyingItem(olSelection)
        End If
      End If


      olSelection = Nothing
    End If

    Exit Sub
hell:
    CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, vbOKOnly,
      "QuickTextHotkeysPro.SelectionChange(1)")

  End Sub

  ''' <summary>
  ''' Maps the last selected item, not the first, so its reply events are handled. A selection whose
  ''' last item is not a mail item keeps the previous mapping. Before remapping, the old item is
  ''' released and a collection is forced so that its COM wrapper is freed.
  ''' </summary>
  Private Function ExplorerMapUnderlyingItem(ByRef olSelection As Outlook.Selection) As Boolean
    Dim olObj As Object
    Dim oType As String
    Dim olApp As Outlook.Application
    Dim olExplorer As Outlook.Explorer
    Dim iStep As Integer = 2

    On Error GoTo hell

    olApp = GlobalShared.m_engine.olApp
    olExplorer = olApp.ActiveExplorer
    iStep = 4

    'Get the object type of the *last* selected item
    If olSelection.Count > 0 Then
      iStep = 6
      olObj = olSelection.Item(olSelection.Count)
      oType = TypeName(olObj)

      WriteToLog("ExplorerMapUnderlyingItem", "Found " & olSelection.Count & " explorer items")
      WriteToLog("ExplorerMapUnderlyingItem", "MessageType: " & oType)
      WriteToLog("ExplorerMapUnderlyingItem", "MessageClass: " & olObj.MessageClass)
      WriteToLog("ExplorerMapUnderlyingItem", "Class: " & olObj.Class.ToString)
      WriteToLog("ExplorerMapUnderlyingItem", "Subject: " & olObj.Subject)

      If oType = "MailItem" Then
        If Not m_olExplorerMailItem Is Nothing Then
          ExplorerUnMapUnderlyingItems()
          GC.Collect()
          GC.WaitForPendingFinalizers()
        End If
        iStep = 20
        WriteToLog("ExplorerMapUnderlyingItem", "Mapping MailItem: " & olObj.Subject)
        m_olExplorerMailItem = olObj
      End If


      olObj = Nothing

    End If

    olExplorer = Nothing
    olApp = Nothing

    Return True
hell:
    CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, vbOKOnly,
      "QuickTextHotkeysPro.SelectionChange(3)")

    Err.Clear()
    olObj = Nothing
    Return False
  End Function

  Private Sub m_WaitForReplyEditTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_WaitForReplyEditTimer.Tick
    Dim InspectorActive As Outlook.Inspector
    Dim ResponseEmail As Outlook.MailItem = Nothing
    Dim maWordDocument As Word.Document
    Dim olExplorer As Outlook.Explorer
    ' Errors are ignored so that a tick with no usable editor simply waits for the next one.
    On Error Resume Next

    InspectorActive = GlobalShared.m_engine.olApp.ActiveInspector()

    If InspectorActive Is Nothing Then
      olExplorer = GlobalShared.m_engine.olApp.ActiveExplorer
      ResponseEmail = olExplorer.ActiveInlineResponse
      maWordDocument = olExplorer.ActiveInlineResponseWordEditor

    Else
      maWordDocument = InspectorActive.WordEditor

    End If

    If Not (maWordDocument Is Nothing) Then
      Dim prot As Word.WdProtectionType
      prot = maWordDocument.ProtectionType
      ' The timer keeps running until an editor without protection is found, and then stops before
      ' the rule runs, so the rule runs once. If no "Auto Salutation" rule exists, nothing is
      ' inserted.
      If prot = Word.WdProtectionType.wdNoProtection Then
        'Disable timer
        m_WaitForReplyEditTimer.Stop()
        WriteToLog("m_WaitForReplyEditTimer_Tick", "Process Auto Salutation")
        Dim iHotkeyMatchFound As Integer = GlobalShared.FindRule("Auto Salutation")

        If iHotkeyMatchFound <> 0 Then
          RunMultHotkeys(iHotkeyMatchFound)
        End If
      End If
    End If

    InspectorActive = Nothing
    ResponseEmail = Nothing
    maWordDocument = Nothing
    olExplorer = Nothing

  End Sub

  ''' <summary>
  ''' Removes a leading single quote, and also a trailing one if the name started with a quote. For
  ''' example, "'Ann Lee'" gives "Ann Lee", "'Ann" gives "Ann", and "Ann'" is unchanged.
  ''' </summary>
  Private Function CheckForQuote(ByVal Name As String) As String
    Try

      If Name.IndexOf("'") = 0 Then
        Name = Name.Substring(1, Name.Length - 1)
        If Name.LastIndexOf("'") = Name.Length - 1 Then
          Name = Name.Substring(0, Name.Length - 1)
        End If
      End If

    Catch ex As Exception
      CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & ex.Message,,
      "QuickTextHotkeysPro.CheckForQuote")
    End Try
    Return Name
  End Function

#End Region

  Public Structure NameListStut
    Public FoundRow As DataRow
    Public EntryId As String
  End Structure

  ''' <summary>
  ''' Runs every snippet whose keystroke matches that of snippet HotkeyIndex, in ascending order,
  ''' and returns how many ran. For example, with keystrokes F5, F6, F5 for 1 to 3, HotkeyIndex 3
  ''' runs snippets 1 and 3 and returns 2. Rule ids from buttons are used as snippet indexes in the
  ''' same way.
  ''' </summary>
  Private Function RunMultHotkeys(ByVal HotkeyIndex As Integer, Optional ByVal theHotkey As KeyStroke = Nothing) As Integer
    On Error GoTo hell

    ' Environment.TickCount turns negative after about 24.9 days of uptime. Masking with
    ' Integer.MaxValue keeps the value in 0..2147483647; masking the difference below as well
    ' keeps the time since the last press right when the masked value starts again at 0.
    Dim currTickCount As Integer = Environment.TickCount() And Integer.MaxValue

    ' 1. prevent duplicate entry as triggered by def and ac events.
    If ((currTickCount - m_lastTickCount) And Integer.MaxValue) < 1000 Then
      ' A second call within one second of the last accepted one returns 0 without running
      ' anything. For example, a last tick of 5000 and a current tick of 5400 give a difference of
      ' 400.
      WriteToLog("QuickTextInsert", "Duplicate hotkeys detected, skipping..." & currTickCount & " vs " & m_lastTickCount)

      Exit Function
    End If
    WriteToLog("QuickTextInsert", "Time since last keystroke: " & CStr(currTickCount - m_lastTickCount))
    m_lastTickCount = currTickCount

    Dim intTotalHotkeys As Integer
    intTotalHotkeys = GetSetting(CYSUtil.YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefHotkeyCount, "0")

    'Adding new feature that a single key should initiate a special group from 1 to 12 that are all keyed the same to run all at once. 
    Dim myKeyStrokeSaved As KeyStroke
    Dim strKeystrokeString As String
    ' A missing keystroke reads as "F5", so it matches every snippet whose keystroke is F5 or
    ' missing.
    strKeystrokeString = GetSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefHotkeyKeystroke & HotkeyIndex, "F5")
    myKeyStrokeSaved = ConvertToKeystroke(strKeystrokeString)

    'Look for other keys that match.  Run all of those.
    Dim myKeyStrokeTest As KeyStroke
    RunMultHotkeys = 0

    For tag As Integer = 1 To intTotalHotkeys
      'Check if last keystroke is same.
      strKeystrokeString = GetSetting(CYSUtil.YSUtil_GetAppTitle, "QuickTextHotkeysPro", m_prefHotkeyKeystroke & tag, "F5")
      myKeyStrokeTest = ConvertToKeystroke(strKeystrokeString)
      If myKeyStrokeTest.IsMatch(myKeyStrokeSaved) Then
        'Run it.
        If Not theHotkey Is Nothing Then
          QuickTextInsert(tag, theHotkey)
        Else
          QuickTextInsert(tag)
        End If
        RunMultHotkeys = RunMultHotkeys + 1
        myKeyStrokeTest = Nothing
      End If
      myKeyStrokeTest = Nothing
    Next
    Exit Function
hell:
    CYSUtil.YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, vbOKOnly,
      "QuickTextHotkeysPro.RunMultHotkeys")
  End Function

End Class
