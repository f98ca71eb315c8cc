' Stand-in for RichTextBoxEx (the extended rich text editor with tool strip, ruler and spell check) :
' an ordinary RichTextBox carrying the properties that frmManageHotkeys.Designer.vb sets. Text, Font,
' SelectionFont and the selection keep the RichTextBox behaviour, Rtf reads as on Windows; the extra
' properties are plain auto-properties.

Option Strict Off
Option Explicit On

Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Namespace RichTextBoxEx

  Public Class RichTextBoxEx
    Inherits RichTextBox

    Public Property AllowDefaultInsertText As Boolean
    Public Property AllowDefaultSmartText As Boolean
    Public Property AllowHyphenation As Boolean
    Public Property AllowLists As Boolean
    Public Property AllowPictures As Boolean
    Public Property AllowSpellCheck As Boolean
    Public Property AllowSymbols As Boolean
    Public Property AllowTabs As Boolean
    Public Property AutoValidate As AutoValidate
    Public Property CustomContextMenuArray As ToolStripItem()
    Public Property CustomToolstripArray As ToolStripItem()
    Public Property DoCustomLinks As Boolean
    Public Property FilePath As String
    Public Property IsSpellCheckContinuous As Boolean
    Public Property IsTextChanged As Boolean
    Public Property KeepHypertextOnRemove As Boolean
    Public Property MaintainSelection As Boolean
    Public Property SetColorWithFont As Boolean
    Public Property ShowRuler As Boolean
    Public Property ShowToolStrip As Boolean
    Public Property SkipLinksOnReplace As Boolean
    Public Property SpellCheckSettings As i00SpellCheck.SpellCheckSettings
    Public Property UnitsForRuler As TextRuler.UnitType

    ''' <summary>
    ''' As the Windows control reads RTF, the last \par closes the document; Mono's RichTextBox reads it
    ''' as one more empty line, so it is dropped before Mono reads the RTF.
    ''' </summary>
    Public Shadows Property Rtf As String
      Get
        Return MyBase.Rtf
      End Get
      Set(ByVal value As String)
        MyBase.Rtf = Regex.Replace(value, "\\par\s*}\s*$", "}")
      End Set
    End Property
  End Class

  ''' <summary>The ruler shown above the text; only its unit type is used.</summary>
  Public NotInheritable Class TextRuler
    Private Sub New()
    End Sub

    Public Enum UnitType
      Centimeters
    End Enum
  End Class

End Namespace
