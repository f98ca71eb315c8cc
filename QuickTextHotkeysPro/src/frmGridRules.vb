' Shows the hotkey entries kept in per-user settings, where each entry's values sit under keys
' ending in its 1-based number and HotkeyCount says how many exist. FillGrid rebuilds the grid
' from those settings, so entry n always lands in grid row n. Add, edit and double-click hand the
' work to GlobalShared and then enable GridRefreshTimer, whose tick refills the grid once
' GlobalShared.m_GridRefresh is set. Delete zeroes the numbers of selected rows, renumbers the
' kept entries' settings to 1..n and rewrites the count. A caller sets ShowRunSelected before the
' form loads and reads RunSelected after it closes.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Util
Imports ElnetoShared.CYSUtil

Public Class frmGridRules
  Inherits System.Windows.Forms.Form

  ''' <summary>
  ''' Read only in frmGridRules_Load, so it must be set before the form is shown; False hides the
  ''' Run button.
  ''' </summary>
  Public Property ShowRunSelected As Boolean
    Get
      Return m_ShowRunSelected
    End Get
    Set(ByVal value As Boolean)
      m_ShowRunSelected = value
    End Set
  End Property
  'UPGRADE_NOTE: Object m_frmRule may not be destroyed until it is explicitly set to Nothing. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
  Dim WithEvents m_frmRule As frmManageHotkeys
  Private m_ShowRunSelected As Boolean

  ''' <summary>
  ''' Holds the entry number chosen with Run; a caller reads it after the form closes, and 0 means
  ''' no entry was chosen.
  ''' </summary>
  Public Property RunSelected As Integer
    Get
      Return m_RunSelected
    End Get
    Set(ByVal value As Integer)
      m_RunSelected = value
    End Set
  End Property
  Private m_RunSelected As Integer = 0

  ''' <summary>
  ''' Resets the grid to the header row plus eight read-only columns, in the same order as the
  ''' tab-separated row string built in FillGrid. Column 0 holds the entry number that the edit,
  ''' delete and run handlers read back.
  ''' </summary>
  Private Sub InitializeGrid()
		'**************************************************************************
		'Build the grid.- grdHotkeys
		'**************************************************************************

		grdHotkeys.Clear(ClearFlags.All)
		' Leaving only the header row means each row added afterwards gets the index of its entry
		' number, which cmdDelete_Click relies on.
		grdHotkeys.Rows.Count = 1
		grdHotkeys.Cols.Count = 8

		'Set up response grid columns
		grdHotkeys.Cols(0).Caption = "Id"
		grdHotkeys.Cols(0).name = "Id"
		grdHotkeys.Cols(0).Visible = True
		grdHotkeys.Cols(0).DataType = GetType(Integer)
		grdHotkeys.Cols(0).Width = 25
		grdHotkeys.Cols(0).AllowEditing = False

		grdHotkeys.Cols(1).name = "Keystroke"
		grdHotkeys.Cols(1).Caption = "Keystroke"
		grdHotkeys.Cols(1).Visible = True
		grdHotkeys.Cols(1).Width = 80
		grdHotkeys.Cols(1).DataType = GetType(String)
		grdHotkeys.Cols(1).AllowEditing = False

		grdHotkeys.Cols(2).name = "Title"
		grdHotkeys.Cols(2).Caption = "Title"
		grdHotkeys.Cols(2).Visible = True
		grdHotkeys.Cols(2).Width = 120
		grdHotkeys.Cols(2).DataType = GetType(String)
		grdHotkeys.Cols(2).AllowEditing = False

		grdHotkeys.Cols(3).name = "Placement"
		grdHotkeys.Cols(3).Caption = "Placement"
		grdHotkeys.Cols(3).Visible = True
		grdHotkeys.Cols(3).Width = 100
		grdHotkeys.Cols(3).DataType = GetType(String)
		grdHotkeys.Cols(3).AllowEditing = False

		grdHotkeys.Cols(4).name = "Adopt Font"
		grdHotkeys.Cols(4).Caption = "Adopt Font"
		grdHotkeys.Cols(4).Visible = True
		grdHotkeys.Cols(4).Width = 60
		grdHotkeys.Cols(4).DataType = GetType(Boolean)
		grdHotkeys.Cols(4).AllowEditing = False

		grdHotkeys.Cols(5).name = "Button"
		grdHotkeys.Cols(5).Caption = "Button"
		grdHotkeys.Cols(5).Visible = True
		grdHotkeys.Cols(5).Width = 60
		grdHotkeys.Cols(5).DataType = GetType(Boolean)
		grdHotkeys.Cols(5).AllowEditing = False

		grdHotkeys.Cols(6).name = "Send Email"
		grdHotkeys.Cols(6).Caption = "Send Email"
		grdHotkeys.Cols(6).Visible = True
		grdHotkeys.Cols(6).Width = 60
		grdHotkeys.Cols(6).DataType = GetType(Boolean)
		grdHotkeys.Cols(6).AllowEditing = False

		grdHotkeys.Cols(7).name = "Text"
		grdHotkeys.Cols(7).Caption = "Text"
		grdHotkeys.Cols(7).Visible = True
		grdHotkeys.Cols(7).DataType = GetType(String)
		' The Text column fills the remaining width, which is why it has no Width of its own.
		grdHotkeys.ExtendLastCol = True
		grdHotkeys.Cols(7).AllowEditing = False

	End Sub

	Private Sub FillGrid()
		'**************************************************************************
		'Fill the grid.- grdHotkeys
		'**************************************************************************

		On Error GoTo ErrHandler

		' The grid is cleared here, so refills from the timer or from delete replace the rows
		' instead of appending to them.
		InitializeGrid()

		' A missing count gives "0", so the loop below runs no times and only the header row
		' remains. A stored value that is not a number raises an error, which goes to ErrHandler.
		Dim HotkeyCount As Integer = GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "HotkeyCount", "0")
		Dim iCount As Integer
		Dim strEntry As String
		Dim strPlacement As String
		Dim AdoptFont As Boolean
		Dim ToolbarButtonWanted As Boolean
		Dim SendEmailWanted As Boolean
		Dim strText As String
		Dim strKeystroke As String

		WriteToLog("FillGrid", "Retrieving " & HotkeyCount & " entries from profile " & YSUtil_GetAppTitle(), False)

		' Rows are added in number order, so entry iCount becomes grid row iCount.
		For iCount = 1 To HotkeyCount

			strKeystroke = GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "HotkeyKeystroke" & iCount, "F5")
			strEntry = GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "Title" & iCount, "Put Short Descriptive Title Here")
			strPlacement = GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "PlacementWanted" & iCount, "Current Position")
			' CBool accepts the stored "True" or "False"; any other text raises an error, and the
			' grid keeps only the rows added before it.
			AdoptFont = CBool(GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "AdoptFont" & iCount, "False"))
			ToolbarButtonWanted = CBool(GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "ToolbarButtonWanted" & iCount, "False"))
			SendEmailWanted = CBool(GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "SendEmailWanted" & iCount, "False"))
			strText = GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "TextToInsert" & iCount, "Place text to insert here")

			'Text was not being converted to a single line properly
			'When the summary grid was cleared the Text column would be empty
			'Added New method to convert text to a single line
			strText = RemoveExtraWhitespace(strText)

			' Logs through WriteToLog, which creates a new log object for each message.
			WriteToLog("FillGrid", "Retrieving QTH entry #" & iCount & ": " & strEntry, False)

			' The field order must match the columns from InitializeGrid, and the Booleans go in
			' as "True" or "False".
			grdHotkeys.AddItem(iCount & vbTab & strKeystroke & vbTab & strEntry & vbTab & strPlacement & vbTab & AdoptFont.ToString & vbTab & ToolbarButtonWanted.ToString & vbTab & SendEmailWanted.ToString & vbTab & strText)

		Next iCount

		' With no entries, nothing can be selected to edit or delete.
		If HotkeyCount = 0 Then
			'The grid is empty so the user's only option is to click the
			'Add button to add a new entry so disable the other buttons
			cmdEdit.Enabled = False
			cmdDelete.Enabled = False
		Else
			'Entries exist so enable all buttons so the user can edit or delete an entry
			cmdEdit.Enabled = True
			cmdDelete.Enabled = True
		End If
		Exit Sub
ErrHandler:
		YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxResult.Ok, "QuickTextHotkeysPro.FillGrid")
	End Sub

	''' <summary>
	''' Splits Page into lines with PopLine, drops empty lines and joins the cleaned lines, each
	''' followed by one space. For example, "a&lt;Tab&gt;b&lt;CR&gt;&lt;LF&gt;&lt;CR&gt;&lt;LF&gt;
	''' c" gives "a b", then an empty line that is skipped, then "c", so the result is "a b c ".
	''' Page is passed ByRef and is empty on return, so the caller's variable is consumed.
	''' </summary>
	Function RemoveExtraWhitespace(ByRef Page As String) As String

		Dim line As String
		Dim result_str As String

		result_str = ""

		Do While Page <> ""
			line = PopLine(Page)
			If line.Length > 0 Then
				result_str = result_str + RemoveExtraWhitespaceFromLine(line)
			End If
		Loop

		Return result_str

	End Function

	''' <summary>
	''' Turns tabs, CR, LF and backslashes into spaces, collapses runs of spaces and trims. A
	''' non-empty result gets one trailing space so that joined lines stay apart; for example "  x\y
	''' " becomes "x y ". A line that is all whitespace returns "".
	''' </summary>
	Function RemoveExtraWhitespaceFromLine(ByRef line As String) As String
		Dim result_str As String
		Dim crlf As String

		result_str = ""

		crlf = vbCrLf

		line = Replace(line, vbTab, " ")
		line = Replace(line, vbLf, " ")
		line = Replace(line, vbCr, " ")
		line = Replace(line, "\", " ")
		' A single Replace pass is not enough, because four spaces only become two, so it repeats
		' until no pair is left.
		Do While InStr(line, "  ") > 0
			line = Replace(line, "  ", " ")
		Loop

		line = line.Trim()
		If line.Length > 0 Then
			result_str = result_str + line
			result_str = result_str + " "
		End If

		Return result_str
	End Function

	''' <summary>
	''' Returns the text before the first CR, or before the first LF if there is no CR. It cuts that
	''' text and its break (CR, CR+LF or LF) off the front of page. With no break at all, the whole
	''' of page is returned and page becomes empty.
	''' </summary>
	Function PopLine(ByRef page As String) As String
		Dim lineFeedLoc As Integer
		Dim str As String

		lineFeedLoc = InStr(page, vbCr)
		If lineFeedLoc = 0 Then lineFeedLoc = InStr(page, vbLf)

		If lineFeedLoc = 0 Then
			str = page
			page = ""
		Else
			' InStr is 1-based, so lineFeedLoc - 1 characters come before the break.
			str = page.Substring(0, lineFeedLoc - 1)
			' When the CR is the last character, the Substring call throws; the error is ignored
			' and page then becomes empty.
			Try
				If page.Substring(lineFeedLoc, 1) = vbLf Then
					lineFeedLoc = lineFeedLoc + 1
				End If
			Catch
			End Try
			page = page.Substring(lineFeedLoc)
		End If

		Return str

	End Function

	Private Sub WriteToLog(ByRef functionName As String, ByRef msg As String, Optional ByRef forceIt As Boolean = False)
		Dim log As New ElnetoShared.CLog
		With log
			.SaveMessage("QuickTextHotkeysPro", functionName, msg, forceIt)
		End With
		log = Nothing
	End Sub

	''' <summary>
	''' Opens the entry whose number is in column 0 of the selected row; sender.RowSel is
	''' late-bound, which Option Strict Off permits.
	''' </summary>
	Private Sub grdHotkeys_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles grdHotkeys.DoubleClick

		On Error GoTo ErrHandler

		Dim lngRow As Integer

		lngRow = CInt(grdHotkeys(sender.RowSel, 0))

		' Keeps this form from staying above the window that LoadEdit opens.
		Me.TopMost = False

		QuickTextHotkeysPro.QuickTextHotkeysShared.GlobalShared.LoadEdit(lngRow)

		'Refresh grid in case the user changed or deleted an entry
		GridRefreshTimer.Enabled = True

		Exit Sub
ErrHandler:
		YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxResult.Ok, "QuickTextHotkeysPro.grdHotkeys.DoubleClick")

	End Sub

	Private Sub cmdAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAdd.Click
		On Error GoTo ErrHandler

		Me.TopMost = False

		' The grid refresh waits for the timer tick, which fills the grid only once the shared
		' refresh flag is set.
		QuickTextHotkeysPro.QuickTextHotkeysShared.GlobalShared.AddRule("", False)

		'Refresh grid in case the user added an entry
		GridRefreshTimer.Enabled = True

		Exit Sub
ErrHandler:
		YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxResult.Ok, "QuickTextHotkeysPro.cmdAdd_Click")

	End Sub

	Private Sub cmdEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEdit.Click
		On Error GoTo ErrHandler
		Dim lngRow As Integer

		Me.TopMost = False

		' Passes the entry number from column 0, not the grid row index.
		lngRow = CInt(grdHotkeys(grdHotkeys.RowSel, 0))

		QuickTextHotkeysPro.QuickTextHotkeysShared.GlobalShared.LoadEdit(lngRow)

		GridRefreshTimer.Enabled = True
		Exit Sub
ErrHandler:
		YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxResult.Ok, "QuickTextHotkeysPro.cmdEdit_Click")
	End Sub

	''' <summary>
	''' Works in two passes: selected rows get entry number 0, which no entry has, and then the
	''' settings of the entries that remain are copied down to the numbers 1..n. Rows 1..HotkeyCount
	''' must exist in the grid, since both passes index them directly.
	''' </summary>
	Private Sub cmdDelete_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDelete.Click
		Dim bSelected As Boolean
		On Error GoTo ErrHandler

		Dim iCount As Integer
		Dim strEntry As String
		Dim iSel As Integer
		Dim HotkeyCount As Integer = GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "HotkeyCount", "0")
		Dim iTestSel As Integer

		WriteToLog("cmdDelete", "Looking for row " & grdHotkeys.rowsel & " of " & HotkeyCount, False)

		' Walks the rows from HotkeyCount down to 1 and marks every selected row, so selecting
		' several rows deletes all of them.
		For iTestSel = HotkeyCount To 1 Step -1

			WriteToLog("cmdDelete", "Looking at row " & iTestSel & " of " & HotkeyCount, False)

			If grdHotkeys.rows(iTestSel).selected = True Then
				grdHotkeys(iTestSel, 0) = 0
				WriteToLog("cmdDelete", "Selected row = " & iTestSel, False)
			End If
		Next

		Dim iNewIdx As Integer = 1
		Dim iLooper As Integer = 1

		' For each old number, the entry is kept only if some row still shows that number in
		' column 0. Because iNewIdx never exceeds iCount, a copy only overwrites slots that have
		' already been read. For example, with 4 entries and row 2 selected, column 0 reads
		' 1,0,3,4, so entry 1 stays at 1, entry 3 moves to 2, entry 4 moves to 3, and the count
		' becomes 3.
		For iCount = 1 To HotkeyCount

			For iLooper = 1 To HotkeyCount
				'Determine whether the entry still exists in the grid

				iSel = grdHotkeys(iLooper, 0)
				If iCount = iSel Then
					bSelected = True
					Exit For
				End If
				' Reset after each row that does not match, so bSelected stays True only when the
				' search exited on a match.
				bSelected = False

			Next

			If bSelected = True Then
				' After the search exits on a match, iLooper is that row, so iSel equals iCount.
				iSel = grdHotkeys(iLooper, 0)
				strEntry = GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "Title" & iSel, "")
				SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "Title" & iNewIdx, strEntry)
				WriteToLog("cmdDelete", "Moving " & strEntry & " to row " & iSel, False)

				strEntry = GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "TextToInsert" & iSel, "")
				SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "TextToInsert" & iNewIdx, strEntry)

				strEntry = GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "RTFToInsert" & iSel, "")
				SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "RTFToInsert" & iNewIdx, strEntry)

				strEntry = GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "AdoptFont" & iSel, "False")
				SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "AdoptFont" & iNewIdx, strEntry)

				strEntry = GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "PlacementWanted" & iSel, "Current Position")
				SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "PlacementWanted" & iNewIdx, strEntry)


				strEntry = GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "ToolbarButtonWanted" & iSel, "False")
				SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "ToolbarButtonWanted" & iNewIdx, strEntry)

				strEntry = GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "SendEmailWanted" & iSel, "False")
				SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "SendEmailWanted" & iNewIdx, strEntry)

				strEntry = GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "PromptBeforeSend" & iSel, strEntry)
				SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "PromptBeforeSend" & iNewIdx, strEntry)

				strEntry = GetSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "HotkeyKeystroke" & iSel, "F5")
				SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "HotkeyKeystroke" & iNewIdx, strEntry)

				iNewIdx = iNewIdx + 1

			End If

		Next

		' FillGrid reads only up to this new count, so keys stored under higher numbers are no
		' longer shown.
		SaveSetting(YSUtil_GetAppTitle(), "QuickTextHotkeysPro", "HotkeyCount", CStr(iNewIdx - 1))

		' Rebuilding the grid makes row numbers and column 0 match 1..n again.
		FillGrid()

		Exit Sub
