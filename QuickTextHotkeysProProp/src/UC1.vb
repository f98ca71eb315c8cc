' Settings page that a host engine drives through IModulePropAPI. The host hands itself to
' SetHost, the page fills its controls on Load, every edit goes through SetDirty to notify the
' host, and Apply stores the choices with SaveSetting and messages the module. Backup turns the
' stored settings into an XML string written to a chosen file, and Restore parses such a file back
' into the same setting keys; the name-list file is copied alongside in both directions. A grid
' bound to the shared names table lets names be edited, deleted, saved or imported from address
' books, with extra handling when running on Mono.
Imports System.IO
Imports System.Windows.Forms
Imports HookLibrary
Imports QuickTextHotkeysPro.QuickTextHotkeysShared
Imports QuickTextHotkeysPro.QuickTextHotkeysShared.GlobalShared
Imports Microsoft.Office.Interop
Imports ElnetoShared
Imports ElnetoShared.CYSUtil

'IMPORTANT...Do not change the class name.
<System.Runtime.InteropServices.ProgId("UC1_NET.UC1")> _
Public Class UC1
    Implements ElnetoInterfaceEngine.IModulePropAPI

    ''' <summary>
    ''' Whether the page has unsaved changes. The host reads it through Dirty; SetDirty and the end
    ''' of loading set it, and Apply clears it.
    ''' </summary>
    Dim m_isDirty As Boolean
    ''' <summary>
    ''' True only while UserControl_Show loads values, so the change events that loading fires do
    ''' not count as edits in SetDirty.
    ''' </summary>
    Dim m_initializing As Boolean

    'Internal variables
    Dim m_lastHotHelp As String
    ''' <summary>
    ''' Error text sent to the host with every help update; RefreshErrorState resets it to empty.
    ''' </summary>
    Dim m_errorState As String
    Const m_colOrder As Integer = 1     ' Column order on grid that the settings control is based on

    'Used to store the text for help
    Dim m_helpTexts As Dictionary(Of String, String)

    ''' <summary>
    ''' Language strings keyed by numbers in string form. They are loaded in UserControl_Show and
    ''' read by SetControlsWithLocalStrings and LoadHelpText.
    ''' </summary>
    Dim m_langStrings As Dictionary(Of String, String)

    ''' <summary>
    ''' Keystroke shown in txtHotKey. LoadValues reads it from settings and cmdChooseHotkeys_Click
    ''' replaces it. Apply saves it with ToString and compares it with the stored one.
    ''' </summary>
    Dim m_editHotkey As KeyStroke

    ''' <summary>
    ''' XML text that cmdBackup_Click builds up through WriteToBackupFile. It is restarted at each
    ''' backup, so no text carries over from an earlier run.
    ''' </summary>
    Dim m_xmlContent As String

    ''' <summary>
    ''' Modifier bits, added together into one mods value that ConvertToHotkey splits back into
    ''' Shift, Ctrl and Alt flags; for example 6 is Control plus Shift.
    ''' </summary>
    Private Const MOD_ALT As Integer = &H1
    Private Const MOD_CONTROL As Integer = &H2
    Private Const MOD_SHIFT As Integer = &H4

    ''' <summary>
    ''' Value names for GetSetting and SaveSetting, all stored under the app title and the
    ''' QuickTextHotkeysPro section. Backup and restore use the same names as XML element names.
    ''' </summary>
    Private Const m_prefEnableEditHotkey As String = "EnableEditHotkey"
    Private Const m_prefEnablePromptForName As String = "EnablePromptForName"
    Private Const m_prefEnableAutoNameList As String = "EnableAutoNameList"
    Private Const m_prefEnableAutoSalutationOnReply As String = "EnableAutoSalutationOnReply"
    Private Const m_prefEditHotkeyKeystroke As String = "EditHotKeyKeystroke"
    Private Const m_prefEditHotkeyValue As String = "EditHotKeyValue"
    Private Const m_prefEditHotkeyMods As String = "EditHotKeyMods"
    Private Const m_prefDateFormat As String = "DateFormat"
    Private Const m_prefTimeFormat As String = "TimeFormat"
    Private Const m_oldHotkeyKeystroke As String = "OldHotKeyKeystroke"

    ''' <summary>
    ''' Per-hotkey value names: each stored key gets the hotkey's 1-based index appended, so the
    ''' title of the third hotkey is stored as Title3.
    ''' </summary>
    Private Const m_prefID As String = "Id"
    Private Const m_prefTitle As String = "Title"
    Private Const m_prefTextToInsert As String = "TextToInsert"
    Private Const m_prefRTFToInsert As String = "RTFToInsert"
    Private Const m_prefPlacementWanted As String = "PlacementWanted"
    Private Const m_prefFontFamily As String = "FontFamily"
    Private Const m_prefFontSize As String = "FontSize"
    Private Const m_prefFontStyle As String = "FontStyle"
    Private Const m_prefFontColor As String = "FontColor"

    ''' <summary>
    ''' HotkeyCount holds the number of stored hotkeys; LoadValues reads a missing value as -1 and
    ''' treats that as the first run.
    ''' </summary>
    Private Const m_prefHotkeyKeystroke As String = "HotkeyKeystroke"
    Private Const m_prefHotkeyCount As String = "HotkeyCount"
    Private Const m_prefHotkeyAvailable As String = "HotkeyAvailable"
    Private Const m_prefDebug As String = "Debug"

    ''' <summary>
    ''' Message names passed to the module through the engine's YSSendMessageToModule in Apply.
    ''' </summary>
    Private Const m_msgRefreshHotkey As String = "RefreshHotkey"
    Private Const m_msgRefreshInspectorButton As String = "RefreshInspectorButton"

    Private Const m_txtId As String = "Id"
    Private Const m_txtHotkey As String = "Hotkey"
    Private Const m_txtTitle As String = "Title"
    Dim m_txtTextToInsert As String

#Region "Main"
    ''' <summary>
    ''' Marks the page dirty and tells the host through OnStatusChange, unless loading is under way.
    ''' In both cases it then clears the error state, which also clears the host's hot help.
    ''' </summary>
    Private Sub SetDirty()
        On Error GoTo EH
        If m_initializing = False Then
            m_isDirty = True
            ' Change events can fire before the host has called SetHost, so the host is notified
            ' only once it is set.
            If (Not (m_host Is Nothing)) Then
                Call m_host.OnStatusChange()
            End If
        Else
            ' don't care
        End If
        RefreshErrorState()
        Exit Sub
