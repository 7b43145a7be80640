' Stand-in for DevExpress (not available here): the pivot grid (XtraPivotGrid). It sums a DataTable's
' data fields by its row and column fields and shows the result in a DataGridView (Grid): first one
' column per row field, then one column per column-field value per data field ("data columns").
Imports System.ComponentModel
Imports System.Data
Imports DevExpress.Utils

Namespace DevExpress.XtraPivotGrid
Public Enum PivotArea
	RowArea
	ColumnArea
	FilterArea
	DataArea
End Enum

Public Class PivotGridField
	Inherits Component
	Public Property Area As PivotArea = PivotArea.FilterArea
	Public Property AreaIndex As Integer
	Public Property Caption As String = ""
	Public Property FieldName As String = ""
	Public Property Name As String = ""
	Friend Pivot As PivotGridControl
	Private m_Visible As Boolean = True

	''' <summary>Hiding or showing a field lays out the pivot grid that it was shown in again.</summary>
	Public Property Visible As Boolean
		Get
			Return m_Visible
		End Get
		Set(value As Boolean)
			If value = m_Visible Then Return
			m_Visible = value
			Pivot?.RefreshData()
		End Set
	End Property
	Public ReadOnly Property CellFormat As New FormatInfo
End Class

Public Class PivotGridOptionsChartDataSource
	Public Property ProvideDataByColumns As Boolean = True
	Public Property SelectionOnly As Boolean = True
End Class

Public Class PivotGridOptionsCustomization
	Public Property AllowCustomizationForm As Boolean = True
	Public Property AllowEdit As Boolean = True
	Public Property AllowDrag As Boolean = True
	Public Property AllowDragInCustomizationForm As Boolean = True
	Public Property AllowFilter As Boolean = True
End Class

Public Class PivotGridOptionsSelection
	Public Property MultiSelect As Boolean = True
	Public Property MaxHeight As Integer = -1
End Class

Public Class PivotGridOptionsPrint
	Public Property PrintColumnHeaders As DefaultBoolean = DefaultBoolean.Default
	Public Property PrintDataHeaders As DefaultBoolean = DefaultBoolean.Default
	Public Property PrintFilterHeaders As DefaultBoolean = DefaultBoolean.Default
	Public Property PrintHorzLines As DefaultBoolean = DefaultBoolean.Default
	Public Property PrintRowHeaders As DefaultBoolean = DefaultBoolean.Default
End Class

''' <summary>A data cell: ColumnIndex = data column, RowIndex = row.</summary>
Public Class PivotCellEventArgs
	Inherits EventArgs
	Private ReadOnly m_Pivot As PivotGridControl

	Friend Sub New(pivot As PivotGridControl, columnIndex As Integer, rowIndex As Integer)
		m_Pivot = pivot
		Me.ColumnIndex = columnIndex
		Me.RowIndex = rowIndex
		DataField = pivot.DataFieldAt(columnIndex)
		Value = pivot.ValueAt(columnIndex, rowIndex)
	End Sub

	Public ReadOnly Property ColumnIndex As Integer
	Public ReadOnly Property RowIndex As Integer
	Public ReadOnly Property DataField As PivotGridField
	Public ReadOnly Property Value As Object

	''' <summary>The source rows summed into this cell.</summary>
	Public Function CreateDrillDownDataSource() As PivotDrillDownDataSource
		Return m_Pivot.DrillDown(ColumnIndex, RowIndex)
	End Function
End Class

Public Class PivotCellDisplayTextEventArgs
	Inherits PivotCellEventArgs

	Friend Sub New(pivot As PivotGridControl, columnIndex As Integer, rowIndex As Integer)
		MyBase.New(pivot, columnIndex, rowIndex)
	End Sub

	Public Property DisplayText As String
End Class

Public Class PivotCustomDrawCellEventArgs
	Inherits PivotCellEventArgs

	Friend Sub New(pivot As PivotGridControl, columnIndex As Integer, rowIndex As Integer)
		MyBase.New(pivot, columnIndex, rowIndex)
	End Sub

	Public ReadOnly Property Appearance As New AppearanceObject
End Class

''' <summary>Source rows of a cell; its item properties are the source table's columns.</summary>
Public Class PivotDrillDownDataSource
	Implements ITypedList
	Private ReadOnly m_Table As DataTable
	Private ReadOnly m_Rows As List(Of DataRow)

	Friend Sub New(table As DataTable, rows As List(Of DataRow))
		m_Table = table
		m_Rows = rows
	End Sub

	Public ReadOnly Property RowCount As Integer
		Get
			Return m_Rows.Count
		End Get
	End Property

	Public Function GetValue(rowIndex As Integer, fieldName As String) As Object
		Return m_Rows(rowIndex)(fieldName)
	End Function

	Public Function GetItemProperties(listAccessors As PropertyDescriptor()) As PropertyDescriptorCollection Implements ITypedList.GetItemProperties
		If m_Table Is Nothing Then Return New PropertyDescriptorCollection(Nothing)
		Return DirectCast(New DataView(m_Table), ITypedList).GetItemProperties(listAccessors)
	End Function

	Public Function GetListName(listAccessors As PropertyDescriptor()) As String Implements ITypedList.GetListName
		Return If(m_Table?.TableName, "")
	End Function
