Imports ElnetoShared.CYSUtil
Imports QuickTextHotkeysPro.QuickTextHotkeysShared

''' <summary>
''' Asks for the name of a correspondent missing from the name list. On OK the name and address are
''' added to the list and the list file is saved; Cancel adds nothing.
''' </summary>
Public Class frmPromptForName
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The three boxes hold the values behind the Email, FirstName and LastName properties, which
    ''' cmdOK_Click reads back.
    ''' </summary>
    Friend WithEvents txtEmail As New TextBox
    Friend WithEvents txtFirstName As New TextBox
    Friend WithEvents txtLastName As New TextBox
    Friend WithEvents cmdOK As New Button
    Friend WithEvents cmdCancel As New Button

    Public Sub New()
        Text = "Quick Text Hotkeys Pro - Name Not Found"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(380, 140)
        Dim top As Integer = 12
        ' Each pass adds one label and its box, then moves down 28 pixels, so the rows sit at 12,
        ' 40 and 68, clear of the buttons at 104. Each label sits 3 pixels lower to line up with
        ' the box text.
        For Each field As KeyValuePair(Of String, TextBox) In New Dictionary(Of String, TextBox) From {
            {"Email:", txtEmail}, {"First Name:", txtFirstName}, {"Last Name:", txtLastName}}
            Controls.Add(New Label With {.Text = field.Key, .Location = New Point(12, top + 3), .AutoSize = True})
            field.Value.SetBounds(100, top, 268, 20)
            Controls.Add(field.Value)
            top += 28
        Next
        cmdOK.SetBounds(212, 104, 75, 24)
        cmdOK.Text = "OK"
        cmdCancel.SetBounds(293, 104, 75, 24)
        cmdCancel.Text = "Cancel"
        ' Only Cancel closes the form by itself; OK has no DialogResult, so the form stays open
        ' until cmdOK_Click sets one after saving.
        cmdCancel.DialogResult = DialogResult.Cancel
        Controls.AddRange(New Control() {cmdOK, cmdCancel})
        AcceptButton = cmdOK
        CancelButton = cmdCancel
    End Sub

    Public Property Email As String
        Get
            Return txtEmail.Text
        End Get
        Set(ByVal value As String)
            txtEmail.Text = value
        End Set
    End Property

    Public Property FirstName As String
        Get
            Return txtFirstName.Text
        End Get
        Set(ByVal value As String)
            txtFirstName.Text = value
        End Set
    End Property

    Public Property LastName As String
        Get
            Return txtLastName.Text
        End Get
        Set(ByVal value As String)
            txtLastName.Text = value
        End Set
    End Property

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        Dim rowNames As DataRow = GlobalShared.m_NamesTable.NewRow
        ' Both parts and the joined result are trimmed, so " Ann " with an empty last name gives
        ' "Ann", and two empty boxes give "".
        rowNames("Name") = (FirstName.Trim & " " & LastName.Trim).Trim
        rowNames("Email") = Email.Trim
        GlobalShared.m_NamesTable.Rows.Add(rowNames)

        ' The file name is appended straight to this folder path, so the folder is created first
        ' when it is missing.
        Dim XMLDataPath As String = YSUtil_GetAppDataFolder(False)
        If Not My.Computer.FileSystem.DirectoryExists(XMLDataPath) Then
            YSUtil_MakeFullPath(XMLDataPath)
        End If
        GlobalShared.SaveXMLNames(XMLDataPath & "QuickTextHotkeysProNameList.xml", GlobalShared.m_NamesTable)
        ' This is set last, so if saving throws, the dialog stays open, though the row is already
        ' in m_NamesTable.
        DialogResult = DialogResult.OK
    End Sub

End Class