EH:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxResult.Ok, "QuickTextHotkeysPro.SetDirty")
    End Sub

    Private Sub cboDateFormat_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        SetDirty()
    End Sub

    Private Sub cboDateFormat_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        SetDirty()
    End Sub

    Private Sub cboTimeFormat_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        SetDirty()
    End Sub

    Private Sub cboTimeFormat_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        SetDirty()
    End Sub

    ''' <summary>
    ''' The two name options are exclusive: checking this box clears ChkEnableAutoNameList, whose
    ''' own handler then runs and marks the page dirty too. Unchecking changes nothing else.
    ''' </summary>
    Private Sub ChkPromptForName_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkEnablePromptForName.CheckedChanged
        If (ChkEnablePromptForName.Checked = True) Then
            ChkEnableAutoNameList.Checked = False
        End If

        SetDirty()
    End Sub

    ''' <summary>
    ''' Mirror of ChkPromptForName_CheckedChanged: checking the name list clears the prompt box.
    ''' Each handler clears the other box only when its own box is checked, so the pair cannot
    ''' trigger each other endlessly.
    ''' </summary>
    Private Sub ChkEnableAutoNameList_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkEnableAutoNameList.CheckedChanged
        If (ChkEnableAutoNameList.Checked = True) Then
            ChkEnablePromptForName.Checked = False
        End If

        SetDirty()
    End Sub

    Private Sub chkEnableHotkey_CheckChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkEnableHotkey.CheckedChanged
        SetDirty()
    End Sub

    ''' <summary>
    ''' Wired to Enter, so the box's help shows when the box gets keyboard focus, not on mouse
    ''' movement.
    ''' </summary>
    Private Sub chkEnableHotkey_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkEnableHotkey.Enter
        HandleMouseMove(chkEnableHotkey.Name)
    End Sub

    ''' <summary>
    ''' The host shows its hotkey picker starting from the current keystroke. Only an Ok result
    ''' updates m_editHotkey and the display text and marks the page dirty, so a cancel leaves the
    ''' earlier choice in place.
    ''' </summary>
    Private Sub cmdChooseHotkeys_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChooseHotkeys.Click
        Dim theKey As KeyStroke
        Dim nResp As MsgBoxResult

        theKey = m_editHotkey
        ' m_host is used here without a Nothing check, so SetHost must have run before the button
        ' is clicked.
        nResp = m_host.ChooseHotkey("QuickTextHotkeysPro", theKey)
        If (nResp = MsgBoxResult.Ok) Then
            m_editHotkey = theKey
            txtHotKey.Text = YSUtil_GetHotkeyDisplayText(theKey)
            SetDirty()
        End If
    End Sub

    Private Sub cmdChooseHotkeys_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
        HandleMouseMove(cmdChooseHotkeys.Name)
    End Sub

    ''' <summary>
    ''' Runs on Load, and the order matters. Language strings must be loaded before LoadHelpText and
    ''' SetControlsWithLocalStrings read them. SetControlsWithLocalStrings runs before LoadValues so
    ''' that the keystroke text replaces the caption it puts in txtHotKey.
    ''' </summary>
    Private Sub UserControl_Show() Handles Me.Load
        ' Stays set for the whole load, so the CheckedChanged events fired by LoadValues do not
        ' count as edits.
        m_initializing = True

        Call YSUtil_SetTheme(Me)

        Call DataGridViewSettings(DataGridNames)
        Call YSUtil_LoadLanguageStrings(m_langStrings, "QuickTextHotkeysPro")

        LoadHelpText()
        SetControlsWithLocalStrings()
        LoadValues()
        RefreshErrorState()
        LoadNamesData()

        ' Dirty reads True right after loading, before any edit is made.
        m_isDirty = True
        m_initializing = False
    End Sub

    Private Sub UserControl_Terminate()
        m_helpTexts = Nothing
        m_host = Nothing
    End Sub

    ''' <summary>
    ''' Stores the host object that SetDirty, HandleMouseMove, cmdChooseHotkeys_Click and Apply call
    ''' into.
    ''' </summary>
    Public Sub SetHost(ByRef theHost As Object) Implements ElnetoInterfaceEngine.IModulePropAPI.SetHost
        m_host = theHost
    End Sub

    ''' <summary>
    ''' True from loading or any edit until Apply runs.
    ''' </summary>
    Public ReadOnly Property Dirty() As Boolean Implements ElnetoInterfaceEngine.IModulePropAPI.Dirty
        Get
            Dirty = m_isDirty
        End Get
    End Property

    ''' <summary>
    ''' A stored UIEnabled value overrides the value passed in; the passed value is used only when
    ''' nothing is stored. Controls are switched two levels deep: the page's own controls and their
    ''' direct children.
    ''' </summary>
    Public WriteOnly Property Enabled() As Boolean Implements ElnetoInterfaceEngine.IModulePropAPI.Enabled
        Set(ByVal Value As Boolean)
            Dim theCtl As Control
            Dim childCtl As Control
            Dim bVal As Boolean

            ' CBool accepts the True/False text that CStr(Value) produces. Example: passing False
            ' while UIEnabled is stored as True enables every control.
            bVal = CBool(GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "UIEnabled", CStr(Value)))
            For Each theCtl In Me.Controls
                theCtl.Enabled = bVal
                If Not (theCtl.Controls Is Nothing) Then
                    For Each childCtl In theCtl.Controls
                        childCtl.Enabled = bVal
                    Next childCtl
                End If
            Next theCtl
        End Set
    End Property

    ''' <summary>
    ''' Reads the previous hotkey settings before writing the new ones; reading them afterwards
    ''' would compare the new values with themselves, and the refresh message would never go out. It
    ''' then saves the checkbox states and the keystroke and sends the inspector-button refresh.
    ''' </summary>
    Public Sub Apply() Implements ElnetoInterfaceEngine.IModulePropAPI.Apply
        Dim engine As ElnetoInterfaceEngine.IEngineAPI
        Dim prevHotkeyState As Integer
        Dim prevKeystrokeString As String
        Dim oldHotkey As KeyStroke

        engine = m_host.engine
        ' CheckState is stored as its integer value (0 unchecked, 1 checked, 2 indeterminate),
        ' which LoadValues reads back with CInt.
        prevHotkeyState = CInt(GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefEnableEditHotkey, CStr(0)))
        prevKeystrokeString = GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefEditHotkeyKeystroke, "F5")

        Call SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefEnableEditHotkey, CStr(chkEnableHotkey.CheckState))
        ' The keystroke is stored as its ToString text, which LoadValues and this method turn back
        ' into a keystroke through ConvertToKeystroke. The two must therefore agree on the text
        ' format.
        Call SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefEditHotkeyKeystroke, m_editHotkey.ToString)

        Call SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefEnableAutoSalutationOnReply, CStr(ChkEnableAutoSalutationOnReply.CheckState))

        Call SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefEnablePromptForName, CStr(ChkEnablePromptForName.CheckState))
        Call SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefEnableAutoNameList, CStr(ChkEnableAutoNameList.CheckState))

        'Need to determine if we need to reset the hotkey value
        oldHotkey = ConvertToKeystroke(prevKeystrokeString)

        ' The module is told to refresh only when the enabled state or the keystroke changed. For
        ' example, if F5 was saved before and F5 is chosen now with the box still checked, nothing
        ' is sent. The previous keystroke is kept under OldHotKeyKeystroke before the message goes
        ' out.
        If prevHotkeyState <> CInt(chkEnableHotkey.CheckState) Or m_editHotkey.IsMatch(oldHotkey) = False Then
            Call SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_oldHotkeyKeystroke, prevKeystrokeString)
            engine.YSSendMessageToModule("QuickTextHotkeysPro", m_msgRefreshHotkey)
        End If

        ' Sent on every Apply, whether or not the hotkey changed.
        engine.YSSendMessageToModule("QuickTextHotkeysPro", m_msgRefreshInspectorButton)

        engine = Nothing
        ' The flag is cleared last and Apply has no error handler, so an error partway through
        ' goes back to the caller with the page still dirty.
        m_isDirty = False
    End Sub

    ''' <summary>
    ''' Fills the controls from stored settings and writes default counts on the first run. While
    ''' UserControl_Show runs it, change events do not mark the page dirty. When the host calls it
    ''' later, each box whose state changes goes through SetDirty.
    ''' </summary>
    Public Sub LoadValues() Implements ElnetoInterfaceEngine.IModulePropAPI.LoadValues
        On Error GoTo EH
        Dim hotkeyCount As Integer
        Dim numFields As Integer
        Dim hotkeyValue As Integer
        Dim hotkeyMods As Integer
        Dim i As Integer

        ' A missing count comes back as "-1", which marks the first run. A stored non-number makes
        ' CInt fail and sends control to the error handler, so the remaining fields are not
        ' loaded.
        hotkeyCount = CInt(GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefHotkeyCount, "-1"))
        If hotkeyCount = -1 Then
            ' First time in here so set the global settings to defaults
            Call SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefHotkeyAvailable, CStr(0))
            Call SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefHotkeyCount, CStr(0))
            Call SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefDebug, "False")
            hotkeyCount = 0
        End If

        numFields = 6 'miFirstColForGrid
        numFields = 10 'miLastColForGrid

        ' Each box takes the stored integer as its CheckState; with nothing stored the default 0
        ' leaves it unchecked.
        chkEnableHotkey.CheckState = CInt(GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefEnableEditHotkey, "0"))
        ChkEnableAutoNameList.CheckState = CInt(GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefEnableAutoNameList, "0"))
        ' Read after ChkEnableAutoNameList: loading this box as checked clears that box through
        ' its CheckedChanged handler.
        ChkEnablePromptForName.CheckState = CInt(GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefEnablePromptForName, "0"))

        ChkEnableAutoSalutationOnReply.CheckState = CInt(GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefEnableAutoSalutationOnReply, "0"))

        ' With nothing saved this shows F5, the default that Apply, backup and the module use.
        Dim prevKeystrokeString As String = GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefEditHotkeyKeystroke, "F5")
        m_editHotkey = ConvertToKeystroke(prevKeystrokeString)
        txtHotKey.Text = YSUtil_GetHotkeyDisplayText(m_editHotkey)
        ' The page always opens on the first tab, whichever tab was shown before.
        tabControl1.SelectedIndex = 0
        Exit Sub
EH:
        YSUtil_MsgBox("Error occurred.  Reason: Reason: " & Err.Description, MsgBoxResult.Ok, "QuickTextHotkeysPro.LoadValues")
    End Sub

    ''' <summary>
    ''' Only ResetHelpText is acted on: it clears the cached control name, so the next hover sends
    ''' its help to the host again, even over the same control. Every message, known or not, gets
    ''' "ok" back.
    ''' </summary>
    Public Function SendPropMessage(ByRef theMessage As String, ByRef theData As String) As String Implements ElnetoInterfaceEngine.IModulePropAPI.SendPropMessage
        If theMessage = "ResetHelpText" Then
            m_lastHotHelp = ""
        End If
        Return "ok"
    End Function

    ''' <summary>
    ''' Clears the error text and the host's help pane by passing an empty name to HandleMouseMove.
    ''' </summary>
    Private Sub RefreshErrorState()
        m_errorState = ""

        HandleMouseMove("")
    End Sub

    ''' <summary>
    ''' Sends help to the host only when the control differs from the last one, since MouseMove
    ''' fires many times over the same control. An empty name clears the cache and sends no help
    ''' text with the error state. Nothing is sent before SetHost has run.
    ''' </summary>
    Private Sub HandleMouseMove(ByRef theControlName As String)
        On Error GoTo EH
        Dim theHelp As String = Nothing

        If Not (m_host Is Nothing) Then
            If theControlName = "" Then
                m_lastHotHelp = ""
                Call m_host.SetHotHelp(theHelp, m_errorState)
            ElseIf m_lastHotHelp <> theControlName Then
                m_lastHotHelp = theControlName
                theHelp = YSUtil_GetHelpForControl(m_helpTexts, theControlName)
                Call m_host.SetHotHelp(theHelp, m_errorState)
            End If
        End If
        Exit Sub
