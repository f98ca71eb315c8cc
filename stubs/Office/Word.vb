' Stand-in for Microsoft.Office.Interop.Word, the editor of Outlook's compose windows: a document is
' the rich-text box of a compose window or of the inline reply, with Word's character positions.
Imports System.IO

Namespace Microsoft.Office.Interop.Word

  Public Enum WdProtectionType
    wdNoProtection = -1
    wdAllowOnlyRevisions = 0
    wdAllowOnlyComments = 1
    wdAllowOnlyFormFields = 2
    wdAllowOnlyReading = 3
  End Enum

  Public Class Document
    Friend ReadOnly Box As RichTextBox

    Public Sub New(ByVal box As RichTextBox)
      Me.Box = box
      Application = New Application(Me)
    End Sub

    Public ReadOnly Property Application As Application

    ''' <summary>wdNoProtection once the body can be edited.</summary>
    Public ReadOnly Property ProtectionType As WdProtectionType
      Get
        If Box.ReadOnly Then Return WdProtectionType.wdAllowOnlyReading
        Return WdProtectionType.wdNoProtection
      End Get
    End Property

    Public ReadOnly Property Content As Range
      Get
        Return New Range(Me, 0, Box.TextLength)
      End Get
    End Property

    Public Function Range(Optional ByVal Start As Integer = 0, Optional ByVal [End] As Integer = -1) As Range
      If [End] < 0 Then [End] = Box.TextLength
      Return New Range(Me, Start, [End])
    End Function
  End Class

  Public Class Application
    Private ReadOnly m_doc As Document

    Friend Sub New(ByVal doc As Document)
      m_doc = doc
    End Sub

    ''' <summary>The caret or selected text of the document's window.</summary>
    Public ReadOnly Property Selection As Selection
      Get
        Return New Selection(m_doc)
      End Get
    End Property
  End Class

  Public Class Selection
    Private ReadOnly m_doc As Document

    Friend Sub New(ByVal doc As Document)
      m_doc = doc
    End Sub

    Public ReadOnly Property Range As Range
      Get
        Return New Range(m_doc, m_doc.Box.SelectionStart, m_doc.Box.SelectionStart + m_doc.Box.SelectionLength)
      End Get
    End Property
  End Class

  Public Class Range
    Private ReadOnly m_doc As Document
    Public Property Start As Integer
    Public Property [End] As Integer

    Friend Sub New(ByVal doc As Document, ByVal start As Integer, ByVal [end] As Integer)
      m_doc = doc
      Me.Start = start
      Me.End = [end]
    End Sub

    ''' <summary>The text of the range; setting it replaces the range in the font around it.</summary>
    Public Property Text As String
      Get
        Return m_doc.Box.Text.Substring(Start, [End] - Start)
      End Get
      Set(ByVal value As String)
        m_doc.Box.Select(Start, [End] - Start)
        m_doc.Box.SelectedText = value
        [End] = Start + value.Length
      End Set
    End Property

    Public Sub InsertBefore(ByVal text As String)
      m_doc.Box.Select(Start, 0)
      m_doc.Box.SelectedText = text
      [End] += text.Length
    End Sub

    Public Sub InsertAfter(ByVal text As String)
      m_doc.Box.Select([End], 0)
      m_doc.Box.SelectedText = text
      [End] += text.Length
    End Sub

    ''' <summary>
    ''' Replaces the range with the contents of a file: rich text when it is RTF, its paragraphs in order
    ''' and each ending in a line break, followed by what came after the range.
    ''' </summary>
    Public Sub InsertFile(ByVal FileName As String)
      Dim contents As String = File.ReadAllText(FileName)
      m_doc.Box.Select(Start, [End] - Start)
      If Not contents.StartsWith("{\rtf") Then
        m_doc.Box.SelectedText = contents
        [End] = Start + contents.Length
        Return
      End If
      ' Mono's SelectedRtf puts the first paragraph at the caret and the others after the caret's line,
      ' so the text goes in as it reads in a box of its own, then each character takes its font and colour.
      Using rich As New RichTextBox With {.Rtf = contents}
        Dim text As String = rich.Text
        m_doc.Box.SelectedText = text
        For i As Integer = 0 To text.Length - 1
          ' Mono fails to format a line break alone on an empty line.
          If text(i) = vbLf Then Continue For
          rich.Select(i, 1)
          m_doc.Box.Select(Start + i, 1)
          m_doc.Box.SelectionFont = rich.SelectionFont
          m_doc.Box.SelectionColor = rich.SelectionColor
        Next
        [End] = Start + text.Length
      End Using
    End Sub
  End Class

End Namespace
