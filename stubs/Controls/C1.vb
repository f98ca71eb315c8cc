' Stand-in for ComponentOne WinForms controls (C1.Win.C1FlexGrid, C1.Win.C1Input, C1.Win.C1Sizer,
' C1.Win.C1Command, C1.Win.C1SuperTooltip) : only the members that frmGridRules, frmManageHotkeys,
' frmChooseHotkey and UC1 (with their Designer files) use. Each control is a subclass of the ordinary
' WinForms control; styling properties are plain auto-properties. C1FlexGrid is a working grid built
' on DataGridView.

Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace C1.Win.C1FlexGrid

  Public Enum AutoSearchEnum
    FromCursor
  End Enum

  Public Enum KeyActionEnum
    MoveAcross
  End Enum

  <Flags()> Public Enum ScrollFlags
    AlwaysVisible = 1
  End Enum

  Public Enum SelectionModeEnum
    ListBox
  End Enum

  Public Enum VisualStyle
    Office2007Blue
  End Enum

  <Flags()> Public Enum ClearFlags
    All = 7
  End Enum

  ''' <summary>
  ''' A grid whose row 0 is the header row (the captions of the columns) and whose rows 1 .. Count-1
  ''' hold the data. The cells are kept here and shown through the DataGridView it inherits: data
  ''' row r is DataGridView row r-1, and the column captions are its column headers.
  ''' </summary>
  Public Class C1FlexGrid
    Inherits DataGridView

    Private ReadOnly m_rows As RowCollection
    Private ReadOnly m_cols As ColumnCollection
    ' Data rows only (grid row r is m_data(r - 1)); each array has one value per column.
    Friend ReadOnly m_data As New List(Of Object())
    Private m_selectionMode As SelectionModeEnum = SelectionModeEnum.ListBox
    Private m_extendLastCol As Boolean
    Private m_updating As Boolean
    ' Rows.Count is 0 (no header row either) only after it was set to 0.
    Friend m_hasHeader As Boolean = True

    Public Sub New()
      MyBase.New()
      m_rows = New RowCollection(Me)
      m_cols = New ColumnCollection(Me)
      MyBase.AllowUserToAddRows = False
      MyBase.AllowUserToDeleteRows = False
      MyBase.AllowUserToOrderColumns = False
      MyBase.AllowUserToResizeRows = False
      MyBase.RowHeadersVisible = False
      MyBase.SelectionMode = DataGridViewSelectionMode.FullRowSelect
      MyBase.MultiSelect = True
    End Sub

    Public Property AutoSearch As AutoSearchEnum
    Public Property ColumnInfo As String
    Public Property KeyActionTab As KeyActionEnum
    Public Property ScrollOptions As ScrollFlags
    Public Property ShowCellLabels As Boolean
    Public Property StyleInfo As String
    Public Property VisualStyle As VisualStyle

    ''' <summary>ListBox: clicking a row selects it, Ctrl-click adds or removes rows.</summary>
    Public Shadows Property SelectionMode As SelectionModeEnum
      Get
        Return m_selectionMode
      End Get
      Set(ByVal value As SelectionModeEnum)
        m_selectionMode = value
        MyBase.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        MyBase.MultiSelect = (value = SelectionModeEnum.ListBox)
      End Set
    End Property

    ''' <summary>The last visible column takes up the width left over.</summary>
    Public Property ExtendLastCol As Boolean
      Get
        Return m_extendLastCol
      End Get
      Set(ByVal value As Boolean)
        m_extendLastCol = value
        ApplyExtendLastCol()
      End Set
    End Property

    Public Shadows ReadOnly Property Rows As RowCollection
      Get
        Return m_rows
      End Get
    End Property

    Public ReadOnly Property Cols As ColumnCollection
      Get
        Return m_cols
      End Get
    End Property

    ''' <summary>Row 0 gives the column caption; other rows give the stored cell value.</summary>
    Default Public Shadows Property Item(ByVal row As Integer, ByVal col As Integer) As Object
      Get
        CheckCell(row, col)
        If row = 0 Then Return m_cols(col).Caption
        Return m_data(row - 1)(col)
      End Get
      Set(ByVal value As Object)
        CheckCell(row, col)
        If row = 0 Then
          m_cols(col).Caption = If(value Is Nothing, "", CStr(value))
          Return
        End If
        Dim stored As Object = Util.CellValueConverter.ConvertTo(value, m_cols(col).DataType)
        m_data(row - 1)(col) = stored
        ShowCell(row - 1, col)
      End Set
    End Property

    ''' <summary>
    ''' The row the cursor is on (the row last clicked; the first data row once rows are added), or
    ''' -1 when there is none. Rows added by code are not selected.
    ''' </summary>
    Public Property RowSel As Integer
      Get
        Dim cell As DataGridViewCell = MyBase.CurrentCell
        If cell IsNot Nothing AndAlso cell.RowIndex >= 0 Then Return cell.RowIndex + 1
        If MyBase.SelectedRows.Count > 0 Then Return MyBase.SelectedRows(0).Index + 1
        Return -1
      End Get
      Set(ByVal value As Integer)
        If value < 1 OrElse value > m_data.Count Then
          MyBase.CurrentCell = Nothing
          Return
        End If
        For c As Integer = 0 To MyBase.Columns.Count - 1
          If MyBase.Columns(c).Visible Then
            MyBase.CurrentCell = MyBase.Rows(value - 1).Cells(c)
            Exit For
          End If
        Next
      End Set
    End Property

    ''' <summary>Clears the captions and every cell; the numbers of rows and columns stay.</summary>
    Public Sub Clear(ByVal flags As ClearFlags)
      If (flags And ClearFlags.All) = 0 Then Return
      For Each column As Column In m_cols.m_list
        column.Caption = ""
      Next
      For r As Integer = 0 To m_data.Count - 1
        For c As Integer = 0 To m_data(r).Length - 1
          m_data(r)(c) = Nothing
          ShowCell(r, c)
        Next
      Next
    End Sub

    ''' <summary>Appends a row; the text is split on tabs, one piece per column from column 0.</summary>
    Public Sub AddItem(ByVal item As String)
      Dim values(m_cols.Count - 1) As Object
      Dim parts() As String = If(item, "").Split(ControlChars.Tab)
      For c As Integer = 0 To Math.Min(parts.Length, values.Length) - 1
        values(c) = Util.CellValueConverter.ConvertTo(parts(c), m_cols(c).DataType)
      Next
      m_hasHeader = True
      m_data.Add(values)
      If MyBase.Columns.Count > 0 Then
        m_updating = True
        Try
          AddViewRow(values)
        Finally
          m_updating = False
        End Try
      End If
    End Sub

    ' A row added by code starts unselected (the DataGridView selects the first row it gets).
    Private Sub AddViewRow(ByVal values() As Object)
      Dim index As Integer = MyBase.Rows.Add(values)
      If MyBase.Rows(index).Selected Then MyBase.Rows(index).Selected = False
    End Sub

    Private Sub CheckCell(ByVal row As Integer, ByVal col As Integer)
      If row < 0 OrElse row >= m_rows.Count Then Throw New IndexOutOfRangeException("Row index " & row & " is out of range.")
      If col < 0 OrElse col >= m_cols.Count Then Throw New IndexOutOfRangeException("Column index " & col & " is out of range.")
    End Sub

    Friend Sub ShowCell(ByVal dataRow As Integer, ByVal col As Integer)
      If dataRow >= MyBase.Rows.Count OrElse col >= MyBase.Columns.Count Then Return
      m_updating = True
      Try
        MyBase.Rows(dataRow).Cells(col).Value = m_data(dataRow)(col)
      Finally
        m_updating = False
      End Try
    End Sub

    Friend Sub SetRowCount(ByVal count As Integer)
      If count < 0 Then count = 0
      m_hasHeader = (count > 0)
      Dim dataCount As Integer = Math.Max(count - 1, 0)
      ' Removing rows must not select others: the rows that stay keep their selection.
      Dim kept As New List(Of Integer)
      For Each view As DataGridViewRow In MyBase.SelectedRows
        If view.Index < dataCount Then kept.Add(view.Index)
      Next
      m_updating = True
      Try
        Do While m_data.Count > dataCount
          m_data.RemoveAt(m_data.Count - 1)
          If MyBase.Rows.Count > m_data.Count Then MyBase.Rows.RemoveAt(MyBase.Rows.Count - 1)
        Loop
        Do While m_data.Count < dataCount
          Dim values(m_cols.Count - 1) As Object
          m_data.Add(values)
          If MyBase.Columns.Count > 0 Then AddViewRow(values)
        Loop
        For r As Integer = 0 To MyBase.Rows.Count - 1
          Dim wanted As Boolean = kept.Contains(r)
          If MyBase.Rows(r).Selected <> wanted Then MyBase.Rows(r).Selected = wanted
        Next
      Finally
        m_updating = False
      End Try
    End Sub

    Friend Sub SetColCount(ByVal count As Integer)
      If count < 0 Then count = 0
      For r As Integer = 0 To m_data.Count - 1
        Dim values() As Object = m_data(r)
        ReDim Preserve values(count - 1)
        m_data(r) = values
      Next
      m_updating = True
      Try
        Do While MyBase.Columns.Count > count
          MyBase.Columns.RemoveAt(MyBase.Columns.Count - 1)
        Loop
        Do While MyBase.Columns.Count < count
          Dim view As New DataGridViewTextBoxColumn()
          view.SortMode = DataGridViewColumnSortMode.NotSortable
          MyBase.Columns.Add(view)
          m_cols(MyBase.Columns.Count - 1).ApplyTo(view)
        Loop
        ' Rows that were kept while there were no columns to show them are shown now.
        If count > 0 Then
          Do While MyBase.Rows.Count < m_data.Count
            AddViewRow(m_data(MyBase.Rows.Count))
          Loop
        End If
      Finally
        m_updating = False
      End Try
      ApplyExtendLastCol()
    End Sub

    Friend Function ViewColumn(ByVal index As Integer) As DataGridViewColumn
      If index < 0 OrElse index >= MyBase.Columns.Count Then Return Nothing
      Return MyBase.Columns(index)
    End Function

    Friend Function ViewRow(ByVal dataRow As Integer) As DataGridViewRow
      If dataRow < 0 OrElse dataRow >= MyBase.Rows.Count Then Return Nothing
      Return MyBase.Rows(dataRow)
    End Function

    Friend Sub ApplyExtendLastCol()
      Dim last As Integer = -1
      For c As Integer = 0 To MyBase.Columns.Count - 1
        If MyBase.Columns(c).Visible Then last = c
      Next
      For c As Integer = 0 To MyBase.Columns.Count - 1
        Dim mode As DataGridViewAutoSizeColumnMode = DataGridViewAutoSizeColumnMode.NotSet
        If m_extendLastCol AndAlso c = last Then mode = DataGridViewAutoSizeColumnMode.Fill
        If MyBase.Columns(c).AutoSizeMode <> mode Then MyBase.Columns(c).AutoSizeMode = mode
      Next
    End Sub

    ' A value typed into an editable cell is kept, converted to the column's type.
    Protected Overrides Sub OnCellValueChanged(ByVal e As DataGridViewCellEventArgs)
      If Not m_updating AndAlso e.RowIndex >= 0 AndAlso e.RowIndex < m_data.Count AndAlso e.ColumnIndex >= 0 AndAlso e.ColumnIndex < m_cols.Count Then
        m_data(e.RowIndex)(e.ColumnIndex) = Util.CellValueConverter.ConvertTo(MyBase.Rows(e.RowIndex).Cells(e.ColumnIndex).Value, m_cols(e.ColumnIndex).DataType)
      End If
      MyBase.OnCellValueChanged(e)
    End Sub

    ' A cell that cannot be shown is left as it is, without the DataGridView's error dialog.
    Protected Overrides Sub OnDataError(ByVal displayErrorDialogIfNoHandler As Boolean, ByVal e As DataGridViewDataErrorEventArgs)
      e.ThrowException = False
      MyBase.OnDataError(False, e)
    End Sub

  End Class

  ''' <summary>The rows of a C1FlexGrid; row 0 is the header row.</summary>
  Public Class RowCollection
    Private ReadOnly m_grid As C1FlexGrid

    Friend Sub New(ByVal grid As C1FlexGrid)
      m_grid = grid
    End Sub

    ''' <summary>The header row plus the data rows.</summary>
    Public Property Count As Integer
      Get
        Return If(m_grid.m_hasHeader, m_grid.m_data.Count + 1, 0)
      End Get
      Set(ByVal value As Integer)
        m_grid.SetRowCount(value)
      End Set
    End Property

    ''' <summary>Height of the rows in pixels.</summary>
    Public Property DefaultSize As Integer
      Get
        Return m_grid.RowTemplate.Height
      End Get
      Set(ByVal value As Integer)
        m_grid.RowTemplate.Height = value
      End Set
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As Row
      Get
        If index < 0 OrElse index >= Count Then Throw New IndexOutOfRangeException("Row index " & index & " is out of range.")
        Return New Row(m_grid, index)
      End Get
    End Property
  End Class

  ''' <summary>One row of a C1FlexGrid.</summary>
  Public Class Row
    Private ReadOnly m_grid As C1FlexGrid
    Private ReadOnly m_index As Integer

    Friend Sub New(ByVal grid As C1FlexGrid, ByVal index As Integer)
      m_grid = grid
      m_index = index
    End Sub

    ''' <summary>Whether the row is selected; the header row never is.</summary>
    Public Property Selected As Boolean
      Get
        Dim view As DataGridViewRow = m_grid.ViewRow(m_index - 1)
        Return view IsNot Nothing AndAlso view.Selected
      End Get
      Set(ByVal value As Boolean)
        Dim view As DataGridViewRow = m_grid.ViewRow(m_index - 1)
        If view IsNot Nothing Then view.Selected = value
      End Set
    End Property
  End Class

  ''' <summary>The columns of a C1FlexGrid.</summary>
  Public Class ColumnCollection
    Private ReadOnly m_grid As C1FlexGrid
    Friend ReadOnly m_list As New List(Of Column)

    Friend Sub New(ByVal grid As C1FlexGrid)
      m_grid = grid
    End Sub

    Public Property Count As Integer
      Get
        Return m_list.Count
      End Get
      Set(ByVal value As Integer)
        If value < 0 Then value = 0
        Do While m_list.Count > value
          m_list.RemoveAt(m_list.Count - 1)
        Loop
        Do While m_list.Count < value
          m_list.Add(New Column(m_grid, m_list.Count))
        Loop
        m_grid.SetColCount(value)
      End Set
    End Property

    Default Public ReadOnly Property Item(ByVal index As Integer) As Column
      Get
        Return m_list(index)
      End Get
    End Property
  End Class

  ''' <summary>One column of a C1FlexGrid; its caption is shown in the header row.</summary>
  Public Class Column
    Private ReadOnly m_grid As C1FlexGrid
    Private ReadOnly m_index As Integer
    Private m_caption As String = ""
    Private m_name As String = ""
    Private m_visible As Boolean = True
    Private m_dataType As Type
    Private m_width As Integer = -1
    Private m_allowEditing As Boolean = True

    Friend Sub New(ByVal grid As C1FlexGrid, ByVal index As Integer)
      m_grid = grid
      m_index = index
    End Sub

    Public Property Caption As String
      Get
        Return m_caption
      End Get
      Set(ByVal value As String)
        m_caption = If(value, "")
        Apply()
      End Set
    End Property

    Public Property Name As String
      Get
        Return m_name
      End Get
      Set(ByVal value As String)
        m_name = If(value, "")
        Apply()
      End Set
    End Property

    Public Property Visible As Boolean
      Get
        Return m_visible
      End Get
      Set(ByVal value As Boolean)
        m_visible = value
        Apply()
        m_grid.ApplyExtendLastCol()
      End Set
    End Property

    ''' <summary>Values put into the column are converted to this type (Nothing keeps them as given).</summary>
    Public Property DataType As Type
      Get
        Return m_dataType
      End Get
      Set(ByVal value As Type)
        m_dataType = value
        For r As Integer = 0 To m_grid.m_data.Count - 1
          Dim values() As Object = m_grid.m_data(r)
          If m_index < values.Length Then
            values(m_index) = Util.CellValueConverter.ConvertTo(values(m_index), value)
            m_grid.ShowCell(r, m_index)
          End If
        Next
        Apply()
      End Set
    End Property

    ''' <summary>Width in pixels; -1 is the default width.</summary>
    Public Property Width As Integer
      Get
        Return m_width
      End Get
      Set(ByVal value As Integer)
        m_width = value
        Apply()
      End Set
    End Property

    Public Property AllowEditing As Boolean
      Get
        Return m_allowEditing
      End Get
      Set(ByVal value As Boolean)
        m_allowEditing = value
        Apply()
      End Set
    End Property

    Private Sub Apply()
      Dim view As DataGridViewColumn = m_grid.ViewColumn(m_index)
      If view IsNot Nothing Then ApplyTo(view)
    End Sub

    Friend Sub ApplyTo(ByVal view As DataGridViewColumn)
      view.HeaderText = m_caption
      view.Name = m_name
      view.Visible = m_visible
      view.ReadOnly = Not m_allowEditing
      If m_width >= 0 Then view.Width = Math.Max(m_width, view.MinimumWidth)
    End Sub
  End Class

End Namespace

Namespace C1.Win.C1FlexGrid.Util

  ''' <summary>Converts a value put into a grid cell to the column's data type.</summary>
  Public NotInheritable Class CellValueConverter
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Nothing as type keeps the value; an empty text becomes Nothing in a column that is not
    ''' String; a value that cannot be converted is kept as given.
    ''' </summary>
    Public Shared Function ConvertTo(ByVal value As Object, ByVal dataType As Type) As Object
      If dataType Is Nothing OrElse value Is Nothing OrElse TypeOf value Is DBNull Then Return value
      If dataType.IsInstanceOfType(value) Then Return value
      If TypeOf value Is String AndAlso CStr(value) = "" Then Return Nothing
      Try
        Return CTypeDynamic(value, dataType)
      Catch ex As Exception
        Return value
      End Try
    End Function
  End Class

