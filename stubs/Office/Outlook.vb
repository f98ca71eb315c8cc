' Stand-in for Microsoft.Office.Interop.Outlook, the object model of Outlook (a host program): the
' items, windows and recipients the add-in reads and changes. The start program in stubs/Start fills
' it from its mailbox file and shows its windows; the events below are how it hears of changes.
Namespace Microsoft.Office.Interop.Outlook

  Public Enum OlBodyFormat
    olFormatUnspecified = 0
    olFormatPlain = 1
    olFormatHTML = 2
    olFormatRichText = 3
  End Enum

  Public Enum OlObjectClass
    olMail = 43
  End Enum

  Public Class Application
    Public ReadOnly Explorers As New List(Of Explorer)
    Private ReadOnly m_namespace As New [NameSpace]

    ''' <summary>The window that has the focus: an Explorer or an Inspector. Set by the host.</summary>
    Public Property ActiveWindow As Object

    ''' <summary>Finds the address entry for a typed recipient; set by the host.</summary>
    Public Property AddressResolver As Func(Of String, AddressEntry)

    ''' <summary>Raised when an inspector is asked to show itself.</summary>
    Public Event InspectorActivating(ByVal inspector As Inspector)
    ''' <summary>Raised after an item is sent.</summary>
    Public Event ItemSent(ByVal item As MailItem)

    Public Function ActiveInspector() As Inspector
      Return TryCast(ActiveWindow, Inspector)
    End Function

    Public Function ActiveExplorer() As Explorer
      If Explorers.Count = 0 Then Return Nothing
      Return Explorers(0)
    End Function

    Public Function GetNamespace(ByVal type As String) As [NameSpace]
      Return m_namespace
    End Function

    Public Function CreateMailItem() As MailItem
      Return New MailItem(Me)
    End Function

    Friend Sub OnInspectorActivating(ByVal inspector As Inspector)
      RaiseEvent InspectorActivating(inspector)
    End Sub

    Friend Sub OnItemSent(ByVal item As MailItem)
      RaiseEvent ItemSent(item)
    End Sub
  End Class

  Public Class [NameSpace]
    ''' <summary>The logged-on message store, which Redemption's session shares.</summary>
    Public Property MAPIOBJECT As Object
  End Class

  Public Class Explorer
    Public Property Application As Application
    Public Property Selection As New Selection
    ''' <summary>The reply being written in the reading pane, or Nothing.</summary>
    Public Property ActiveInlineResponse As Object
    ''' <summary>The Word document of the inline reply, or Nothing.</summary>
    Public Property ActiveInlineResponseWordEditor As Object
    Public Event SelectionChange()

    Public Sub New(ByVal app As Application)
      Application = app
      app.Explorers.Add(Me)
    End Sub

    Public Sub SetSelection(ByVal items As IEnumerable(Of Object))
      Selection = New Selection(items)
      RaiseEvent SelectionChange()
    End Sub
  End Class

  Public Class Selection
    Private ReadOnly m_items As New List(Of Object)

    Public Sub New()
    End Sub

    Public Sub New(ByVal items As IEnumerable(Of Object))
      m_items.AddRange(items)
    End Sub

    Public ReadOnly Property Count As Integer
      Get
        Return m_items.Count
      End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As Object
      Get
        Return m_items(index - 1)
      End Get
    End Property
  End Class

  Public Class Inspector
    Public Property Application As Application
    Public Property CurrentItem As Object
    ''' <summary>The Word document of the body; set by the window that shows the inspector.</summary>
    Public Property WordEditor As Object

    Public Sub New(ByVal app As Application, ByVal item As Object)
      Application = app
      CurrentItem = item
    End Sub

    Public Sub Activate()
      Application.OnInspectorActivating(Me)
      Application.ActiveWindow = Me
    End Sub
  End Class

  Public Class MailItem
    Private m_inspector As Inspector
    Public Property Application As Application
    Private m_subject As String = ""
    ''' <summary>The body as rich text (RTF) or plain text, as the host keeps it.</summary>
    Public Property Body As String = ""
    Public Property BodyFormat As OlBodyFormat = OlBodyFormat.olFormatRichText
    Public Property Sent As Boolean
    Public Property Sender As Recipient
    Public ReadOnly Property Recipients As Recipients
    Public Property MessageClass As String = "IPM.Note"

    ''' <summary>Raised after a property changes (its name, e.g. "Subject"): an open window shows the new value.</summary>
    Public Event PropertyChange(ByVal Name As String)
    Public Event Reply(ByVal Response As Object, ByRef Cancel As Boolean)
    Public Event ReplyAll(ByVal Response As Object, ByRef Cancel As Boolean)

    Public Sub New(ByVal app As Application)
      Application = app
      Recipients = New Recipients(app)
    End Sub

    Public Property Subject As String
      Get
        Return m_subject
      End Get
      Set(ByVal value As String)
        m_subject = value
        RaiseEvent PropertyChange("Subject")
      End Set
    End Property

    Public ReadOnly Property [Class] As OlObjectClass
      Get
        Return OlObjectClass.olMail
      End Get
    End Property

    Public Function GetInspector() As Inspector
      If m_inspector Is Nothing Then m_inspector = New Inspector(Application, Me)
      Return m_inspector
    End Function

    ''' <summary>Keeps the item; this store holds items in memory, so nothing more is needed.</summary>
    Public Sub Save()
    End Sub

    Public Sub Send()
      Sent = True
      Application.OnItemSent(Me)
    End Sub

    ''' <summary>
    ''' Builds the reply to the sender (or to everyone) with the quoted message below its "From:"
    ''' header, raises Reply or ReplyAll, and returns it, or Nothing when a handler cancels.
    ''' </summary>
    Public Function CreateReply(ByVal toAll As Boolean) As MailItem
      Dim response As New MailItem(Application)
      response.Subject = "RE: " & Subject
      response.BodyFormat = BodyFormat
      response.Body = vbLf & vbLf & "From: " & Sender.Name & " <" & Sender.Address & ">" & vbLf & "Subject: " & Subject & vbLf & vbLf & Body
      response.Recipients.Add(Sender.Address).AddressEntry = Sender.AddressEntry
      If toAll Then
        For i As Integer = 1 To Recipients.Count
          response.Recipients.Add(Recipients(i).Address).AddressEntry = Recipients(i).AddressEntry
        Next
      End If
      Dim cancel As Boolean = False
      If toAll Then
        RaiseEvent ReplyAll(response, cancel)
      Else
        RaiseEvent Reply(response, cancel)
      End If
      If cancel Then Return Nothing
      Return response
    End Function
  End Class

  Public Class Recipients
    Private ReadOnly m_app As Application
    Private ReadOnly m_items As New List(Of Recipient)

    Public Sub New(ByVal app As Application)
      m_app = app
    End Sub

    Public ReadOnly Property Count As Integer
      Get
        Return m_items.Count
      End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As Recipient
      Get
        Return m_items(index - 1)
      End Get
    End Property

    Public Function Add(ByVal name As String) As Recipient
      Dim r As New Recipient With {.Name = name}
      m_items.Add(r)
      Return r
    End Function

    Public Sub Clear()
      m_items.Clear()
    End Sub

    ''' <summary>Looks up each unresolved recipient in the address book; True when all resolve.</summary>
    Public Function ResolveAll() As Boolean
      Dim all As Boolean = True
      For Each r As Recipient In m_items
        If r.AddressEntry Is Nothing AndAlso m_app.AddressResolver IsNot Nothing Then r.AddressEntry = m_app.AddressResolver(r.Name)
        If r.AddressEntry Is Nothing Then all = False
      Next
      Return all
    End Function
  End Class

  Public Class Recipient
    Public Property Name As String
    Public Property AddressEntry As AddressEntry

    Public ReadOnly Property Address As String
      Get
        If AddressEntry Is Nothing Then Return Name
        Return AddressEntry.Address
      End Get
    End Property
  End Class

  Public Class AddressEntry
    Public Property Name As String
    ''' <summary>An SMTP address, or for Exchange ("EX") entries the X.500 address.</summary>
    Public Property Address As String
    Public Property Type As String = "SMTP"
  End Class

End Namespace
