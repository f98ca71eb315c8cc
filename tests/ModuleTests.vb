Imports QuickTextHotkeysPro.QuickTextHotkeysShared

''' <summary>The module's jobs (1 to 13 of JOBS.md), run through the start program.</summary>
Public Class ModuleTests

  <Test>
  Public Sub StartupAddsButtonsRulesAndHotkeys()
    Dim engine = StartHost()
    AssertEqual("Hot Key Button|Acknowledged Hot Key Button|Thanks Hot Key Button|Date Time Hot Key Button", String.Join("|", engine.MainWindow.ModuleButtonLabels()), "explorer buttons")
    AssertEqual(3, GlobalShared.FindRule("Date Time Button"), "button rules")
    AssertEqual("Name,Email", String.Join(",", GlobalShared.m_NamesTable.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName)), "empty name list")
    CloseAll()
    engine = StartHost()
    Dim keys = engine.YSGetHotkeyList().Cast(Of ElnetoSoftwareEngine.CUIElement).Select(Function(h) h.Hotkey.ToString())
    AssertEqual("Ctrl-F5|Shift-F5|Alt-F5|D0", String.Join("|", keys), "rule hotkeys, then the edit hotkey")
  End Sub

End Class