ErrHandler:
		YSUtil_MsgBox("Error occurred.  Reason: " & Err.Description, MsgBoxResult.Ok, "QuickTextHotkeysPro.cmdDelete_Click")
	End Sub

	Private Sub frmGridRules_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load

		' cmdRunRule stays visible only when the caller asked for it.
		If Not m_ShowRunSelected Then cmdRunRule.Visible = False

		YSUtil_SetTheme(Me)

		InitializeGrid()

		FillGrid()

	End Sub

	Private Sub cmdRunRule_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdRunRule.Click
		' RunSelected takes the rule number in column 0, not the grid row. Close sets it to 0,
		' which no rule uses, so 0 means nothing to run; so does Run with no rule row selected.
		If grdHotkeys.RowSel > 0 Then RunSelected = grdHotkeys(grdHotkeys.RowSel, 0)
		Me.Close()
	End Sub

	''' <summary>
	''' Closing with this button always reports that no entry was chosen.
	''' </summary>
	Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
		RunSelected = 0
		Me.Close()
	End Sub

	''' <summary>
	''' The grid is refilled only when the shared flag is True, and the flag is then cleared, so
	''' later ticks do nothing until it is set again. This handler never stops the timer.
	''' </summary>
	Private Sub GridRefreshTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles GridRefreshTimer.Tick
		If QuickTextHotkeysPro.QuickTextHotkeysShared.GlobalShared.m_GridRefresh = True Then
			FillGrid()
			QuickTextHotkeysPro.QuickTextHotkeysShared.GlobalShared.m_GridRefresh = False
		End If

	End Sub

End Class
