''' <summary>
''' Holds two string constants, a section name and display name, shared assembly-wide.
''' </summary>
Friend Module MyGlobals
	Public Const m_section As String = "QuickTextHotkeysPro"
	Public Const m_friendlyName As String = "Quick Text Hotkeys Pro"
End Module
