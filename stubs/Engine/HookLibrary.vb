' Stand-in for HookLibrary, the keyboard hook library: a hotkey as key code plus Alt, Ctrl and Shift.
Namespace HookLibrary
  Public Class KeyStroke
    Public Property KeyCode As System.Windows.Forms.Keys
    Public Property Alt As Boolean
    Public Property Ctrl As Boolean
    Public Property Shift As Boolean

    ''' <summary>True when the other keystroke has the same key and the same modifiers.</summary>
    Public Function IsMatch(ByVal other As KeyStroke) As Boolean
      If other Is Nothing Then Return False
      Return KeyCode = other.KeyCode AndAlso Alt = other.Alt AndAlso Ctrl = other.Ctrl AndAlso Shift = other.Shift
    End Function

    ''' <summary>The saved form, modifiers first: "Alt-Ctrl-Shift-F5".</summary>
    Public Overrides Function ToString() As String
      Dim s As String = ""
      If Alt Then s &= "Alt-"
      If Ctrl Then s &= "Ctrl-"
      If Shift Then s &= "Shift-"
      Return s & New System.Windows.Forms.KeysConverter().ConvertToInvariantString(KeyCode)
    End Function
  End Class
End Namespace