End Namespace

Namespace C1.Win.C1Input

  Public Enum VisualStyle
    Office2007Blue
    Office2010Blue
  End Enum

  Public Enum DropDownStyle
    DropDownList
  End Enum

  Public Class C1Button
    Inherits Button
    Implements ISupportInitialize

    Public Property VisualStyle As VisualStyle
    Public Property VisualStyleBaseStyle As VisualStyle

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
    End Sub
  End Class

  Public Class C1TextBox
    Inherits TextBox
    Implements ISupportInitialize

    Public Property VisualStyle As VisualStyle
    Public Property VisualStyleBaseStyle As VisualStyle

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
    End Sub
  End Class

  ''' <summary>
  ''' An editable combo box (the ComboBox underneath always has the DropDown style, so Text can be
  ''' set to anything); SelectedItemChanged is raised when another item becomes the selected one.
  ''' </summary>
  Public Class C1ComboBox
    Inherits ComboBox
    Implements ISupportInitialize

    Private m_lastItem As Object

    Public Event SelectedItemChanged As EventHandler

    Public Sub New()
      MyBase.New()
      MyBase.DropDownStyle = ComboBoxStyle.DropDown
    End Sub

    Public Property AllowSpinLoop As Boolean
    Public Shadows Property DropDownStyle As DropDownStyle
    Public Property GapHeight As Integer
    Public Property ImagePadding As Padding
    Public Property ImageTransparentColor As Color
    Public Property InitialSelectedIndex As Integer
    Public Property ItemsDisplayMember As String
    Public Property ItemsValueMember As String
    Public Property TextDetached As Boolean

    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
      MyBase.OnSelectedIndexChanged(e)
      Dim item As Object = MyBase.SelectedItem
      If Not Object.Equals(item, m_lastItem) Then
        m_lastItem = item
        RaiseEvent SelectedItemChanged(Me, EventArgs.Empty)
      End If
    End Sub

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
    End Sub
  End Class

End Namespace

Namespace C1.Win.C1Sizer

  ''' <summary>Resizes the controls of a form with it; here it only records what the Designer sets.</summary>
  Public Class C1SizerLight
    Inherits Component
    Implements ISupportInitialize

    Public Sub New(ByVal container As IContainer)
      MyBase.New()
      If container IsNot Nothing Then container.Add(Me)
    End Sub

    Public Property Enabled As Boolean
    Public Property ResizeFonts As Boolean

    Public Sub SetAutoResize(ByVal form As Form, ByVal autoResize As Boolean)
    End Sub

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
    End Sub
  End Class

End Namespace

Namespace C1.Win.C1Command

  Public Enum TabStyleEnum
    Office2007
  End Enum

  Public Enum VisualStyle
    Office2010Blue
  End Enum

  Public Class C1DockingTab
    Inherits TabControl
    Implements ISupportInitialize

    Public Property TabsSpacing As Integer
    Public Property TabStyle As TabStyleEnum
    Public Property TabTextAlignment As StringAlignment
    Public Property VisualStyle As VisualStyle
    Public Property VisualStyleBase As VisualStyle

    Public Sub BeginInit() Implements ISupportInitialize.BeginInit
    End Sub

    Public Sub EndInit() Implements ISupportInitialize.EndInit
    End Sub
  End Class

  Public Class C1DockingTabPage
    Inherits TabPage

    Public Property CaptionText As String
  End Class

End Namespace

Namespace C1.Win.C1SuperTooltip

  Public Class C1SuperLabel
    Inherits Label
  End Class

End Namespace
