' Stand-in for DevExpress (not available here): the grid (XtraGrid), a DataGridView bound to the
' DataSource, with a grid view giving columns, selection and cell values by row handle (= row index).
Imports System.ComponentModel
Imports System.Data
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid

Namespace DevExpress.XtraGrid.Columns
Public Class GridColumn
	Friend View As GridView
	Private m_Edit As RepositoryItem
	Public Property FieldName As String = ""

	''' <summary>A RepositoryItemTextEdit with UseSystemPasswordChar masks the column's cells.</summary>
	Public Property ColumnEdit As RepositoryItem
		Get
			Return m_Edit
		End Get
		Set(value As RepositoryItem)
			m_Edit = value
			View?.GridControl?.Grid.Invalidate()
		End Set
	End Property
End Class

Public Class GridColumnCollection
	Inherits List(Of GridColumn)

	''' <summary>The column of a bound field (letter case ignored), or Nothing.</summary>
	Public Function ColumnByFieldName(fieldName As String) As GridColumn
		Return Find(Function(c) String.Equals(c.FieldName, fieldName, StringComparison.OrdinalIgnoreCase))
	End Function
End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Base
Public Class BaseView
	Inherits Component
	Implements ISupportInitialize
	Public Property Name As String = ""
	Public Property GridControl As Global.DevExpress.XtraGrid.GridControl

	Friend Overridable Sub Apply()
	End Sub

	Public Sub BeginInit() Implements ISupportInitialize.BeginInit : End Sub
	Public Sub EndInit() Implements ISupportInitialize.EndInit
		Apply()
	End Sub
End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Grid
Public Enum GridMultiSelectMode
	RowSelect
	CellSelect
	CheckBoxRowSelect
End Enum

Public Class GridOptionsSelection
	Friend Changed As Action
	Private m_Multi As Boolean
	Private m_Mode As GridMultiSelectMode

	Public Property MultiSelect As Boolean
		Get
			Return m_Multi
		End Get
		Set(value As Boolean)
			m_Multi = value
			Changed?.Invoke()
		End Set
	End Property

	''' <summary>
	''' Setting CellSelect changes nothing here: the grid keeps selecting whole rows, while
	''' DevExpress then selects single cells.
	''' </summary>
	Public Property MultiSelectMode As GridMultiSelectMode
		Get
			Return m_Mode
		End Get
		Set(value As GridMultiSelectMode)
			m_Mode = value
			Changed?.Invoke()
		End Set
	End Property
End Class

Public Class GridOptionsView
	Friend Changed As Action
	Private m_ShowCaption As Boolean
	''' <summary>
	''' Stored only; no group panel is drawn, while DevExpress shows one above the column headers
	''' when this is true.
	''' </summary>
	Public Property ShowGroupPanel As Boolean = True

	Public Property ShowViewCaption As Boolean
		Get
			Return m_ShowCaption
		End Get
		Set(value As Boolean)
			m_ShowCaption = value
			Changed?.Invoke()
		End Set
	End Property
End Class

Public Class GridOptionsEditForm
	Public Property EditFormColumnCount As Integer = 3
End Class

Public Class GridOptionsNavigation
	''' <summary>
	''' Stored only; Enter keeps the DataGridView's own handling here instead of moving to the next
	''' column as in DevExpress.
	''' </summary>
	Public Property EnterMoveNextColumn As Boolean
End Class

