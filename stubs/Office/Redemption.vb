' Stand-in for Redemption (Outlook Redemption, the COM library the add-in creates by ProgId
' "SSOutlook.SS..."): the current user, the SMTP address of a recipient, the address lists and the
' send of an inline reply. It answers from the stand-in mailbox (OutlookStandIn.Mailbox) that
' Outlook's NameSpace.MAPIOBJECT hands over.
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports OutlookStandIn

Namespace Redemption

  <ProgId("SSOutlook.SSMAPIUtils")>
  Public Class MAPIUtils
    ''' <summary>Releases the MAPI session Redemption holds; this stand-in holds none.</summary>
    Public Sub Cleanup()
    End Sub
  End Class

  <ProgId("SSOutlook.SSSafeExplorer")>
  Public Class SafeExplorer
    ''' <summary>The Outlook.Explorer to work on.</summary>
    Public Property Item As Object

    ''' <summary>Sends the reply being written inline in the explorer.</summary>
    Public Sub ActiveInlineResponseSend()
      Dim explorer As Outlook.Explorer = Item
      Dim response As Outlook.MailItem = explorer.ActiveInlineResponse
      If response Is Nothing Then Throw New InvalidOperationException("The explorer has no inline response.")
      response.Send()
    End Sub
  End Class

  <ProgId("SSOutlook.SSSafeCurrentUser")>
  Public Class SafeCurrentUser
    Private ReadOnly m_mailbox As Mailbox = Mailbox.Current

    Public ReadOnly Property Name As String
      Get
        Return m_mailbox.UserName
      End Get
    End Property

    Public ReadOnly Property SMTPAddress As String
      Get
        Return m_mailbox.UserSmtpAddress
      End Get
    End Property
  End Class

  <ProgId("SSOutlook.SSRDOSession")>
  Public Class RDOSession
    ''' <summary>The logged-on store: set it to Outlook's NameSpace.MAPIOBJECT to share its logon.</summary>
    Public Property MAPIOBJECT As Object

    Private ReadOnly Property Store As Mailbox
      Get
        Dim box As Mailbox = TryCast(MAPIOBJECT, Mailbox)
        If box Is Nothing Then Throw New InvalidOperationException("The RDO session is not logged on.")
        Return box
      End Get
    End Property

    Public Function GetRDOObjectFromOutlookObject(ByVal item As Object) As RDOMail
      Return New RDOMail(Store, CType(item, Outlook.MailItem))
    End Function

    Public ReadOnly Property AddressBook As RDOAddressBook
      Get
        Return New RDOAddressBook(Store)
      End Get
    End Property
  End Class

  Public Class RDOAddressBook
    Private ReadOnly m_mailbox As Mailbox

    Friend Sub New(ByVal box As Mailbox)
      m_mailbox = box
    End Sub

    Public Function AddressLists() As RDOAddressLists
      Return New RDOAddressLists(m_mailbox)
    End Function

    Public ReadOnly Property GAL As RDOAddressList
      Get
        Return AddressLists().Item(Mailbox.GlobalList)
      End Get
    End Property

    Public ReadOnly Property PAB As RDOAddressList
      Get
        Return AddressLists().Item(Mailbox.PersonalList)
      End Get
    End Property
  End Class

  Public Class RDOAddressLists
    Private ReadOnly m_mailbox As Mailbox

    Friend Sub New(ByVal box As Mailbox)
      m_mailbox = box
    End Sub

    ''' <summary>The address list of that name, or Nothing.</summary>
    Default Public ReadOnly Property Item(ByVal name As String) As RDOAddressList
      Get
        Dim entries As List(Of MailboxEntry) = m_mailbox.GetList(name)
        If entries Is Nothing Then Return Nothing
        Return New RDOAddressList(entries)
      End Get
    End Property
  End Class

  Public Class RDOAddressList
    Public ReadOnly Property AddressEntries As RDOAddressEntries

    Friend Sub New(ByVal entries As List(Of MailboxEntry))
      AddressEntries = New RDOAddressEntries(entries)
    End Sub
  End Class

  Public Class RDOAddressEntries
    Private ReadOnly m_entries As List(Of MailboxEntry)

    Friend Sub New(ByVal entries As List(Of MailboxEntry))
      m_entries = entries
    End Sub

    Public ReadOnly Property Count As Integer
      Get
        Return m_entries.Count
      End Get
    End Property

    ''' <summary>The entry at a 1-based index.</summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As RDOAddressEntry
      Get
        Return New RDOAddressEntry(m_entries(index - 1))
      End Get
    End Property
  End Class

  Public Class RDOAddressEntry
    Private ReadOnly m_entry As MailboxEntry

    Friend Sub New(ByVal entry As MailboxEntry)
      m_entry = entry
    End Sub

    Public ReadOnly Property Name As String
      Get
        Return m_entry.Name
      End Get
    End Property

    Public ReadOnly Property FirstName As String
      Get
        Return m_entry.FirstName
      End Get
    End Property

    Public ReadOnly Property LastName As String
      Get
        Return m_entry.LastName
      End Get
    End Property

    ''' <summary>The SMTP address, also for Exchange (EX) users.</summary>
    Public ReadOnly Property SMTPAddress As String
      Get
        Return m_entry.SmtpAddress
      End Get
    End Property
  End Class

  Public Class RDOMail
    Public ReadOnly Property Recipients As RDORecipients

    Friend Sub New(ByVal box As Mailbox, ByVal item As Outlook.MailItem)
      Recipients = New RDORecipients(box, item.Recipients)
    End Sub
  End Class

  Public Class RDORecipients
    Private ReadOnly m_mailbox As Mailbox
    Private ReadOnly m_recipients As Outlook.Recipients

    Friend Sub New(ByVal box As Mailbox, ByVal recipients As Outlook.Recipients)
      m_mailbox = box
      m_recipients = recipients
    End Sub

    ''' <summary>The recipient at a 1-based index.</summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As RDORecipient
      Get
        Return New RDORecipient(m_mailbox, m_recipients.Item(index))
      End Get
    End Property
  End Class

  Public Class RDORecipient
    Private ReadOnly m_mailbox As Mailbox
    Private ReadOnly m_recipient As Outlook.Recipient

    Friend Sub New(ByVal box As Mailbox, ByVal recipient As Outlook.Recipient)
      m_mailbox = box
      m_recipient = recipient
    End Sub

    ''' <summary>The SMTP address; for an EX address, the one the mailbox knows for it.</summary>
    Public ReadOnly Property SMTPAddress As String
      Get
        Dim entry As Outlook.AddressEntry = m_recipient.AddressEntry
        If entry Is Nothing Then entry = m_mailbox.Resolve(m_recipient.Name)
        Return m_mailbox.SmtpAddressOf(entry)
      End Get
    End Property
  End Class

End Namespace