EH:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxResult.Ok, "QuickTextHotkeysPro.HandleMouseMove")
    End Sub

    ''' <summary>
    ''' Sets captions from m_langStrings by numeric key, so it must run after the strings are
    ''' loaded. The text it puts in txtHotKey is replaced later by LoadValues.
    ''' </summary>
    Private Sub SetControlsWithLocalStrings()
        chkEnableHotkey.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(14))

        txtHotKey.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(16))

        cmdChooseHotkeys.Text = YSUtil_GetHelpForControl(m_langStrings, CStr(18))

        m_txtTextToInsert = YSUtil_GetHelpForControl(m_langStrings, CStr(29))
    End Sub

    ''' <summary>
    ''' Builds a new control-name to help-text map on each call. Dictionary.Add throws on a repeated
    ''' key, so each control name may appear only once.
    ''' </summary>
    Private Sub LoadHelpText()
        m_helpTexts = New Dictionary(Of String, String)
        m_helpTexts.Add(frmInvokingTheEditor.Name, YSUtil_GetHelpForControl(m_langStrings, CStr(11)))
        m_helpTexts.Add(chkEnableHotkey.Name, YSUtil_GetHelpForControl(m_langStrings, CStr(13)))
        m_helpTexts.Add(cmdChooseHotkeys.Name, YSUtil_GetHelpForControl(m_langStrings, CStr(17)))
        m_helpTexts.Add("", frameBackupAndRestore.Name)
    End Sub

    Private Sub frmInvokingTheEditor_MouseMove1(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles frmInvokingTheEditor.MouseMove
        HandleMouseMove(frmInvokingTheEditor.Name)
    End Sub

    Private Sub frameBackupAndRestore_Mousemove(ByVal eventSender As System.Object, ByVal e As System.EventArgs)
        HandleMouseMove(frameBackupAndRestore.Name)
    End Sub

    Private Sub txtHotkey_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles txtHotKey.MouseMove
        HandleMouseMove(txtHotKey.Name)
    End Sub
#End Region

    ''' <summary>
    ''' Turns a key code and a modifier sum into a KeyStroke by taking off the largest bit first.
    ''' Example: mods 6 is at least 4, so Shift is set and 2 remains; 2 sets Ctrl and leaves 0, so
    ''' Alt stays off. Values 0 to 7 map one-to-one onto the three flags.
    ''' </summary>
    Private Function ConvertToHotkey(ByVal hotkeyValue As Integer, ByVal hotkeyMods As Integer) As KeyStroke
        Dim key As KeyStroke
        key = New KeyStroke
        key.KeyCode = hotkeyValue

        If hotkeyMods >= MOD_SHIFT Then
            key.Shift = True
            hotkeyMods = hotkeyMods - MOD_SHIFT
        End If
        If hotkeyMods >= MOD_CONTROL Then
            key.Ctrl = True
            hotkeyMods = hotkeyMods - MOD_CONTROL
        End If
        If hotkeyMods >= MOD_ALT Then
            key.Alt = True
            hotkeyMods = hotkeyMods - MOD_ALT
        End If

        ConvertToHotkey = key
    End Function

#Region "Symmetry between backup and restore"

#Region "Restore"

    ''' <summary>
    ''' Lets the user pick a backup file and writes its settings to storage through
    ''' ReadSettingsFromXML. It then copies a BackupQuickTextHotkeysProNameList.xml found in the
    ''' same folder over the name-list file in the roaming data folder. The copy happens whenever a
    ''' file was chosen, even if reading the settings failed.
    ''' </summary>
    Private Sub cmdRestore_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRestore.Click
        On Error GoTo EH
        Dim tmpXML As String
        Dim readStatus As Boolean = False
        Dim strSourceFileName As String = FetchSettingsFromNetworkLocation()
        Dim myFolder As String
        Dim strInputFilePath As String

        ' An empty name means the dialog was cancelled or failed. Then nothing is read and no name
        ' list is copied, though the roaming folder is still created if it is absent.
        If strSourceFileName <> "" Then
            WriteToLog("FetchSettingsFromNetworkLocation", "Fetching file from " & strSourceFileName)
            Dim myFile As StreamReader
            ' Reads the whole file as text; StreamReader takes the encoding from a byte order mark
            ' and otherwise reads UTF-8.
            myFile = New StreamReader(strSourceFileName)
            tmpXML = myFile.ReadToEnd()
            myFile.Close()

            readStatus = ReadSettingsFromXML(tmpXML)

            WriteToLog("FetchSettingsFromNetworkLocation", "Read settings successfully: " & readStatus)
            ' After a good read the user sees two messages: this one and the one shown inside
            ' ReadSettingsFromXML.
            If readStatus Then MsgBox("Successfully restored settings.  Outlook must now be restarted.", MsgBoxStyle.OkOnly, "Quick Text Hotkeys Pro")
        End If

        myFolder = YSUtil_GetAppDataFolder(False)    'get the users roaming data folder
        If (Not My.Computer.FileSystem.DirectoryExists(myFolder)) Then
            YSUtil_MakeFullPath(myFolder)
        End If

        ' The folder text is joined straight to the file name, so it must end with a separator.
        ' BindingNavigatorSaveItem_Click and cmdBackup_Click build the same path the same way.
        myFolder = myFolder & "QuickTextHotkeysProNameList.xml"

        If strSourceFileName <> "" Then
            strInputFilePath = Path.GetDirectoryName(strSourceFileName) + "\BackupQuickTextHotkeysProNameList.xml"

            If File.Exists(strInputFilePath) Then
                ' Overwrites the current name-list file; the names table already in memory is not
                ' reloaded here.
                File.Copy(strInputFilePath, myFolder, True)
            End If
        End If

        Exit Sub
EH:
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxResult.Ok, "QuickTextHotkeysPro.cmdRestore_Click")
    End Sub

    ''' <summary>
    ''' Parses the backup text and writes each value back with SaveSetting, using the same value
    ''' names as Apply and cmdBackup_Click. Returns True after all hotkeys are written. On any error
    ''' it shows the progress marker and the raw XML and returns False; values written before the
    ''' error stay in storage.
    ''' </summary>
    Private Function ReadSettingsFromXML(ByRef theXMLString As String) As Boolean
        On Error GoTo EH
        Dim returnVal As Boolean = False
        Dim xmlDoc As Xml.XmlDocument
        Dim xmlNode As Xml.XmlNode
        Dim xmlNodeList As Xml.XmlNodeList
        Dim hotkeyNodes As Xml.XmlNodeList
        Dim nodeCount As Integer
        Dim i As Integer
        Dim childNode As Xml.XmlNode
        Dim hotkeyCount As Integer

        Dim keystroke As String
        Dim title As String
        Dim numFields As Integer
        Dim value As String

        Dim FileVersion As Boolean
        Dim VersionField As String
        ' Progress marker that the error handler reports, showing which step failed.
        Dim lineNumber As Integer = 2

        xmlDoc = New Xml.XmlDocument()
        ' With no resolver, the parser fetches nothing the document points to outside itself, such
        ' as an external DTD.
        xmlDoc.XmlResolver = Nothing

        xmlDoc.LoadXml(theXMLString)

        VersionField = ""
        FileVersion = False
        ' FileVersion is optional and only logged; its value does not change how the rest of the
        ' file is read.
        xmlNodeList = xmlDoc.GetElementsByTagName("FileVersion")
        If xmlNodeList.Count > 0 Then
            FileVersion = True
            VersionField = xmlNodeList.Item(0).InnerText
            WriteToLog("ReadSettingsFromXML", "FileVersion: " & VersionField)
        End If
        lineNumber = 10
        ' GetElementsByTagName searches the whole document at any depth, and Item(0) takes the
        ' first match. When there is no match, Item(0) is Nothing and reading InnerText raises an
        ' error, which ends the restore in the handler.
        xmlNodeList = xmlDoc.GetElementsByTagName(m_prefEnableEditHotkey)
        hotkeyCount = CInt(xmlNodeList.Item(0).InnerText)
        Call SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefEnableEditHotkey, CStr(hotkeyCount))
        xmlNodeList = Nothing

        lineNumber = 16
        xmlNodeList = xmlDoc.GetElementsByTagName(m_prefEditHotkeyKeystroke)
        keystroke = xmlNodeList.Item(0).InnerText
        Call SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefEditHotkeyKeystroke, keystroke)
        xmlNodeList = Nothing

        lineNumber = 18
        ' This element name also appears inside each hotkey, so the first DateFormat element in
        ' document order is the one found, wherever it sits. The same holds for TimeFormat below.
        xmlNodeList = xmlDoc.GetElementsByTagName(m_prefDateFormat)
        value = xmlNodeList.Item(0).InnerText
        Call SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefDateFormat, value)
        xmlNodeList = Nothing

        lineNumber = 20
        xmlNodeList = xmlDoc.GetElementsByTagName(m_prefTimeFormat)
        value = xmlNodeList.Item(0).InnerText
        Call SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefTimeFormat, value)
        xmlNodeList = Nothing

        lineNumber = 22
        xmlNodeList = xmlDoc.GetElementsByTagName(m_prefHotkeyCount)
        ' The stored count comes from this element, not from the number of hotkey nodes that
        ' follow.
        hotkeyCount = CInt(xmlNodeList.Item(0).InnerText)
        Call SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefHotkeyCount, CStr(hotkeyCount))
        xmlNodeList = Nothing

        lineNumber = 28
        ' The loop index i numbers the stored keys, not the HotkeyN element name: the first child
        ' of Hotkeys is stored as index 1, whatever it is called.
        xmlNodeList = xmlDoc.GetElementsByTagName("Hotkeys")
        xmlNode = xmlNodeList.Item(0)
        hotkeyNodes = xmlNode.ChildNodes
        xmlNode = Nothing
        xmlNodeList = Nothing
        nodeCount = hotkeyNodes.Count
        For i = 1 To nodeCount
            xmlNode = hotkeyNodes.Item(i - 1)
            WriteToLog("ReadSettingsFromXML", "Node.nodename: " & xmlNode.Name)

            ' XmlDocument drops whitespace-only text by default (PreserveWhitespace is False). So
            ' the line breaks that cmdBackup_Click writes between elements do not shift the child
            ' positions.
            If Not xmlNode.ChildNodes Is Nothing Then
                WriteToLog("ReadSettingsFromXML", "Node.childNodes.length: " & xmlNode.ChildNodes.Count)

                lineNumber = 30
                ' Children are read by position, not by name. Positions 0 to 13 must match the
                ' order cmdBackup writes them: HotkeyKeystroke, Title, TextToInsert, RTFToInsert,
                ' AdoptFont, PlacementWanted, ToolbarButtonWanted, SendEmailWanted,
                ' PromptBeforeSend, DateFormat, TimeFormat, DateMonthMod, DateDayMod, DateYearMod.
                ' The setting key is the element name plus i, for example "Title3". A hotkey with
                ' fewer children fails at its first missing index.
                childNode = xmlNode.ChildNodes(0)
                WriteToLog("ReadSettingsFromXML", childNode.Name & i & ": " & childNode.InnerText)
                ' Stored under the child's own element name plus i, for example HotkeyKeystroke2
                ' for the second node.
                keystroke = childNode.InnerText
                Call SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", childNode.Name & i, keystroke)
                childNode = Nothing

                lineNumber = 36
                childNode = xmlNode.ChildNodes(1)
                WriteToLog("ReadSettingsFromXML", childNode.Name & i & ": " & childNode.InnerText)
                ' In the title the literal &CrLf; marker is deleted; in the fields after it the
                ' marker becomes a line break. For example, A&CrLf;B is stored as AB for a title,
                ' and as A, line break, B for text.
                title = childNode.InnerText.Replace("&CrLf;", "")
                Call SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", childNode.Name & i, title)
                childNode = Nothing

                lineNumber = 38
                childNode = xmlNode.ChildNodes(2)
                WriteToLog("ReadSettingsFromXML", childNode.Name & i & ": " & childNode.InnerText)
                value = childNode.InnerText.Replace("&CrLf;", vbCrLf)
                Call SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", childNode.Name & i, value)
                childNode = Nothing

                lineNumber = 40
                childNode = xmlNode.ChildNodes(3)
                WriteToLog("ReadSettingsFromXML", childNode.Name & i & ": " & childNode.InnerText)
                value = childNode.InnerText.Replace("&CrLf;", vbCrLf)
                Call SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", childNode.Name & i, value)
                childNode = Nothing

                lineNumber = 42
                childNode = xmlNode.ChildNodes(4)
                ' The child's type name is logged too, before its value.
                WriteToLog("ReadSettingsFromXML", "Typename(childNode): " & TypeName(childNode))
                WriteToLog("ReadSettingsFromXML", childNode.Name & i & ": " & childNode.InnerText)
                value = childNode.InnerText.Replace("&CrLf;", vbCrLf)
                Call SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", childNode.Name & i, value)
                childNode = Nothing

                lineNumber = 44
                childNode = xmlNode.ChildNodes(5)
                WriteToLog("ReadSettingsFromXML", childNode.Name & i & ": " & childNode.InnerText)
                value = childNode.InnerText.Replace("&CrLf;", vbCrLf)
                Call SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", childNode.Name & i, value)
                childNode = Nothing

                lineNumber = 45
                childNode = xmlNode.ChildNodes(6)
                WriteToLog("ReadSettingsFromXML", childNode.Name & i & ": " & childNode.InnerText)
                value = childNode.InnerText.Replace("&CrLf;", vbCrLf)
                Call SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", childNode.Name & i, value)
                childNode = Nothing

                childNode = xmlNode.ChildNodes(7)
                WriteToLog("ReadSettingsFromXML", childNode.Name & i & ": " & childNode.InnerText)
                value = childNode.InnerText.Replace("&CrLf;", vbCrLf)
                Call SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", childNode.Name & i, value)
                childNode = Nothing

                childNode = xmlNode.ChildNodes(8)
                WriteToLog("ReadSettingsFromXML", childNode.Name & i & ": " & childNode.InnerText)
                value = childNode.InnerText.Replace("&CrLf;", vbCrLf)
                Call SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", childNode.Name & i, value)
                childNode = Nothing

                childNode = xmlNode.ChildNodes(9)
                WriteToLog("ReadSettingsFromXML", childNode.Name & i & ": " & childNode.InnerText)
                value = childNode.InnerText.Replace("&CrLf;", vbCrLf)
                Call SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", childNode.Name & i, value)
                childNode = Nothing

                childNode = xmlNode.ChildNodes(10)
                WriteToLog("ReadSettingsFromXML", childNode.Name & i & ": " & childNode.InnerText)
                value = childNode.InnerText.Replace("&CrLf;", vbCrLf)
                Call SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", childNode.Name & i, value)
                childNode = Nothing

                childNode = xmlNode.ChildNodes(11)
                WriteToLog("ReadSettingsFromXML", childNode.Name & i & ": " & childNode.InnerText)
                value = childNode.InnerText.Replace("&CrLf;", vbCrLf)
                Call SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", childNode.Name & i, value)
                childNode = Nothing

                childNode = xmlNode.ChildNodes(12)
                WriteToLog("ReadSettingsFromXML", childNode.Name & i & ": " & childNode.InnerText)
                value = childNode.InnerText.Replace("&CrLf;", vbCrLf)
                Call SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", childNode.Name & i, value)
                childNode = Nothing

                childNode = xmlNode.ChildNodes(13)
                WriteToLog("ReadSettingsFromXML", childNode.Name & i & ": " & childNode.InnerText)
                value = childNode.InnerText.Replace("&CrLf;", vbCrLf)
                Call SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", childNode.Name & i, value)
                childNode = Nothing

            End If
            xmlNode = Nothing
        Next

        ' Reached only after every hotkey node was read; the caller shows a second message when
        ' this returns True.
        MsgBox("Successfully imported settings.  You must restart Outlook in order to enact these changes.", MsgBoxStyle.OkOnly, "Quick Text Hotkeys Pro")

        Return True
EH:
        YSUtil_MsgBox("Error occurred at line " & lineNumber & ".  Reason: " & Err.Description, MsgBoxResult.Ok, "QuickTextHotkeysPro.ReadSettingsFromXML")
        YSUtil_MsgBox("XML Contents:" & theXMLString, MsgBoxResult.Ok, "QuickTextHotkeysPro.ReadSettingsFromXML")
        Return returnVal
    End Function


    ''' <summary>
    ''' Shows an open-file dialog for one existing .xml file, starting in the folder SaveAs used
    ''' last and proposing the default backup name. Returns the chosen path, or an empty string on
    ''' cancel or error.
    ''' </summary>
    Private Function FetchSettingsFromNetworkLocation() As String
        On Error GoTo EH
        Dim returnVal As String = ""
        Dim dlgResult As DialogResult
        Dim oldPath As String

        oldPath = GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "SaveAsMRUPath", "")

        OpenFileDialog1.Multiselect = False
        OpenFileDialog1.InitialDirectory = oldPath
        OpenFileDialog1.FileName = "BackupQuickTextHotkeysPro.xml"
        OpenFileDialog1.DefaultExt = "xml"
        OpenFileDialog1.Title = "Choose the Quick Text Hotkeys Pro backup file"
        OpenFileDialog1.Filter = "XML Files (*.xml)|*.xml"
        OpenFileDialog1.CheckFileExists = True

        dlgResult = OpenFileDialog1.ShowDialog()
        If dlgResult = DialogResult.OK Then
            Return OpenFileDialog1.FileName
        Else
            Return returnVal
        End If