End Class

Public Class PivotGridCells
	Private ReadOnly m_Pivot As PivotGridControl

	Friend Sub New(pivot As PivotGridControl)
		m_Pivot = pivot
	End Sub

	''' <summary>X = data column index, Y = row index. Setting it raises FocusedCellChanged.</summary>
	Public Property FocusedCell As Point
		Get
			Return m_Pivot.FocusCell
		End Get
		Set(value As Point)
			m_Pivot.SetFocus(value, True)
		End Set
	End Property

	Public Function GetFocusedCellInfo() As PivotCellEventArgs
		Return GetCellInfo(FocusedCell.X, FocusedCell.Y)
	End Function

	Public Function GetCellInfo(columnIndex As Integer, rowIndex As Integer) As PivotCellEventArgs
		Return New PivotCellEventArgs(m_Pivot, columnIndex, rowIndex)
	End Function
End Class

Public Class PivotGridControl
	Inherits Control
	Implements ISupportInitialize
	Private m_Table As DataTable
	Private m_Source As Object
	Private m_Building As Boolean
	Private m_RowFields As New List(Of PivotGridField)
	Private m_ColumnFields As New List(Of PivotGridField)
	Private m_DataFields As New List(Of PivotGridField)
	Private m_ColumnKeys As New List(Of Object())
	Private m_Values(-1, -1) As Object
	Private m_RowKeys As New List(Of Object())
	Friend FocusCell As Point
	''' <summary>
	''' A plain list, unlike DevExpress's PivotGridFieldCollection. Adding a field here does not
	''' attach it to this grid, so its Visible setter refreshes nothing until the next RefreshData
	''' sets its Pivot.
	''' </summary>
	Public ReadOnly Property Fields As New List(Of PivotGridField)
	Public ReadOnly Property Cells As PivotGridCells
	Public ReadOnly Property OptionsChartDataSource As New PivotGridOptionsChartDataSource
	Public ReadOnly Property OptionsCustomization As New PivotGridOptionsCustomization
	Public ReadOnly Property OptionsSelection As New PivotGridOptionsSelection
	Public ReadOnly Property OptionsPrint As New PivotGridOptionsPrint
	''' <summary>Shows the result: the row-field columns, then the data columns (text and fore colour as drawn).</summary>
	Public ReadOnly Property Grid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False,
		.AllowUserToDeleteRows = False, .RowHeadersVisible = False, .SelectionMode = DataGridViewSelectionMode.CellSelect,
		.BackgroundColor = SystemColors.Window}
	Public Event CustomCellDisplayText As EventHandler(Of PivotCellDisplayTextEventArgs)
	Public Event CustomDrawCell As EventHandler(Of PivotCustomDrawCellEventArgs)
	Public Event FocusedCellChanged As EventHandler

	Public Sub New()
		Cells = New PivotGridCells(Me)
		Controls.Add(Grid)
		AddHandler Grid.CurrentCellChanged, AddressOf GridCellChanged
	End Sub

	Public Property DataSource As Object
		Get
			Return m_Source
		End Get
		Set(value As Object)
			m_Source = value
			RefreshData()
		End Set
	End Property

	Friend ReadOnly Property DataColumnCount As Integer
		Get
			Return m_ColumnKeys.Count * m_DataFields.Count
		End Get
	End Property

	Friend Function DataFieldAt(x As Integer) As PivotGridField
		Return If(x >= 0 AndAlso x < DataColumnCount, m_DataFields(x Mod m_DataFields.Count), Nothing)
	End Function

	Friend Function ValueAt(x As Integer, y As Integer) As Object
		Return If(x >= 0 AndAlso x < DataColumnCount AndAlso y >= 0 AndAlso y < m_RowKeys.Count, m_Values(y, x), Nothing)
	End Function

	Friend Function DrillDown(x As Integer, y As Integer) As PivotDrillDownDataSource
		Dim rows As New List(Of DataRow)
		If m_Table IsNot Nothing AndAlso x >= 0 AndAlso x < DataColumnCount AndAlso y >= 0 AndAlso y < m_RowKeys.Count Then
			Dim rowKey = KeyText(m_RowKeys(y)), colKey = KeyText(m_ColumnKeys(x \ m_DataFields.Count))
			For Each r As DataRow In m_Table.Rows
				If r.RowState <> DataRowState.Deleted AndAlso KeyText(KeyOf(r, m_RowFields)) = rowKey AndAlso KeyText(KeyOf(r, m_ColumnFields)) = colKey Then rows.Add(r)
			Next
		End If
		Return New PivotDrillDownDataSource(m_Table, rows)
	End Function

	Private Shared Function KeyOf(r As DataRow, fields As List(Of PivotGridField)) As Object()
		Return fields.Select(Function(f) r(f.FieldName)).ToArray()
	End Function

	Private Shared Function KeyText(key As Object()) As String
		Return String.Join(ChrW(1), key.Select(Function(v) If(IsDBNull(v), ChrW(2), v.ToString())))
	End Function

	Private Shared Function CompareKeys(a As Object(), b As Object()) As Integer
		For i As Integer = 0 To a.Length - 1
			Dim x = a(i), y = b(i), c As Integer
			If IsDBNull(x) OrElse IsDBNull(y) Then
				c = IsDBNull(y).CompareTo(IsDBNull(x))
			ElseIf x.GetType() Is y.GetType() AndAlso TypeOf x Is IComparable Then
				c = DirectCast(x, IComparable).CompareTo(y)
			Else
				c = String.Compare(x.ToString(), y.ToString(), StringComparison.CurrentCulture)
			End If
			If c <> 0 Then Return c
		Next
		Return 0
	End Function

	Private Function Keys(fields As List(Of PivotGridField)) As List(Of Object())
		Dim found As New Dictionary(Of String, Object())
		For Each r As DataRow In m_Table.Rows
			If r.RowState = DataRowState.Deleted Then Continue For
			Dim key = KeyOf(r, fields)
			found(KeyText(key)) = key
		Next
		Dim list = found.Values.ToList()
		list.Sort(AddressOf CompareKeys)
		Return list
	End Function

	Private Function FieldsIn(area As PivotArea) As List(Of PivotGridField)
		Return Fields.Where(Function(f) f.Visible AndAlso f.Area = area AndAlso m_Table.Columns.Contains(f.FieldName)).OrderBy(Function(f) f.AreaIndex).ToList()
	End Function

	''' <summary>Sums the source again and redraws every cell (raising CustomCellDisplayText and CustomDrawCell);
	''' the first data cell is then the focused one (raising FocusedCellChanged).</summary>
	Public Sub RefreshData()
		m_Building = True
		Try
			Fields.ForEach(Sub(f) f.Pivot = Me)
			Grid.Rows.Clear()
			Grid.Columns.Clear()
			Grid.MultiSelect = OptionsSelection.MultiSelect
			m_Table = If(TryCast(m_Source, DataTable), TryCast(m_Source, DataView)?.ToTable())
			m_RowKeys.Clear()
			m_ColumnKeys.Clear()
			FocusCell = Point.Empty
			If m_Table Is Nothing Then Return
			m_RowFields = FieldsIn(PivotArea.RowArea)
			m_ColumnFields = FieldsIn(PivotArea.ColumnArea)
			m_DataFields = FieldsIn(PivotArea.DataArea)
			If m_DataFields.Count = 0 Then Return
			m_RowKeys = Keys(m_RowFields)
			m_ColumnKeys = Keys(m_ColumnFields)
			Dim nd = m_DataFields.Count
			Dim rowIndex As New Dictionary(Of String, Integer), colIndex As New Dictionary(Of String, Integer)
			For i As Integer = 0 To m_RowKeys.Count - 1
				rowIndex(KeyText(m_RowKeys(i))) = i
			Next
			For i As Integer = 0 To m_ColumnKeys.Count - 1
				colIndex(KeyText(m_ColumnKeys(i))) = i
			Next
			ReDim m_Values(m_RowKeys.Count - 1, DataColumnCount - 1)
			For Each r As DataRow In m_Table.Rows
				If r.RowState = DataRowState.Deleted Then Continue For
				Dim y = rowIndex(KeyText(KeyOf(r, m_RowFields))), c = colIndex(KeyText(KeyOf(r, m_ColumnFields)))
				For d As Integer = 0 To nd - 1
					Dim v = r(m_DataFields(d).FieldName), x = c * nd + d
					If IsDBNull(v) Then Continue For
					Dim code = Type.GetTypeCode(v.GetType())
					' DevExpress data fields have a SummaryType that defaults to Sum, but this
					' stub has none. Numeric values (SByte through Decimal) are summed as Decimal,
					' and any other non-null value only adds 1, so a text field over three rows
					' shows 3.
					If code >= TypeCode.SByte AndAlso code <= TypeCode.Decimal Then
						m_Values(y, x) = CDec(If(m_Values(y, x), 0D)) + Convert.ToDecimal(v)
					Else
						m_Values(y, x) = CInt(If(m_Values(y, x), 0)) + 1
					End If
				Next
			Next
			For Each f As PivotGridField In m_RowFields
				Grid.Columns.Add(New DataGridViewTextBoxColumn With {.HeaderText = f.Caption, .SortMode = DataGridViewColumnSortMode.NotSortable})
			Next
			' No grand-total row or column is built, whereas DevExpress shows both by default. The
			' column field values and the data field caption share one header line, so key
			' {"East", "Q1"} with caption "Sales" gives "East Q1 Sales".
			For x As Integer = 0 To DataColumnCount - 1
				Dim f = m_DataFields(x Mod nd), key = m_ColumnKeys(x \ nd)
				Dim header = String.Join(" ", key.Select(Function(v) v.ToString()).Concat({f.Caption}))
				Dim col As New DataGridViewTextBoxColumn With {.HeaderText = header, .SortMode = DataGridViewColumnSortMode.NotSortable}
				col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
				Grid.Columns.Add(col)
			Next
			For y As Integer = 0 To m_RowKeys.Count - 1
				Dim row = Grid.Rows(Grid.Rows.Add())
				For i As Integer = 0 To m_RowFields.Count - 1
					row.Cells(i).Value = m_RowKeys(y)(i).ToString()
				Next
				For x As Integer = 0 To DataColumnCount - 1
					If m_Values(y, x) Is Nothing Then Continue For
					Dim text As New PivotCellDisplayTextEventArgs(Me, x, y)
					text.DisplayText = text.DataField.CellFormat.FormatValue(text.Value)
					RaiseEvent CustomCellDisplayText(Me, text)
					Dim draw As New PivotCustomDrawCellEventArgs(Me, x, y)
					RaiseEvent CustomDrawCell(Me, draw)
					Dim cell = row.Cells(m_RowFields.Count + x)
					cell.Value = text.DisplayText
					If Not draw.Appearance.ForeColor.IsEmpty Then cell.Style.ForeColor = draw.Appearance.ForeColor
				Next
			Next
		Finally
			m_Building = False
		End Try
		If m_RowKeys.Count > 0 AndAlso DataColumnCount > 0 Then SetFocus(Point.Empty, True)
	End Sub

	''' <summary>Focuses a data cell; the grid's current cell is the focused cell.</summary>
	Friend Sub SetFocus(p As Point, always As Boolean)
		If Not always AndAlso p = FocusCell Then Return
		FocusCell = p
		ShowFocus()
		RaiseEvent FocusedCellChanged(Me, EventArgs.Empty)
	End Sub

	Private Sub ShowFocus()
		Dim gx = m_RowFields.Count + FocusCell.X
		If FocusCell.X >= 0 AndAlso FocusCell.Y >= 0 AndAlso FocusCell.Y < Grid.RowCount AndAlso gx < Grid.ColumnCount Then
			m_Building = True
			Try
				Grid.CurrentCell = Grid(gx, FocusCell.Y)
			Catch ex As Exception
			Finally
				m_Building = False
			End Try
		End If
	End Sub

	''' <summary>A data cell made current is focused; a row-field cell gives the current cell back to the focused one.</summary>
	Private Sub GridCellChanged(sender As Object, e As EventArgs)
		If m_Building OrElse Grid.CurrentCell Is Nothing Then Return
		Dim x = Grid.CurrentCell.ColumnIndex - m_RowFields.Count
		If x >= 0 Then
			SetFocus(New Point(x, Grid.CurrentCell.RowIndex), False)
		ElseIf IsHandleCreated Then
			BeginInvoke(New MethodInvoker(AddressOf ShowFocus))
		End If
	End Sub

	''' <summary>
	''' Empty here. In DevExpress this expands every row and column field value, but this stub never
	''' collapses any, so each key already has its own row or column.
	''' </summary>
	Public Sub ExpandAll() : End Sub

	Public Sub BeginInit() Implements ISupportInitialize.BeginInit : End Sub
	Public Sub EndInit() Implements ISupportInitialize.EndInit : End Sub
End Class
End Namespace
