Imports System.Reflection

''' <summary>Marks a test: a public Sub with no parameters in a public class of this assembly.</summary>
<AttributeUsage(AttributeTargets.Method)>
Public Class TestAttribute
  Inherits Attribute
End Class

''' <summary>
''' Runs every test on this one UI thread, each with fresh settings and data folder, and ends with
''' the line "N passed, N failed". Arguments filter tests by name.
''' </summary>
Public Module Runner
  <STAThread>
  Public Function Main(ByVal args As String()) As Integer
    Dim passed, failed As Integer
    For Each t As Type In GetType(Runner).Assembly.GetTypes()
      For Each m As MethodInfo In t.GetMethods()
        If m.GetCustomAttribute(Of TestAttribute)() Is Nothing Then Continue For
        Dim name As String = t.Name & "." & m.Name
        If args.Length > 0 AndAlso Not args.Any(Function(a) name.Contains(a)) Then Continue For
        ClearSettings()
        Harness.Errors.Clear()
        Try
          m.Invoke(Activator.CreateInstance(t), Nothing)
          If Harness.Errors.Count > 0 Then Throw New TargetInvocationException(New Exception("Error box: " & String.Join(", ", Harness.Errors)))
          passed += 1
          Console.WriteLine("PASS " & name)
        Catch ex As TargetInvocationException
          failed += 1
          Console.WriteLine("FAIL " & name & ": " & ex.InnerException.ToString())
        Finally
          Harness.CloseAll()
        End Try
      Next
    Next
    Console.WriteLine(passed & " passed, " & failed & " failed")
    ' Mono's registry writes a changed key out on a timer 3 s later; ending while one is queued can
    ' abort the timer thread mid-sort, a fatal error (exit code 1) after every test passed.
    Threading.Thread.Sleep(3500)
    Return If(failed = 0 AndAlso passed > 0, 0, 1)
  End Function

  Private Sub ClearSettings()
    Try
      DeleteSetting(ElnetoShared.CYSUtil.YSUtil_GetAppTitle())
    Catch ex As ArgumentException
    End Try
    Dim folder As String = ElnetoShared.CYSUtil.YSUtil_GetAppDataFolder(False)
    If IO.Directory.Exists(folder) Then IO.Directory.Delete(folder, True)
  End Sub
End Module