EH:
        returnVal = ""
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxResult.Ok, "QuickTextHotkeysPro.FetchSettingsFromNetworkLocation")
        Return returnVal
    End Function

#End Region

#Region "Backup"

    ''' <summary>
    ''' Builds the backup XML in m_xmlContent in the order ReadSettingsFromXML reads by position,
    ''' and asks for a target file through SaveAs. It writes the file, then copies the current
    ''' name-list file next to it as BackupQuickTextHotkeysProNameList.xml. Cancelling the dialog
    ''' ends it with nothing written.
    ''' </summary>
    Private Sub cmdBackup_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBackup.Click
        Dim hotkeyCount As Integer
        Dim i As Integer
        Dim keystroke As String
        Dim saveResult As Boolean
        Dim savePath As String
        Dim currentPath As String

        m_xmlContent = "<?xml version=""1.0""?>" & vbCrLf
        m_xmlContent = m_xmlContent & "<QuickTextHotkeysProSettings>" & vbCrLf

        ' A fixed FileVersion goes first; restore only logs it.
        Call WriteToBackupFile("FileVersion", "7.1")

        Call WriteToBackupFile(m_prefEnableEditHotkey, GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefEnableEditHotkey, "0"))

        Call WriteToBackupFile(m_prefEditHotkeyKeystroke, GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefEditHotkeyKeystroke, "F5"))

        'Need to generate a "Hotkey" node and put all the information for each hotkey in between
        hotkeyCount = CInt(GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefHotkeyCount, "0"))
        ' The count is written as stored, even if the loop below stops early.
        Call WriteToBackupFile(m_prefHotkeyCount, Trim(CStr(hotkeyCount)))

        m_xmlContent = m_xmlContent & "<Hotkeys>" & vbCrLf
        ' Stops at the first index with no stored keystroke, which reads as "0". For example, a
        ' count of 3 with nothing under HotkeyKeystroke2 writes only Hotkey1, while HotkeyCount
        ' still says 3.
        For i = 1 To hotkeyCount
            keystroke = GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefHotkeyKeystroke & CStr(i), "0")
            If keystroke = "0" Then
                Exit For
            End If

            ' Each hotkey gets its own element named with its index, such as Hotkey2, though
            ' restore numbers hotkeys by position instead.
            m_xmlContent = m_xmlContent & "<Hotkey" & i & ">" & vbCrLf

            Call WriteToBackupFile(m_prefHotkeyKeystroke, keystroke)

            ' Free-text fields are wrapped in CDATA so their characters are kept as written; flag
            ' and code fields are written as plain element text. The defaults here apply when a
            ' value was never stored.
            Call WriteToBackupFile(m_prefTitle, GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "Title" & CStr(i), "Put Short Descriptive Title Here"), True)

            Call WriteToBackupFile(m_prefTextToInsert, GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefTextToInsert & CStr(i), "Place text to insert here"), True)

            Call WriteToBackupFile(m_prefRTFToInsert, GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefRTFToInsert & CStr(i), ""), True)

            Call WriteToBackupFile("AdoptFont", GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "AdoptFont" & CStr(i), ""))

            Call WriteToBackupFile(m_prefPlacementWanted, GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefPlacementWanted & CStr(i), "Current Position"))

            Call WriteToBackupFile("ToolbarButtonWanted", GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "ToolbarButtonWanted" & CStr(i), ""))

            Call WriteToBackupFile("SendEmailWanted", GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "SendEmailWanted" & CStr(i), ""))

            Call WriteToBackupFile("PromptBeforeSend", GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "PromptBeforeSend" & CStr(i), ""))

            Call WriteToBackupFile(m_prefDateFormat, GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefDateFormat & CStr(i), "MM/dd/yyyy"), True)

            Call WriteToBackupFile(m_prefTimeFormat, GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", m_prefTimeFormat & CStr(i), "h:mm tt"), True)

            ' These three are the last children, at positions 11 to 13. A new field must be added
            ' after them here and read at the matching position in ReadSettingsFromXML.
            Call WriteToBackupFile("DateMonthMod", GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "DateMonthMod" & CStr(i), "0"))
            Call WriteToBackupFile("DateDayMod", GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "DateDayMod" & CStr(i), "0"))
            Call WriteToBackupFile("DateYearMod", GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "DateYearMod" & CStr(i), "0"))

            m_xmlContent = m_xmlContent & "</Hotkey" & i & ">" & vbCrLf
        Next

        m_xmlContent = m_xmlContent & "</Hotkeys>" & vbCrLf
        m_xmlContent = m_xmlContent & "</QuickTextHotkeysProSettings>" & vbCrLf

        ' The proposed file sits in the roaming data folder, but SaveAs may start the dialog in
        ' the folder used last instead.
        savePath = SaveAs(YSUtil_GetAppDataFolder(False) & "BackupQuickTextHotkeysPro.xml")
        If savePath = "" Then
            Exit Sub
        End If
        ' The name list below is copied even if this write fails.
        saveResult = WriteToXMLFile(savePath, m_xmlContent)

        currentPath = YSUtil_GetAppDataFolder(False) & "QuickTextHotkeysProNameList.xml"

        ' The name-list copy goes into the same folder as the chosen backup, which is where
        ' cmdRestore_Click looks for it.
        savePath = Path.GetDirectoryName(savePath) + "\BackupQuickTextHotkeysProNameList.xml"

        If File.Exists(currentPath) Then
            File.Copy(currentPath, savePath, True)
        End If

    End Sub

    'False - no error
    'True - error
    Private Function WriteToBackupFile(ByRef TagName As String, ByRef value As String, Optional ByRef asCdata As Boolean = False) As Boolean
        ' Appends the element and a line break to m_xmlContent, with the value inside a CDATA
        ' section when asCdata is set. The returned value is always True.
        Dim returnVal As Boolean = True
        If asCdata = True Then
            m_xmlContent = m_xmlContent & "<" & TagName & "><![CDATA[" & value & "]]></" & TagName & ">" & vbCrLf
        Else
            m_xmlContent = m_xmlContent & "<" & TagName & ">" & value & "</" & TagName & ">" & vbCrLf
        End If
        Return returnVal
    End Function


    'False - no error
    'True - error
    Private Function WriteToXMLFile(ByRef fullPathName As String, ByRef xmlContent As String) As Boolean
        ' Opens the file for overwrite (append False), writes the whole string, closes the file
        ' and returns True. On failure it shows a warning, closes the writer with errors ignored
        ' and returns False.
        On Error GoTo EH
        Dim returnVal As Boolean = False
        Dim myTextWriter As StreamWriter

        myTextWriter = My.Computer.FileSystem.OpenTextFileWriter(fullPathName, False)
        myTextWriter.Write(xmlContent)
        myTextWriter.Flush()
        myTextWriter.Close()
        Return True
