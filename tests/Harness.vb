''' <summary>
''' What the tests share: the start program as a user starts it, rules saved as the editor saves them,
''' answering the dialogs that a job opens through Application.OpenForms, pumping the message loop
''' until something happens, and plain assertions.
''' </summary>
Public Module Harness
  Public Const App As String = "ElnetoSoftware Engine"
  Public Const Section As String = "QuickTextHotkeysPro"
  Public Host As EngineHost.Engine
  ''' <summary>Titles of the module's error boxes ("QuickTextHotkeysPro.…"), closed when seen.</summary>
  Public ReadOnly Errors As New List(Of String)
  Private WithEvents m_poll As New Timer With {.Interval = 50}
  Private ReadOnly m_answers As New List(Of KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form)))

  ''' <summary>Starts the start program as a user does and returns its engine.</summary>
  Public Function StartHost() As EngineHost.Engine
    m_poll.Start()
    Host = New EngineHost.Engine
    Host.Start()
    Return Host
  End Function

  ''' <summary>Saves rule slot n as the rule editor leaves it, and raises the rule count to n.</summary>
  Public Sub SaveRule(ByVal n As Integer, ByVal title As String, ByVal keystroke As String, ByVal text As String, Optional ByVal placement As String = "Current Position", Optional ByVal rtf As String = "", Optional ByVal more As String = "")
    SaveSetting(App, Section, "Title" & n, title)
    SaveSetting(App, Section, "HotkeyKeystroke" & n, keystroke)
    SaveSetting(App, Section, "TextToInsert" & n, text)
    SaveSetting(App, Section, "RTFToInsert" & n, rtf)
    SaveSetting(App, Section, "PlacementWanted" & n, placement)
    For Each pair As String In more.Split({";"c}, StringSplitOptions.RemoveEmptyEntries)
      SaveSetting(App, Section, pair.Split("="c)(0) & n, pair.Split("="c)(1))
    Next
    If CInt(GetSetting(App, Section, "HotkeyCount", "0")) < n Then SaveSetting(App, Section, "HotkeyCount", n)
  End Sub

  Public Function NameListFile() As String
    Return ElnetoShared.CYSUtil.YSUtil_GetAppDataFolder(False) & "QuickTextHotkeysProNameList.xml"
  End Function

  ''' <summary>Saves the name list file that the module loads at start-up.</summary>
  Public Sub SaveNames(ByVal ParamArray nameThenEmail As String())
    Dim names As New DataTable("NamesEmails")
    names.Columns.Add("Name")
    names.Columns.Add("Email")
    For i As Integer = 0 To nameThenEmail.Length - 1 Step 2
      names.Rows.Add(nameThenEmail(i), nameThenEmail(i + 1))
    Next
    IO.Directory.CreateDirectory(ElnetoShared.CYSUtil.YSUtil_GetAppDataFolder(False))
    QuickTextHotkeysPro.QuickTextHotkeysShared.GlobalShared.SaveXMLNames(NameListFile(), names)
  End Sub

  ''' <summary>The engine's registered hotkeys, in the saved form, joined by "|".</summary>
  Public Function HotkeyList() As String
    Return String.Join("|", Host.YSGetHotkeyList().Cast(Of ElnetoSoftwareEngine.CUIElement).Select(Function(h) h.Hotkey.ToString()))
  End Function

  Public Function Key(ByVal code As Keys, Optional ByVal ctrl As Boolean = False, Optional ByVal shift As Boolean = False, Optional ByVal alt As Boolean = False) As HookLibrary.KeyStroke
    Return New HookLibrary.KeyStroke With {.KeyCode = code, .Ctrl = ctrl, .Shift = shift, .Alt = alt}
  End Function

  ''' <summary>Once a form matching the test is shown, runs the answer on it (each answer once, in order).</summary>
  Public Sub WhenShown(ByVal test As Func(Of Form, Boolean), ByVal answer As Action(Of Form))
    m_answers.Add(New KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form))(test, answer))
    m_poll.Start()
  End Sub

  ''' <summary>Answers the next message box with this title by pressing the button with this text.</summary>
  Public Sub AnswerMessage(ByVal title As String, ByVal button As String)
    WhenShown(Function(f) f.Text = title, Sub(f) Click(f, button))
  End Sub

  Public Sub Click(ByVal f As Control, ByVal buttonText As String)
    FindAll(Of Button)(f).First(Function(x) x.Text.Replace("&", "") = buttonText).PerformClick()
  End Sub

  Public Function FindAll(Of T As Control)(ByVal parent As Control) As List(Of T)
    Dim found As New List(Of T)
    For Each c As Control In parent.Controls
      If TypeOf c Is T Then found.Add(DirectCast(c, T))
      found.AddRange(FindAll(Of T)(c))
    Next
    Return found
  End Function

  Private Sub m_poll_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles m_poll.Tick
    For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
      If f.Visible AndAlso f.Text.StartsWith("QuickTextHotkeysPro.") Then
        Errors.Add(f.Text)
        f.Close()
      End If
    Next
    If m_answers.Count = 0 Then Return
    Dim pending = m_answers(0)
    For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
      If f.Visible AndAlso pending.Key.Invoke(f) Then
        m_answers.RemoveAt(0)
        pending.Value.Invoke(f)
        Return
      End If
    Next
  End Sub

  ''' <summary>Pumps the message loop until the condition holds; fails after the timeout.</summary>
  Public Sub WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal what As String = "condition", Optional ByVal seconds As Integer = 10)
    Dim until As Date = Now.AddSeconds(seconds)
    While Not condition()
      If Now > until Then Throw New Exception("Timed out waiting for " & what)
      Application.DoEvents()
      Threading.Thread.Sleep(10)
    End While
  End Sub

  ''' <summary>Pumps the message loop for a while, so timers have had their chance.</summary>
  Public Sub Pump(ByVal milliseconds As Integer)
    Dim until As Date = Now.AddMilliseconds(milliseconds)
    While Now < until
      Application.DoEvents()
      Threading.Thread.Sleep(10)
    End While
  End Sub

  ''' <summary>Ends a test: the start program shuts down and every window closes.</summary>
  Public Sub CloseAll()
    m_answers.Clear()
    If Host IsNot Nothing Then Host.MainWindow.Close()
    Host = Nothing
    For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
      f.Dispose()
    Next
  End Sub

  Public Sub AssertEqual(ByVal expected As Object, ByVal actual As Object, Optional ByVal what As String = "")
    If Not Object.Equals(expected, actual) Then Throw New Exception(what & " expected <" & CStr(expected) & "> but was <" & CStr(actual) & ">")
  End Sub

  Public Sub AssertTrue(ByVal condition As Boolean, ByVal what As String)
    If Not condition Then Throw New Exception("Failed: " & what)
  End Sub
End Module