Public Class GridView
	Inherits BaseView
	Private ReadOnly m_Known As New List(Of GridColumn)
	Private m_Caption As String = ""
	Public ReadOnly Property Columns As New GridColumnCollection
	Public ReadOnly Property OptionsSelection As New GridOptionsSelection
	Public ReadOnly Property OptionsView As New GridOptionsView
	Public ReadOnly Property OptionsEditForm As New GridOptionsEditForm
	Public ReadOnly Property OptionsNavigation As New GridOptionsNavigation
	Public Property NewItemRowText As String = ""

	Public Sub New()
		OptionsSelection.Changed = AddressOf Apply
		OptionsView.Changed = AddressOf Apply
	End Sub

	''' <summary>Shown above the rows when OptionsView.ShowViewCaption is set.</summary>
	Public Property ViewCaption As String
		Get
			Return m_Caption
		End Get
		Set(value As String)
			m_Caption = If(value, "")
			Apply()
		End Set
	End Property

	Private ReadOnly Property Grid As DataGridView
		Get
			Return If(GridControl?.MainView Is Me, GridControl.Grid, Nothing)
		End Get
	End Property

	Friend Overrides Sub Apply()
		If Grid Is Nothing Then Return
		Grid.MultiSelect = OptionsSelection.MultiSelect
		GridControl.CaptionLabel.Text = m_Caption
		GridControl.CaptionLabel.Visible = OptionsView.ShowViewCaption
	End Sub

	''' <summary>One column per bound field; a field seen before (letter case ignored) keeps its column.</summary>
	Friend Sub SetFields(fields As IEnumerable(Of String))
		' Columns are rebuilt from each new data source, so a column added in code without a
		' matching field is dropped; DevExpress keeps the columns it already has.
		Columns.Clear()
		For Each f As String In fields
			Dim name = f
			Dim col = m_Known.Find(Function(c) String.Equals(c.FieldName, name, StringComparison.OrdinalIgnoreCase))
			If col Is Nothing Then
				col = New GridColumn With {.FieldName = f, .View = Me}
				m_Known.Add(col)
			End If
			Columns.Add(col)
		Next
	End Sub

	Public ReadOnly Property SelectedRowsCount As Integer
		Get
			Return GetSelectedRows().Length
		End Get
	End Property

	''' <summary>Indexes of the selected rows, in ascending order.</summary>
	Public Function GetSelectedRows() As Integer()
		If Grid Is Nothing Then Return New Integer() {}
		Return Grid.SelectedRows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(Function(r) r.Index).OrderBy(Function(i) i).ToArray()
	End Function

	Public Function GetRowCellValue(rowHandle As Integer, fieldName As String) As Object
		If Grid Is Nothing OrElse rowHandle < 0 OrElse rowHandle >= Grid.Rows.Count Then Return Nothing
		Dim row = TryCast(Grid.Rows(rowHandle).DataBoundItem, DataRowView)
		If row Is Nothing OrElse Not row.Row.Table.Columns.Contains(fieldName) Then Return Nothing
		Return row(fieldName)
	End Function

	Public Sub SelectRow(rowHandle As Integer)
		If Grid IsNot Nothing AndAlso rowHandle >= 0 AndAlso rowHandle < Grid.Rows.Count Then Grid.Rows(rowHandle).Selected = True
	End Sub

	Public Sub ClearSelection()
		Grid?.ClearSelection()
	End Sub
End Class
End Namespace

Namespace DevExpress.XtraGrid
''' <summary>A caption label above a DataGridView (Grid) that shows DataSource through MainView.</summary>
Public Class GridControl
	Inherits Control
	Implements ISupportInitialize
	Private m_View As BaseView
	Friend ReadOnly CaptionLabel As New Label With {.Dock = DockStyle.Top, .Visible = False, .TextAlign = ContentAlignment.MiddleCenter, .Height = 20}
	Public ReadOnly Property Grid As DataGridView = New RowGrid With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
		.SelectionMode = DataGridViewSelectionMode.FullRowSelect, .MultiSelect = False, .BackgroundColor = SystemColors.Window}
	Public ReadOnly Property RepositoryItems As New List(Of RepositoryItem)
	Public ReadOnly Property ViewCollection As New List(Of BaseView)

	Public Sub New()
		Controls.Add(Grid)
		Controls.Add(CaptionLabel)
		AddHandler Grid.CellFormatting, AddressOf FormatCell
		AddHandler Grid.EditingControlShowing, AddressOf ShowEditor
		AddHandler Grid.DataBindingComplete, Sub(s, e) If IsCheckBoxSelect() Then Grid.ClearSelection()
	End Sub

	Public Property MainView As BaseView
		Get
			Return m_View
		End Get
		Set(value As BaseView)
			m_View = value
			If value IsNot Nothing AndAlso value.GridControl Is Nothing Then value.GridControl = Me
			value?.Apply()
		End Set
	End Property

	Public Property DataSource As Object
		Get
			Return Grid.DataSource
		End Get
		Set(value As Object)
			Grid.DataSource = value
			Dim table = If(TryCast(value, DataTable), TryCast(value, DataView)?.Table)
			Dim view = TryCast(m_View, GridView)
			If view Is Nothing Then Return
			If table IsNot Nothing Then
				view.SetFields(table.Columns.Cast(Of DataColumn)().Select(Function(c) c.ColumnName))
			Else
				view.SetFields(Grid.Columns.Cast(Of DataGridViewColumn)().Select(Function(c) c.DataPropertyName))
			End If
			If IsCheckBoxSelect() Then Grid.ClearSelection()
		End Set
	End Property

	''' <summary>
	''' CheckBoxRowSelect adds no check box column here, unlike DevExpress; it only makes each new
	''' binding start with no row selected.
	''' </summary>
	Private Function IsCheckBoxSelect() As Boolean
		Dim view = TryCast(m_View, GridView)
		Return view IsNot Nothing AndAlso view.OptionsSelection.MultiSelectMode = GridMultiSelectMode.CheckBoxRowSelect
	End Function

	Private Function IsMasked(columnIndex As Integer) As Boolean
		Dim view = TryCast(m_View, GridView)
		If view Is Nothing OrElse columnIndex < 0 Then Return False
		Dim col = view.Columns.ColumnByFieldName(Grid.Columns(columnIndex).DataPropertyName)
		Dim edit = TryCast(col?.ColumnEdit, RepositoryItemTextEdit)
		Return edit IsNot Nothing AndAlso edit.UseSystemPasswordChar
	End Function

	Private Sub FormatCell(sender As Object, e As DataGridViewCellFormattingEventArgs)
		If e.Value IsNot Nothing AndAlso Not IsDBNull(e.Value) AndAlso IsMasked(e.ColumnIndex) Then
			e.Value = New String("*"c, e.Value.ToString().Length)
			e.FormattingApplied = True
		End If
	End Sub

	Private Sub ShowEditor(sender As Object, e As DataGridViewEditingControlShowingEventArgs)
		Dim box = TryCast(e.Control, TextBox)
		If box IsNot Nothing Then box.UseSystemPasswordChar = IsMasked(Grid.CurrentCell.ColumnIndex)
	End Sub

	Protected Overrides Sub OnCreateControl()
		MyBase.OnCreateControl()
		m_View?.Apply()
	End Sub

	Public Sub BeginInit() Implements ISupportInitialize.BeginInit : End Sub
	Public Sub EndInit() Implements ISupportInitialize.EndInit
		m_View?.Apply()
	End Sub

	''' <summary>Ctrl+click adds or removes a row and Shift+click a range (Mono's bound grid drops the
	''' other selected rows there, so they are put back after the click).</summary>
	Private Class RowGrid
		Inherits DataGridView

		Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
			Dim row = HitTest(e.X, e.Y).RowIndex, mods = ModifierKeys, anchor = CurrentCellAddress.Y
			Dim before = SelectedRows.Cast(Of DataGridViewRow)().Select(Function(r) r.Index).ToList()
			MyBase.OnMouseDown(e)
			If Not MultiSelect OrElse row < 0 OrElse e.Button <> MouseButtons.Left Then Return
			If (mods And Keys.Shift) <> 0 AndAlso anchor >= 0 Then
				For i As Integer = Math.Min(anchor, row) To Math.Max(anchor, row)
					Rows(i).Selected = True
				Next
			ElseIf (mods And Keys.Control) <> 0 Then
				For Each i As Integer In before
					Rows(i).Selected = True
				Next
				Rows(row).Selected = Not before.Contains(row)
			End If
		End Sub
	End Class
End Class
End Namespace