EH:
        YSUtil_MsgBox("Warning: Could not write to file '" & fullPathName & "'.  Reason: " & Err.Description, MsgBoxResult.Ok, "QuickTextHotkeysPro.WriteToXMLFile")
        Err.Clear()
        ' The writer is closed here too; closing can fail again on the same error, which is ignored.
        On Error GoTo -1
        On Error Resume Next
        myTextWriter.Close()
        Return returnVal
    End Function

    ''' <summary>
    ''' Shows a save dialog proposing the file name from savePath. It starts in the last used
    ''' folder, or in the folder of savePath when none is stored. On Ok it stores the chosen folder
    ''' as SaveAsMRUPath, which FetchSettingsFromNetworkLocation also reads, and returns the full
    ''' path; otherwise it returns an empty string.
    ''' </summary>
    Public Function SaveAs(ByRef savePath As String) As String
        On Error GoTo EH
        Dim returnVal As String = ""
        Dim dlgResult As DialogResult
        Dim justPath As String
        Dim justFileName As String
        Dim oldPath As String

        oldPath = GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "SaveAsMRUPath", "")

        justPath = Path.GetDirectoryName(savePath)
        justFileName = Path.GetFileName(savePath)

        ' AddExtension together with DefaultExt adds .xml when the typed name has no extension.
        SaveFileDialog1.AddExtension = True
        SaveFileDialog1.CheckPathExists = True
        SaveFileDialog1.DefaultExt = "xml"
        SaveFileDialog1.FileName = justFileName
        SaveFileDialog1.Filter = "All Files (*.xml)|*.xml"
        SaveFileDialog1.Title = "Choose where to save the backup file"
        If oldPath = "" Then
            SaveFileDialog1.InitialDirectory = justPath
        Else
            SaveFileDialog1.InitialDirectory = oldPath
        End If

        dlgResult = SaveFileDialog1.ShowDialog()
        If dlgResult = DialogResult.OK Then
            returnVal = SaveFileDialog1.FileName
            oldPath = Path.GetDirectoryName(SaveFileDialog1.FileName)
            Call SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "SaveAsMRUPath", oldPath)
        End If
        Return returnVal
