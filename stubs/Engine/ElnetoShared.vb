' Stand-in for ElnetoShared, the maker's shared library: settings title, message boxes, folders,
' language strings, hotkey display text and the log. The volume licence lookup answers no licensed
' name: there is no licence server here.
Imports System.IO
Imports System.Reflection

Namespace ElnetoShared

  Public Class CYSUtil

    ''' <summary>The application name every module's settings are saved under.</summary>
    Public Shared Function YSUtil_GetAppTitle() As String
      Return "ElnetoSoftware Engine"
    End Function

    Public Shared Function YSUtil_MsgBox(ByVal prompt As String, Optional ByVal buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal title As String = "") As MsgBoxResult
      Return MsgBox(prompt, buttons, title)
    End Function

    ''' <summary>The user's data folder for the add-ins, ending with a separator.</summary>
    Public Shared Function YSUtil_GetAppDataFolder(ByVal common As Boolean) As String
      Dim folder As Environment.SpecialFolder = If(common, Environment.SpecialFolder.CommonApplicationData, Environment.SpecialFolder.ApplicationData)
      Return Path.Combine(Environment.GetFolderPath(folder), "ElnetoSoftware") & Path.DirectorySeparatorChar
    End Function

    Public Shared Sub YSUtil_MakeFullPath(ByVal folder As String)
      Directory.CreateDirectory(folder)
    End Sub

    ''' <summary>The customer name of an installed volume licence; none is installed here.</summary>
    Public Shared Function YSUtil_GetUserNameFromVolumeLicenses() As String
      Return ""
    End Function

    Public Shared Sub YSUtil_SetTheme(ByVal ctl As Control)
      ctl.BackColor = Color.FromArgb(234, 241, 250)
    End Sub

    Public Shared Sub YSUtil_CenterForm(ByVal frm As Form)
      frm.StartPosition = FormStartPosition.CenterScreen
    End Sub

    ''' <summary>
    ''' Reads "key=text" lines from moduleName.lang beside the module's assembly; "#" starts a
    ''' comment line.
    ''' </summary>
    Public Shared Sub YSUtil_LoadLanguageStrings(ByRef strings As Dictionary(Of String, String), ByVal moduleName As String)
      strings = New Dictionary(Of String, String)
      Dim file As String = Path.Combine(Path.GetDirectoryName(Assembly.GetCallingAssembly().Location), moduleName & ".lang")
      If Not IO.File.Exists(file) Then file = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, moduleName & ".lang")
      For Each line As String In IO.File.ReadAllLines(file)
        Dim pos As Integer = line.IndexOf("="c)
        If pos > 0 AndAlso Not line.StartsWith("#") Then strings(line.Substring(0, pos)) = line.Substring(pos + 1).Replace("\n", vbCrLf)
      Next
    End Sub

    Public Shared Function YSUtil_GetHelpForControl(ByVal strings As Dictionary(Of String, String), ByVal key As String) As String
      Dim text As String = ""
      If strings IsNot Nothing AndAlso strings.TryGetValue(key, text) Then Return text
      Return ""
    End Function

    ''' <summary>The keystroke as shown to the user, e.g. "Ctrl + Shift + F5".</summary>
    Public Shared Function YSUtil_GetHotkeyDisplayText(ByVal key As HookLibrary.KeyStroke) As String
      Return key.ToString().Replace("-", " + ")
    End Function

  End Class

  ''' <summary>Appends messages to the section's log file in the data folder.</summary>
  Public Class CLog
    Public Sub SaveMessage(ByVal section As String, ByVal functionName As String, ByVal msg As String, ByVal forceIt As Boolean)
      Dim folder As String = CYSUtil.YSUtil_GetAppDataFolder(False)
      Directory.CreateDirectory(folder)
      File.AppendAllText(folder & section & ".log", Now.ToString("s") & " " & functionName & ": " & msg & Environment.NewLine)
    End Sub
  End Class

End Namespace
