Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Outlook

''' <summary>
''' Puts a rule's text into the body of a compose window or inline reply through its Word document.
''' The RTF goes in as rich text unless the body is plain, the RTF is empty or adoptFont is "True";
''' then the plain text goes in and takes the font around it. Each method returns True once the text
''' is in.
''' </summary>
Public Class CInspectorText

  Public Function InsertTextAtCurrentPosition(ByVal inspector As Outlook.Inspector, ByVal text As String, ByVal rtf As String, ByVal bodyFormat As OlBodyFormat, ByVal wordDocument As Word.Document, ByVal adoptFont As Object) As Boolean
    Return InsertText(wordDocument.Application.Selection.Range, text, rtf, bodyFormat, adoptFont)
  End Function

  Public Function InsertTextAtStart(ByVal inspector As Outlook.Inspector, ByVal text As String, ByVal rtf As String, ByVal bodyFormat As OlBodyFormat, ByVal wordDocument As Word.Document, ByVal adoptFont As Object) As Boolean
    Return InsertText(wordDocument.Range(0, 0), text, rtf, bodyFormat, adoptFont)
  End Function

  Public Function InsertTextAtEnd(ByVal inspector As Outlook.Inspector, ByVal text As String, ByVal rtf As String, ByVal bodyFormat As OlBodyFormat, ByVal wordDocument As Word.Document, ByVal adoptFont As Object) As Boolean
    Dim bodyEnd As Integer = wordDocument.Content.End
    Return InsertText(wordDocument.Range(bodyEnd, bodyEnd), text, rtf, bodyFormat, adoptFont)
  End Function

  ''' <summary>
  ''' The quoted earlier message begins with its "From:" header line; the text goes just before it,
  ''' or at the end when the body quotes nothing.
  ''' </summary>
  Public Function InsertTextBeforeNextEmailHeader(ByVal inspector As Outlook.Inspector, ByVal text As String, ByVal rtf As String, ByVal bodyFormat As OlBodyFormat, ByVal wordDocument As Word.Document, ByVal adoptFont As Object) As Boolean
    Dim headerStart As Integer = wordDocument.Content.Text.IndexOf("From:")
    If headerStart < 0 Then headerStart = wordDocument.Content.End
    Return InsertText(wordDocument.Range(headerStart, headerStart), text, rtf, bodyFormat, adoptFont)
  End Function

  Private Function InsertText(ByVal where As Word.Range, ByVal text As String, ByVal rtf As String, ByVal bodyFormat As OlBodyFormat, ByVal adoptFont As Object) As Boolean
    If bodyFormat = OlBodyFormat.olFormatPlain Or rtf.Trim.Length = 0 Or CStr(adoptFont) = "True" Then
      where.Text = text
    Else
      ' Word takes rich text from a file, so the RTF goes through a temporary one.
      Dim rtfFile As String = IO.Path.GetTempFileName()
      IO.File.WriteAllText(rtfFile, rtf)
      where.InsertFile(rtfFile)
      IO.File.Delete(rtfFile)
    End If
    Return True
  End Function

End Class
