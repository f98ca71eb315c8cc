' Stand-in for i00SpellCheck (the spell checker used by RichTextBoxEx) : the settings object that
' frmManageHotkeys.Designer.vb builds and hands to RichTextBoxEx.SpellCheckSettings.

Option Strict Off
Option Explicit On

Namespace i00SpellCheck

  Public Class SpellCheckSettings
    Public Property AllowF7 As Boolean
    Public Property IgnoreWordsInUpperCase As Boolean
  End Class

End Namespace