EH:
        returnVal = ""
        YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxResult.Ok, "QuickTextHotkeysPro.SaveAs")
        Return returnVal
    End Function

#End Region

#End Region

    ''' <summary>
    ''' Creates a new CLog for every message and passes it the module name, the caller name and the
    ''' text; forceIt is passed through unchanged.
    ''' </summary>
    Private Sub WriteToLog(ByRef functionName As String, ByRef msg As String, Optional ByRef forceIt As Boolean = False)
        Dim log As CLog = New CLog

        Call log.SaveMessage("QuickTextHotkeysPro", functionName, msg, forceIt)

        log = Nothing

    End Sub

#Region "Name List"

    ''' <summary>
    ''' Sets the look and editing behaviour of the names grid. EditMode EditProgrammatically means
    ''' cells open for editing only when code calls BeginEdit, which DataGridNames_CellClick does.
    ''' Later assignments win, so AutoSizeColumnsMode ends as Fill.
    ''' </summary>
    Private Sub DataGridViewSettings(ByVal dataGridView As DataGridView)
        Try
            dataGridView.EnableHeadersVisualStyles = False
            dataGridView.ColumnHeadersDefaultCellStyle.ForeColor = Color.Black
            dataGridView.ColumnHeadersDefaultCellStyle.BackColor = ColorTranslator.FromHtml("#F3C770")
            'Set selected cells background color
            dataGridView.DefaultCellStyle.SelectionBackColor = ColorTranslator.FromHtml("#28375D")
            'Set selected cells fornt color
            dataGridView.DefaultCellStyle.SelectionForeColor = Color.White
            'Set alternating Rows background color
            dataGridView.AlternatingRowsDefaultCellStyle.BackColor = ColorTranslator.FromHtml("#EAF1FA")

            ' Make grid autosize so it does not truncate text
            dataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells

            'Enable double buffering to prevent data grid view flickering
            Try
                ' DoubleBuffered is a protected property of the control, so it is set through
                ' reflection. If that fails, the grid still works, just without double buffering.
                dataGridView.GetType().InvokeMember("DoubleBuffered", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.SetProperty, Nothing, dataGridView, New Object() {True})
            Catch ex As Exception

            End Try

            'Set border style as none
            dataGridView.BorderStyle = BorderStyle.None
            dataGridView.CellBorderStyle = DataGridViewCellBorderStyle.SingleVertical
            dataGridView.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single
            dataGridView.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            dataGridView.EditMode = DataGridViewEditMode.EditProgrammatically
            dataGridView.EnableHeadersVisualStyles = False
            dataGridView.ReadOnly = False
            dataGridView.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            dataGridView.ShowCellToolTips = True
            dataGridView.AllowUserToResizeColumns = True
            dataGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill


        Catch ex As Exception
            YSUtil_MsgBox("Error occurred.  Reason: " & ex.Message, MsgBoxResult.Ok, "QuickTextHotkeysPro.DataGridViewSettings")
        End Try
    End Sub

    ''' <summary>
    ''' Binds the grid to the shared names table through BindingSource1. Both data sources are
    ''' cleared first so the grid rebuilds from the table. Afterwards no cell is in edit and nothing
    ''' is selected.
    ''' </summary>
    Private Sub LoadNamesData()
        Try
            Me.DataGridNames.DataSource = Nothing
            Me.BindingSource1.DataSource = Nothing
            Me.BindingSource1.DataSource = GlobalShared.m_NamesTable
            Me.DataGridNames.DataSource = Me.BindingSource1
            Me.DataGridNames.CancelEdit()
            Me.DataGridNames.ClearSelection()

            ' This does not help - just makes it squirrly
            Me.DataGridNames.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
            Me.DataGridNames.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCells

        Catch ex As Exception
            YSUtil_MsgBox("Error occurred.  Reason: " & ex.Message, MsgBoxResult.Ok, "QuickTextHotkeysPro.LoadNamesData")
        End Try
    End Sub

    ''' <summary>
    ''' Commits the cell being edited so its text reaches the table, then writes the whole table to
    ''' the name-list file in the roaming data folder. That is the file backup copies out and
    ''' restore replaces. The folder is created first if it is missing.
    ''' </summary>
    Private Sub BindingNavigatorSaveItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BindingNavigatorSaveItem.Click
        Try
            Me.DataGridNames.EndEdit()

            'For efficiency we should be saving to disk only if the data has changed
            'But ... this may become vady vady tricky when we include tools like import name from Outlook

            Dim myNameListFile As String
            myNameListFile = YSUtil_GetAppDataFolder(False)    'get the users roaming data folder
            If (Not My.Computer.FileSystem.DirectoryExists(myNameListFile)) Then
                YSUtil_MakeFullPath(myNameListFile)
            End If

            myNameListFile = myNameListFile & "QuickTextHotkeysProNameList.xml"
            GlobalShared.SaveXMLNames(myNameListFile, GlobalShared.m_NamesTable)
        Catch ex As Exception
            YSUtil_MsgBox("Error occurred.  Reason: " & ex.Message, MsgBoxResult.Ok, "QuickTextHotkeysPro.BindingNavigatorSaveItem_Click")
        End Try
    End Sub

    ''' <summary>
    ''' Adds names from the Contacts address list, the global address list and the personal address
    ''' book, then the current user. Any email already in the shared table is skipped, and the grid
    ''' is rebound to show the new rows. Any error ends the import with a message, and rows added
    ''' before it stay.
    ''' </summary>
    Private Sub BindingNavigatorImportEmailContacts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BindingNavigatorImportEmailContacts.Click
        Try
            Me.DataGridNames.EndEdit()

            Dim outlookApplication As Outlook.Application = GlobalShared.m_host.OutlookApplication
            ' The Outlook MAPI session object is handed to the RDO session, so both work with the
            ' same MAPI session.
            Dim oOlNs As Outlook.NameSpace = outlookApplication.GetNamespace("MAPI")
            Dim rdoSession As Redemption.RDOSession = CreateObject("SSOutlook.SSRDOSession")
            rdoSession.MAPIOBJECT = oOlNs.MAPIOBJECT
            oOlNs = Nothing
            outlookApplication = Nothing

            'Get info from Outlook Contacts
            Dim rdoContacts As Redemption.RDOAddressList = rdoSession.AddressBook.AddressLists().Item("Contacts")
            Dim iCntr As Integer
            Dim ctcCount As Integer = rdoContacts.AddressEntries.Count
            iCntr = 1
            Do While iCntr <= ctcCount
                Dim currentContact As Redemption.RDOAddressEntry = rdoContacts.AddressEntries.Item(iCntr)
                Dim theAddress As GlobalShared.NamesStut
                Dim ctcKey As String
                Dim ctcName As String
                Dim foundRows() As DataRow
                Dim dataNameRow As DataRow

                If (Not currentContact Is Nothing) Then

                    theAddress = New GlobalShared.NamesStut

                    Try
                        ' The SMTP address is the key; when reading it raises an error, the
                        ' display name is used instead.
                        ctcKey = currentContact.SMTPAddress
                    Catch ex As Exception
                        ' ignore these ... never even saw any
                        ctcKey = currentContact.Name
                    End Try

                    theAddress.FirstName = currentContact.FirstName
                    theAddress.LastName = currentContact.LastName
                    theAddress.Email = ctcKey
                    theAddress.EmailWorkingCopy = ctcKey

                    ' The key for the duplicate check is read back from the structure after
                    ' ScanForNames, not taken from the address read above.
                    Call GlobalShared.ScanForNames(theAddress)

                    ctcName = theAddress.FirstName & " " & theAddress.LastName

                    ' Check if name already in grid - may not be so reply all will do
                    ctcKey = theAddress.Email
                    ' Single quotes are doubled for the DataTable.Select filter; for example,
                    ' O'Neil becomes 'O''Neil' in the expression.
                    foundRows = GlobalShared.m_NamesTable.Select("Email ='" & ctcKey.Replace("'", "''") & "'")
                    If foundRows.Length = 0 Then
                        dataNameRow = GlobalShared.m_NamesTable.NewRow()
                        ' CheckForQuote strips surrounding single quotes before Trim. With no
                        ' first or last name, ctcName is a single space and ends up empty.
                        dataNameRow("Name") = CheckForQuote(ctcName).Trim
                        dataNameRow("Email") = ctcKey.Trim
                        ' Or here is a bitwise Or on the two lengths, true when either is nonzero.
                        ' For example, lengths 0 and 12 give 12, so the row is added; 0 and 0 give
                        ' 0, so the row is dropped.
                        If (dataNameRow("Name").ToString.Length Or dataNameRow("Email").ToString.Length) Then
                            GlobalShared.m_NamesTable.Rows.Add(dataNameRow)
                        End If
                    End If 'DataRow

                    foundRows = Nothing
                End If 'DataRow

                iCntr = iCntr + 1
            Loop

            'Get info from Exchange Address Book
            Dim curCount As Integer = rdoSession.AddressBook.GAL.AddressEntries.Count
            iCntr = 1
            Do While iCntr <= curCount
                Dim currentContact As Redemption.RDOAddressEntry = rdoSession.AddressBook.GAL.AddressEntries.Item(iCntr)
                Dim theAddress As GlobalShared.NamesStut
                Dim ctcKey As String
                Dim ctcName As String
                Dim foundRows() As DataRow
                Dim dataNameRow As DataRow

                If (Not currentContact Is Nothing) Then

                    theAddress = New GlobalShared.NamesStut

                    ' In this list a missing SMTP address comes back as Nothing rather than
                    ' raising, so the display name is used instead. An entry with neither is
                    ' skipped by the check below.
                    ctcKey = currentContact.SMTPAddress
                    If (ctcKey Is Nothing) Then
                        ctcKey = currentContact.Name
                    End If

                    theAddress.FirstName = currentContact.FirstName
                    theAddress.LastName = currentContact.LastName
                    theAddress.Email = ctcKey
                    theAddress.EmailWorkingCopy = ctcKey

                    Call GlobalShared.ScanForNames(theAddress)

                    ctcName = theAddress.FirstName & " " & theAddress.LastName

                    ' Check if name already in grid - may not be so reply all will do
                    If (Not ctcKey Is Nothing) Then
                        foundRows = GlobalShared.m_NamesTable.Select("Email ='" & ctcKey.Replace("'", "''") & "'")
                        If foundRows.Length = 0 Then
                            dataNameRow = GlobalShared.m_NamesTable.NewRow()
                            dataNameRow("Name") = CheckForQuote(ctcName).Trim
                            dataNameRow("Email") = ctcKey.Trim
                            If (dataNameRow("Name").ToString.Length Or dataNameRow("Email").ToString.Length) Then
                                GlobalShared.m_NamesTable.Rows.Add(dataNameRow)
                            End If
                        End If 'DataRow
                        foundRows = Nothing
                    End If
                End If 'DataRow

                iCntr = iCntr + 1
            Loop

            'Get info from Exchange Personal Address Book
            Dim pabCount As Integer = rdoSession.AddressBook.PAB.AddressEntries.Count
            iCntr = 1
            Do While iCntr <= pabCount
                Dim currentContact As Redemption.RDOAddressEntry = rdoSession.AddressBook.PAB.AddressEntries.Item(iCntr)
                Dim theAddress As GlobalShared.NamesStut
                Dim ctcKey As String
                Dim ctcName As String
                Dim foundRows() As DataRow
                Dim dataNameRow As DataRow

                If (Not currentContact Is Nothing) Then

                    theAddress = New GlobalShared.NamesStut

                    ctcKey = currentContact.SMTPAddress
                    If (ctcKey Is Nothing) Then
                        ctcKey = currentContact.Name
                    End If

                    theAddress.FirstName = currentContact.FirstName
                    theAddress.LastName = currentContact.LastName
                    theAddress.Email = ctcKey
                    theAddress.EmailWorkingCopy = ctcKey

                    Call GlobalShared.ScanForNames(theAddress)

                    ctcName = theAddress.FirstName & " " & theAddress.LastName

                    ' Check if name already in grid - may not be so reply all will do
                    If (Not ctcKey Is Nothing) Then
                        foundRows = GlobalShared.m_NamesTable.Select("Email ='" & ctcKey.Replace("'", "''") & "'")
                        If foundRows.Length = 0 Then
                            dataNameRow = GlobalShared.m_NamesTable.NewRow()
                            dataNameRow("Name") = CheckForQuote(ctcName).Trim
                            dataNameRow("Email") = ctcKey.Trim
                            If (dataNameRow("Name").ToString.Length Or dataNameRow("Email").ToString.Length) Then
                                GlobalShared.m_NamesTable.Rows.Add(dataNameRow)
                            End If
                        End If 'DataRow
                        foundRows = Nothing
                    End If
                End If 'DataRow

                iCntr = iCntr + 1
            Loop

            'Get own info at the end so that it overwites others if in list
            Dim currentUser As Redemption.SafeCurrentUser = CreateObject("SSOutlook.SSSafeCurrentUser")
            ' The current user goes in last and, like every other entry, only when its email is
            ' not yet in the table.
            Dim uEmail As String = currentUser.SMTPAddress
            Dim uName As String = currentUser.Name

            ' Check if name already in grid - may not be so reply all will do
            Dim userRows() As DataRow
            Dim userRow As DataRow

            userRows = GlobalShared.m_NamesTable.Select("Email ='" & uEmail.Replace("'", "''") & "'")
            If userRows.Length = 0 Then
                userRow = GlobalShared.m_NamesTable.NewRow()
                userRow("Name") = CheckForQuote(uName).Trim
                userRow("Email") = uEmail.Trim
                If (userRow("Name").ToString.Length Or userRow("Email").ToString.Length) Then
                    GlobalShared.m_NamesTable.Rows.Add(userRow)
                End If
            End If 'DataRow

            ' The grid is rebound so that it shows the rows added to the table.
            Me.DataGridNames.DataSource = Nothing
            Me.BindingSource1.DataSource = Nothing
            Me.BindingSource1.DataSource = GlobalShared.m_NamesTable
            Me.DataGridNames.DataSource = Me.BindingSource1

        Catch ex As Exception
            YSUtil_MsgBox("Error occurred.  Reason: " & ex.Message, MsgBoxResult.Ok, "QuickTextHotkeysPro.cmdImport_Click")
        End Try

    End Sub

    ''' <summary>
    ''' Removes one leading single quote and, after that, one trailing one. Example: 'Team A'
    ''' becomes Team A, and 'Team A becomes Team A. Team A' stays as it is, because the trailing
    ''' quote is checked only after a leading one was removed.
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
            YSUtil_MsgBox("Error occurred.  Reason: " & ex.Message, MsgBoxResult.Ok, "QuickTextHotkeysPro.CheckForQuote")
        End Try
        Return Name
    End Function

    Private Sub cmdShowRules_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdShowRules.Click
        GlobalShared.ShowGrid()
    End Sub

    ''' <summary>
    ''' Column index -1 is the row header. A cell click opens the cell for editing, which the grid's
    ''' EditProgrammatically mode requires; a header click ends editing.
    ''' </summary>
    Private Sub DataGridNames_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridNames.CellClick
        If e.ColumnIndex <> -1 Then
            Me.DataGridNames.BeginEdit(True)
        Else
            Me.DataGridNames.EndEdit()
        End If
    End Sub

    Private Sub DataGridNames_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridNames.CurrentCellChanged
        ' Mono: entered from the last row or in an empty list, its grid keeps the current cell on the
        ' empty new row that it takes out for the new item, then cancels that item and adds two. With
        ' no current cell it moves onto the new item.
        If Type.GetType("Mono.Runtime") Is Nothing OrElse Me.DataGridNames.CurrentCell Is Nothing Then Exit Sub
        ' DataBoundItem is the DataRowView behind the grid row, or Nothing when the list has no
        ' item for that row.
        Dim item As DataRowView = Me.DataGridNames.CurrentCell.OwningRow.DataBoundItem
        If item Is Nothing Then
            Me.DataGridNames.CurrentCell = Nothing
        ElseIf item.IsNew Then
            ' Mono: leaving the new item's row outside editing cancels it, then starts another that the
            ' move commits empty. Edited, the row is always left through DataGridNames_CellEndEdit.
            Me.DataGridNames.BeginEdit(True)
        ElseIf Me.DataGridNames.CurrentCell.OwningRow.IsNewRow Then
            ' Mono: when code adds the first name to an empty list (Import), its grid enters the new row
            ' before that name has a row and starts a new item that is left below the names. New rows
            ' are off until a name is current.
            Me.DataGridNames.AllowUserToAddRows = False
        Else
            ' Rows with neither a name nor an email are removed once left: so a new row left with nothing
            ' typed, which DataGridNames_CellEndEdit commits, is dropped as the Windows grid cancels it.
            Me.DataGridNames.AllowUserToAddRows = True
            ' Select returns current rows only, so rows already deleted are not deleted again. The
            ' row now current is kept even while it is still empty.
            For Each row As DataRow In GlobalShared.m_NamesTable.Select("ISNULL(Name, '') + ISNULL(Email, '') = ''")
                If row IsNot item.Row Then row.Delete()
            Next
        End If
    End Sub

    Private Sub DataGridNames_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridNames.CellEndEdit
        ' Mono: its grid takes an edited new row as finished, adds another and cancels that on the
        ' next cell, losing the text, and it adds a second row for the ItemAdded that committing a
        ' DataView new row raises. So the row is committed here, even with nothing typed, and that row
        ' given the next new item.
        If Type.GetType("Mono.Runtime") Is Nothing Then Exit Sub
        ' Comparing the row count before and after EndEdit shows whether committing the row made
        ' the grid add one; only then is the next new item started.
        Dim rowCount As Integer = Me.DataGridNames.Rows.Count
        Me.BindingSource1.EndEdit()
        If Me.DataGridNames.Rows.Count > rowCount Then
            ' With list-change events off, AddNew starts the next new item without the grid adding
            ' yet another row for it.
            Me.BindingSource1.RaiseListChangedEvents = False
            Me.BindingSource1.AddNew()
            Me.BindingSource1.RaiseListChangedEvents = True
        End If
    End Sub

    ''' <summary>
    ''' With rows selected, each one is removed through BindingSource1, always taking the first
    ''' selected row. A row whose removal fails is deselected instead, so the loop still ends.
    ''' Without a selection, the current row is removed.
    ''' </summary>
    Private Sub BindingNavigatorDeleteItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BindingNavigatorDeleteItem.Click
        If Me.DataGridNames.SelectedRows.Count > 0 Then
            While Me.DataGridNames.SelectedRows.Count <> 0
                Try
                    Call BindingSource1.RemoveAt(Me.DataGridNames.SelectedRows.Item(0).Index())
                Catch ex As Exception
                    Me.DataGridNames.SelectedRows.Item(0).Selected = False
                End Try
            End While
        Else
            If Me.DataGridNames.Rows.Count > 0 Then
                ' Mono: once the list has lost the current row, its grid moves to the next row before
                ' removing it: an open cell's text is written into that next name, the name after it
                ' becomes current, and the last but one leaves a blank row. The Windows grid leaves
                ' editing without writing and keeps the next name, after the last the one before,
                ' current. So the list is first set on the index that stays current (one less for the
                ' last name), the grid has no current cell while the row goes and is then set on that
                ' index; not in the new row, whose item leaving it commits.
                Dim cell As Point = Me.DataGridNames.CurrentCellAddress
                Dim byIndex As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing AndAlso cell.Y >= 0 AndAlso cell.Y <> Me.DataGridNames.NewRowIndex
                Dim row As Integer = cell.Y
                If byIndex Then
                    ' Example: names in rows 0 to 4, the new row at 5, and row 4 current. 4 + 1
                    ' equals the new row index, so the position moves to 3, row 4 is removed, and
                    ' the cell in row 3 becomes current. With row 2 current the index stays 2,
                    ' which after the removal holds the former row 3.
                    If row + 1 = Me.DataGridNames.NewRowIndex OrElse row + 1 = Me.DataGridNames.Rows.Count Then row -= 1
                    BindingSource1.Position = row
                    Me.DataGridNames.CurrentCell = Nothing
                End If
                ' Errors during the removal are ignored and leave the rows as they are.
                Try
                    If byIndex Then
                        BindingSource1.RemoveAt(cell.Y)
                        Me.DataGridNames.CurrentCell = Me.DataGridNames.Rows(row).Cells(cell.X)
                    Else
                        BindingSource1.RemoveCurrent()
                    End If
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Opens the rule named Auto Salutation for editing, creating it first when FindRule returns 0.
    ''' If FindRule still returns 0 after adding the rule, nothing opens.
    ''' </summary>
    Private Sub cmdEditSalutation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditSalutation.Click
        Dim ruleSalutation As Integer
        ruleSalutation = GlobalShared.FindRule("Auto Salutation")
        If ruleSalutation <> 0 Then
            GlobalShared.LoadEdit(ruleSalutation)
        Else
            GlobalShared.AddRule("Auto Salutation", True)
            ruleSalutation = GlobalShared.FindRule("Auto Salutation")
            If ruleSalutation <> 0 Then
                GlobalShared.LoadEdit(ruleSalutation)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Counts as an edit; Apply saves this box's state under EnableAutoSalutationOnReply.
    ''' </summary>
    Private Sub ChkEnableAutoSalutationOnReply_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkEnableAutoSalutationOnReply.CheckedChanged
        SetDirty()
    End Sub

End Class
