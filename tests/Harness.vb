''' <summary>
''' What the tests share: answering the dialogs that a job opens through Application.OpenForms,
''' pumping the message loop until something happens, and plain assertions.
''' </summary>
Public Module Harness
  Private WithEvents m_poll As New Timer With {.Interval = 50}
  Private ReadOnly m_answers As New List(Of KeyValuePair(Of Func(Of Form, Boolean), Action(Of Form)))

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
    Dim b As Button = FindAll(Of Button)(f).First(Function(x) x.Text.Replace("&", "") = buttonText)
    b.PerformClick()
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
    If m_answers.Count = 0 Then m_poll.Stop() : Return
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

  ''' <summary>Pumps the message loop for a while, for timers that must have had their chance.</summary>
  Public Sub Pump(ByVal milliseconds As Integer)
    Dim until As Date = Now.AddMilliseconds(milliseconds)
    While Now < until
      Application.DoEvents()
      Threading.Thread.Sleep(10)
    End While
  End Sub

  Public Sub CloseAll()
    m_answers.Clear()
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
