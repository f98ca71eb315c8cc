' Stand-in for the mailbox behind Outlook and Redemption (the Exchange store and its address book):
' the current user, the inbox, the sent items and the address lists, read from a small XML file
' (stubs/Start/Mailbox.xml). It gives Outlook its mail items and resolves typed recipients, and
' answers Redemption's lookups, such as the SMTP address of an Exchange (EX) user.
Imports System.Xml
Imports Microsoft.Office.Interop

Namespace OutlookStandIn

  ''' <summary>One person in an address list.</summary>
  Public Class MailboxEntry
    Public Property FirstName As String = ""
    Public Property LastName As String = ""
    Public Property Name As String = ""
    Public Property SmtpAddress As String = ""
    ''' <summary>"SMTP", or "EX" for an Exchange user known by an X.500 address.</summary>
    Public Property Type As String = "SMTP"
    ''' <summary>The address Outlook shows: the X.500 address for EX, else the SMTP address.</summary>
    Public Property Address As String = ""
  End Class

  Public Class Mailbox
    Public Const ContactsList As String = "Contacts"
    Public Const GlobalList As String = "Global Address List"
    Public Const PersonalList As String = "Personal Address Book"

    ''' <summary>The mailbox the host loaded last; Redemption's current user reads it.</summary>
    Public Shared Property Current As Mailbox

    Public Property UserName As String = ""
    Public Property UserSmtpAddress As String = ""
    ''' <summary>The address lists by name, in file order.</summary>
    Public ReadOnly AddressLists As New Dictionary(Of String, List(Of MailboxEntry))
    Public ReadOnly Inbox As New List(Of Outlook.MailItem)
    Public ReadOnly SentItems As New List(Of Outlook.MailItem)

    ''' <summary>
    ''' Reads the file, builds the inbox as mail items of the application, and hands itself to
    ''' Outlook: NameSpace.MAPIOBJECT (for Redemption) and Application.AddressResolver.
    ''' </summary>
    Public Shared Function Load(ByVal path As String, ByVal app As Outlook.Application) As Mailbox
      Dim box As New Mailbox
      Dim doc As New XmlDocument
      doc.Load(path)
      Dim user As XmlElement = doc.SelectSingleNode("/Mailbox/CurrentUser")
      box.UserName = user.GetAttribute("name")
      box.UserSmtpAddress = user.GetAttribute("smtp")

      For Each list As XmlElement In doc.SelectNodes("/Mailbox/AddressList")
        Dim entries As New List(Of MailboxEntry)
        For Each e As XmlElement In list.SelectNodes("Entry")
          Dim entry As New MailboxEntry With {.FirstName = e.GetAttribute("first"), .LastName = e.GetAttribute("last"),
            .Name = e.GetAttribute("name"), .SmtpAddress = e.GetAttribute("smtp"), .Address = e.GetAttribute("smtp")}
          If e.GetAttribute("type") = "EX" Then
            entry.Type = "EX"
            entry.Address = e.GetAttribute("address")
          End If
          entries.Add(entry)
        Next
        box.AddressLists(list.GetAttribute("name")) = entries
      Next

      For Each m As XmlElement In doc.SelectNodes("/Mailbox/Inbox/Mail")
        Dim item As Outlook.MailItem = app.CreateMailItem()
        item.Subject = m.GetAttribute("subject")
        If m.GetAttribute("format") = "Plain" Then item.BodyFormat = Outlook.OlBodyFormat.olFormatPlain
        item.Body = m.SelectSingleNode("Body").InnerText.Trim().Replace(vbCrLf, vbLf)
        Dim senderEntry As New Outlook.AddressEntry With {.Name = m.GetAttribute("senderName"),
          .Address = m.GetAttribute("senderAddress"), .Type = m.GetAttribute("senderType")}
        item.Sender = New Outlook.Recipient With {.Name = senderEntry.Name, .AddressEntry = senderEntry}
        For Each r As XmlElement In m.SelectNodes("To")
          Dim entry As Outlook.AddressEntry = box.Resolve(r.GetAttribute("address"))
          If entry IsNot Nothing AndAlso r.GetAttribute("name") <> "" Then entry.Name = r.GetAttribute("name")
          item.Recipients.Add(r.GetAttribute("name")).AddressEntry = entry
        Next
        box.Inbox.Add(item)
      Next

      app.GetNamespace("MAPI").MAPIOBJECT = box
      app.AddressResolver = AddressOf box.Resolve
      Current = box
      Return box
    End Function

    ''' <summary>The entries of a list, or Nothing when the mailbox has no list of that name.</summary>
    Public Function GetList(ByVal name As String) As List(Of MailboxEntry)
      Dim entries As List(Of MailboxEntry) = Nothing
      AddressLists.TryGetValue(name, entries)
      Return entries
    End Function

    ''' <summary>The first entry of any list whose name, SMTP or X.500 address is the text (any case).</summary>
    Public Function FindEntry(ByVal text As String) As MailboxEntry
      If String.IsNullOrEmpty(text) Then Return Nothing
      For Each entries As List(Of MailboxEntry) In AddressLists.Values
        For Each e As MailboxEntry In entries
          If String.Equals(e.Name, text, StringComparison.OrdinalIgnoreCase) OrElse
             String.Equals(e.SmtpAddress, text, StringComparison.OrdinalIgnoreCase) OrElse
             String.Equals(e.Address, text, StringComparison.OrdinalIgnoreCase) Then Return e
        Next
      Next
      Return Nothing
    End Function

    ''' <summary>
    ''' Resolves a typed recipient: a known name or address gives its entry (EX entries keep their
    ''' X.500 address); any other text with an "@" is taken as an SMTP address; else Nothing.
    ''' </summary>
    Public Function Resolve(ByVal text As String) As Outlook.AddressEntry
      If text Is Nothing Then Return Nothing
      text = text.Trim()
      If text = "" Then Return Nothing
      Dim e As MailboxEntry = FindEntry(text)
      If e IsNot Nothing Then Return New Outlook.AddressEntry With {.Name = e.Name, .Address = e.Address, .Type = e.Type}
      If String.Equals(text, UserSmtpAddress, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(text, UserName, StringComparison.OrdinalIgnoreCase) Then
        Return New Outlook.AddressEntry With {.Name = UserName, .Address = UserSmtpAddress}
      End If
      If text.Contains("@") Then Return New Outlook.AddressEntry With {.Name = text, .Address = text}
      Return Nothing
    End Function

    ''' <summary>The SMTP address of an address entry: for EX the one this mailbox maps its X.500 address to.</summary>
    Public Function SmtpAddressOf(ByVal entry As Outlook.AddressEntry) As String
      If entry Is Nothing Then Return ""
      If entry.Type <> "EX" Then Return entry.Address
      Dim e As MailboxEntry = FindEntry(entry.Address)
      If e Is Nothing Then Return ""
      Return e.SmtpAddress
    End Function

    ''' <summary>Files a sent item under Sent Items, from the current user.</summary>
    Public Sub AddSent(ByVal item As Outlook.MailItem)
      If item.Sender Is Nothing Then
        item.Sender = New Outlook.Recipient With {.Name = UserName, .AddressEntry = New Outlook.AddressEntry With {.Name = UserName, .Address = UserSmtpAddress}}
      End If
      If Not SentItems.Contains(item) Then SentItems.Add(item)
    End Sub
  End Class

End Namespace
