' Stand-in for ElnetoInterfaceEngine, the maker's add-in engine interfaces: what the engine calls on a
' module (IModuleAPI) and on its options page (IModulePropAPI), and what a module calls on the engine
' (IEngineAPI). The start program in stubs/Start implements IEngineAPI.
Imports System.Collections.ObjectModel
Imports HookLibrary
Imports Microsoft.Office.Interop

Namespace ElnetoInterfaceEngine

  Public Class EventSelectors
    Public Enum EventSelectorType
      olexplorer_ItemChange = 1
    End Enum
  End Class

  Public Interface IModuleAPI
    ReadOnly Property Key() As String
    ReadOnly Property RegistryName() As String
    ReadOnly Property FriendlyName() As String
    ReadOnly Property User() As String
    ReadOnly Property Version() As String
    Function YSStartup(ByRef Engine As Object) As Integer
    Function YSShutdown() As Integer
    Function YSSendMessage(ByRef theMessage As String) As String
    Function YSExplorerOpen(ByVal explorer As Outlook.Explorer) As Integer
    Function YSExplorerClose(ByVal explorer As Outlook.Explorer) As Integer
    Function YSExplorerActivate(ByVal explorer As Outlook.Explorer) As Integer
    Function YSExplorerDeactivate(ByVal explorer As Outlook.Explorer) As Integer
    Function YSInspectorOpen(ByVal inspector As Outlook.Inspector) As Integer
    Function YSInspectorClose(ByVal inspector As Outlook.Inspector) As Integer
    Function YSInspectorActivate(ByVal inspector As Outlook.Inspector) As Integer
    Function YSInspectorDeactivate(ByVal inspector As Outlook.Inspector) As Integer
    Function YSItemEvent(ByRef EventSelector As EventSelectors.EventSelectorType, ByRef item As Object, ByRef Cancel As Boolean, ByRef folderEntryId As String, ByRef folderStoreId As String) As Integer
    Function YSButtonAction(ByRef buttonId As Integer, ByRef CancelDefault As Boolean) As Integer
    Function YSMenuAction(ByRef menuId As Integer, ByRef CancelDefault As Boolean) As Integer
    Function YSHotkeyAction(ByRef theHotkey As KeyStroke) As Integer
  End Interface

  Public Interface IModulePropAPI
    Sub SetHost(ByRef theHost As Object)
    ReadOnly Property Dirty() As Boolean
    WriteOnly Property Enabled() As Boolean
    Sub Apply()
    Sub LoadValues()
    Function SendPropMessage(ByRef theMessage As String, ByRef theData As String) As String
  End Interface

  Public Interface IEngineAPI
    ReadOnly Property olApp() As Outlook.Application
    Function YSAddHotkey(ByVal caller As IModuleAPI, ByVal hotkey As KeyStroke) As Integer
    Function YSRemoveHotkey(ByVal caller As IModuleAPI, ByVal hotkey As KeyStroke) As Integer
    Function YSGetHotkeyList() As Collection(Of Object)
    Function YSAddButtonExplorer(ByVal caller As IModuleAPI, ByVal buttonId As Integer, ByVal faceId As Integer, ByVal toolTip As String, ByVal beginGroup As Boolean, ByVal explorer As Outlook.Explorer, ByVal tag As String, ByVal label As String) As Integer
    Function YSAddButtonInspector(ByVal caller As IModuleAPI, ByVal buttonId As Integer, ByVal faceId As Integer, ByVal toolTip As String, ByVal beginGroup As Boolean, ByVal inspector As Outlook.Inspector, ByVal tag As String, ByVal label As String) As Integer
    Function YSRemoveButtonInspector(ByVal caller As IModuleAPI, ByVal friendlyName As String) As Integer
    Function YSSubscribeToItemEvent(ByVal caller As IModuleAPI, ByVal eventSelector As EventSelectors.EventSelectorType, ByVal folderEntryId As String, ByVal folderStoreId As String) As Integer
    Function YSShowPerformDialog(ByVal registryName As String) As Integer
    Function YSSendMessageToModule(ByVal registryName As String, ByVal theMessage As String) As String
    Sub WriteToLog(ByVal caller As IModuleAPI, ByVal functionName As String, ByVal msg As String)
  End Interface

End Namespace

Namespace ElnetoSoftwareEngine
  ''' <summary>
  ''' One entry of the engine's hotkey list: the registered keystroke and the module that owns it.
  ''' </summary>
  Public Class CUIElement
    Public Hotkey As KeyStroke
    Public Owner As ElnetoInterfaceEngine.IModuleAPI
  End Class
End Namespace
