' Stand-in for DevExpress (not available here): the editors (XtraEditors, XtraEditors.Controls,
' XtraEditors.Repository) built over the plain Windows Forms controls.
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors.Controls
Public Enum ButtonPredefines
	Glyph
	Combo
	Ellipsis
End Enum

Public Enum TextEditStyles
	Standard
	DisableTextEditor
	HideTextEditor
End Enum

Public Class EditorButton
	Public Sub New(kind As ButtonPredefines)
		Me.Kind = kind
	End Sub

	Public Property Kind As ButtonPredefines
End Class

Public Class EditorButtonCollection
	Inherits List(Of EditorButton)
End Class

''' <summary>Items of a combo box; changes go to the owner's list, keeping its edit value.</summary>
Public Class ComboBoxItemCollection
	Inherits System.Collections.ObjectModel.Collection(Of Object)
	Friend Owner As ComboBoxEdit

	Public Sub AddRange(items As Object())
		For Each i As Object In items
			Add(i)
		Next
	End Sub

	Protected Overrides Sub InsertItem(index As Integer, item As Object)
		MyBase.InsertItem(index, item)
		Owner?.ChangeItems(Sub() Owner.Items.Insert(index, item))
	End Sub

	Protected Overrides Sub SetItem(index As Integer, item As Object)
		MyBase.SetItem(index, item)
		Owner?.ChangeItems(Sub() Owner.Items(index) = item)
	End Sub

	Protected Overrides Sub RemoveItem(index As Integer)
		MyBase.RemoveItem(index)
		Owner?.ChangeItems(Sub() Owner.Items.RemoveAt(index))
	End Sub

	Protected Overrides Sub ClearItems()
		MyBase.ClearItems()
		Owner?.ChangeItems(Sub() Owner.Items.Clear())
	End Sub
End Class
End Namespace

Namespace DevExpress.XtraEditors.Repository
''' <summary>Settings of an editor (its Properties) or of a grid column's editor.</summary>
Public Class RepositoryItem
	Inherits Component
	Implements ISupportInitialize
	Friend Changed As Action
	Public Property AutoHeight As Boolean = True
	Public Property Name As String = ""

	Protected Sub OnChanged()
		Changed?.Invoke()
	End Sub

	Public Sub BeginInit() Implements ISupportInitialize.BeginInit : End Sub
	Public Sub EndInit() Implements ISupportInitialize.EndInit : End Sub
End Class

Public Class RepositoryItemTextEdit
	Inherits RepositoryItem
	Private m_Password As Boolean

	Public Property UseSystemPasswordChar As Boolean
		Get
			Return m_Password
		End Get
		Set(value As Boolean)
			m_Password = value
			OnChanged()
		End Set
	End Property
End Class

Public Class RepositoryItemButtonEdit
	Inherits RepositoryItemTextEdit
	Private m_Style As TextEditStyles
	''' <summary>
	''' Nothing reads this list, so no button appears for its entries; DevExpress draws one button
	''' per entry beside the text box.
	''' </summary>
	Public ReadOnly Property Buttons As New EditorButtonCollection

	Public Property TextEditStyle As TextEditStyles
		Get
			Return m_Style
		End Get
		Set(value As TextEditStyles)
			m_Style = value
			OnChanged()
		End Set
	End Property
End Class

Public Class RepositoryItemComboBox
	Inherits RepositoryItemButtonEdit
	Public ReadOnly Property Items As New ComboBoxItemCollection
End Class

Public Class RepositoryItemDateEdit
	Inherits RepositoryItemButtonEdit
	Public ReadOnly Property CalendarTimeProperties As New RepositoryItemButtonEdit
End Class

Public Class RepositoryItemLookUpEdit
	Inherits RepositoryItemButtonEdit
End Class

Public Class RepositoryItemProgressBar
	Inherits RepositoryItem
End Class

Public Class RepositoryItemCheckEdit
	Inherits RepositoryItem
	Private m_Caption As String = ""
	Private m_AutoWidth As Boolean

	Public Property Caption As String
		Get
			Return m_Caption
		End Get
		Set(value As String)
			m_Caption = value
			OnChanged()
		End Set
	End Property

	Public Property AutoWidth As Boolean
		Get
			Return m_AutoWidth
		End Get
		Set(value As Boolean)
			m_AutoWidth = value
			OnChanged()
		End Set
	End Property
End Class
End Namespace

Namespace DevExpress.XtraEditors
Public Enum ImageAlignToText
	None
	LeftCenter
	RightCenter
	TopCenter
	BottomCenter
End Enum

Public Enum SplitCollapsePanel
	None
	Panel1
	Panel2
End Enum

Public Class TextEdit
	Inherits TextBox
	Public ReadOnly Property Properties As New RepositoryItemTextEdit
	Public Property MenuManager As Object
	Public Property StyleController As Object

	Public Sub New()
		Properties.Changed = Sub() UseSystemPasswordChar = Properties.UseSystemPasswordChar
	End Sub

	''' <summary>
	''' Reads back the box's text, so an assigned number or date comes back as a string; DevExpress
	''' keeps the assigned object as the edit value until the user changes it.
	''' </summary>
	Public Property EditValue As Object
		Get
			Return Text
		End Get
		Set(value As Object)
			Text = If(value Is Nothing OrElse IsDBNull(value), "", value.ToString())
		End Set
	End Property

	''' <summary>
	''' Stored only; no tooltip is shown from it here, while DevExpress shows it when the pointer
	''' rests on the editor.
	''' </summary>
	Public Property SuperTip As SuperToolTip
End Class

''' <summary>A combo box; with TextEditStyle DisableTextEditor the user can only pick from the list.</summary>
Public Class ComboBoxEdit
	Inherits ComboBox
	Private m_Pending As Object
	Private m_Quiet As Boolean
	Public ReadOnly Property Properties As New RepositoryItemComboBox
	Public Property MenuManager As Object
	Public Property StyleController As Object

	Public Sub New()
		Properties.Items.Owner = Me
		Properties.Changed = Sub() ChangeItems(Sub() DropDownStyle = If(Properties.TextEditStyle = TextEditStyles.Standard, ComboBoxStyle.DropDown, ComboBoxStyle.DropDownList))
	End Sub

	''' <summary>The selected item, or the typed text; a value not in the list is kept until it is added.</summary>
	Public Property EditValue As Object
		Get
			If SelectedIndex >= 0 Then Return SelectedItem
			If DropDownStyle = ComboBoxStyle.DropDownList Then Return m_Pending
			Return If(Text = "", Nothing, Text)
		End Get
		Set(value As Object)
			m_Pending = Nothing
			Dim i = If(value Is Nothing, -1, Items.IndexOf(value))
			If i >= 0 Then
				SelectedIndex = i
			Else
				SelectedIndex = -1
				If value Is Nothing OrElse IsDBNull(value) Then
					Text = ""
				ElseIf DropDownStyle = ComboBoxStyle.DropDownList Then
					m_Pending = value
				Else
					Text = value.ToString()
				End If
			End If
		End Set
	End Property

	''' <summary>Changes the list or style without raising selection events and keeps the edit value.</summary>
	Friend Sub ChangeItems(change As Action)
		Dim old = EditValue
		m_Quiet = True
		Try
			change()
			If old IsNot Nothing AndAlso SelectedIndex < 0 Then EditValue = old
		Finally
			m_Quiet = False
		End Try
	End Sub

	Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
		If m_Quiet Then Return
		MyBase.OnSelectedIndexChanged(e)
	End Sub

	Protected Overrides Sub OnSelectedValueChanged(e As EventArgs)
		If m_Quiet Then Return
		MyBase.OnSelectedValueChanged(e)
	End Sub

	Public Property SuperTip As SuperToolTip
End Class

''' <summary>A date picker that stays empty (Text "", EditValue Nothing) until a date is given.</summary>
Public Class DateEdit
	Inherits DateTimePicker
	Private m_HasDate As Boolean
	Public ReadOnly Property Properties As New RepositoryItemDateEdit
	Public Property MenuManager As Object
	Public Property StyleController As Object

	Public Sub New()
		Format = DateTimePickerFormat.Custom
		m_HasDate = False
		ShowDate()
		' A day picked in the drop-down calendar is the editor's date, even the picker's own value (today
		' when empty), which raises no ValueChanged. Mono keeps that calendar in a private field.
		Dim calendar = TryCast(GetType(DateTimePicker).GetField("month_calendar", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)?.GetValue(Me), MonthCalendar)
		If calendar IsNot Nothing Then AddHandler calendar.DateSelected, Sub() EditValue = Value
	End Sub

	Private Sub ShowDate()
		CustomFormat = If(m_HasDate, Globalization.CultureInfo.CurrentCulture.DateTimeFormat.ShortDatePattern, " ")
		Invalidate()
	End Sub

	Public Property EditValue As Object
		Get
			Return If(m_HasDate, CObj(Value), Nothing)
		End Get
		Set(v As Object)
			If v Is Nothing OrElse IsDBNull(v) OrElse (TypeOf v Is String AndAlso CStr(v) = "") Then
				m_HasDate = False
			Else
				Value = CDate(v)
				m_HasDate = True
			End If
			ShowDate()
		End Set
	End Property

	''' <summary>The date, or Date.MinValue when empty.</summary>
	Public Property DateTime As Date
		Get
			Return If(m_HasDate, Value, Date.MinValue)
		End Get
		Set(v As Date)
			EditValue = If(v = Date.MinValue, Nothing, CObj(v))
		End Set
	End Property

	Public Overrides Property Text As String
		Get
			Return If(m_HasDate, Value.ToShortDateString(), "")
		End Get
		Set(v As String)
			EditValue = v
		End Set
	End Property

	Protected Overrides Sub OnValueChanged(e As EventArgs)
		If Not m_HasDate Then
			m_HasDate = True
			ShowDate()
		End If
		MyBase.OnValueChanged(e)
	End Sub

	Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
		If e.KeyCode = Keys.Delete Then EditValue = Nothing
		MyBase.OnKeyDown(e)
	End Sub
End Class

Public Class CheckEdit
	Inherits CheckBox
	Public ReadOnly Property Properties As New RepositoryItemCheckEdit

	Public Sub New()
		Properties.Changed = Sub()
			Text = Properties.Caption
			AutoSize = Properties.AutoWidth
		End Sub
	End Sub

	Public Property EditValue As Object
		Get
			Return Checked
		End Get
		Set(value As Object)
			Checked = value IsNot Nothing AndAlso Not IsDBNull(value) AndAlso CBool(value)
		End Set
	End Property

	''' <summary>
	''' Stored only; no tooltip appears here, while DevExpress shows this text on hover.
	''' </summary>
	Public Property ToolTip As String = ""
End Class

Public Class SimpleButton
	Inherits Button
	Public ReadOnly Property ImageOptions As New ImageOptions
	Public ReadOnly Property Appearance As New AppearanceObject
	Public Property StyleController As Object

	Public Sub New()
		ImageOptions.Changed = Sub()
			Image = ImageOptions.Image
			' Only TopCenter changes the layout, so RightCenter and BottomCenter still put the
			' image before the text here, whereas DevExpress places it right of or below the text.
			TextImageRelation = If(ImageOptions.ImageToTextAlignment = ImageAlignToText.TopCenter, TextImageRelation.ImageAboveText, TextImageRelation.ImageBeforeText)
		End Sub
		Appearance.Changed = Sub()
			If Appearance.Font IsNot Nothing Then Font = Appearance.Font
			If Not Appearance.ForeColor.IsEmpty Then ForeColor = Appearance.ForeColor
		End Sub
	End Sub

	Public Property SuperTip As SuperToolTip
End Class

Public Class LabelControl
	Inherits Label

	Public Sub New()
		AutoSize = True
	End Sub
End Class

Public Class PanelControl
	Inherits Panel
	Implements ISupportInitialize

	Public Sub BeginInit() Implements ISupportInitialize.BeginInit : End Sub
	Public Sub EndInit() Implements ISupportInitialize.EndInit : End Sub
End Class

Public Class SplitGroupPanel
	Inherits Panel
End Class

''' <summary>Two panels side by side (Horizontal) or one above the other, with a draggable gap;
''' a collapsed panel is hidden and the other one fills the control.</summary>
Public Class SplitContainerControl
	Inherits Control
	Implements ISupportInitialize
	Private Const Gap As Integer = 5
	Private m_Collapsed As Boolean
	Public ReadOnly Property Panel1 As New SplitGroupPanel
	Public ReadOnly Property Panel2 As New SplitGroupPanel
	Public Property Horizontal As Boolean = True
	Public Property CollapsePanel As SplitCollapsePanel = SplitCollapsePanel.None
	''' <summary>
	''' Setting this, like Horizontal, does not move the panels until the next layout pass or a
	''' drag; in DevExpress the splitter moves as soon as the value is set.
	''' </summary>
	Public Property SplitterPosition As Integer = 100

	Public Sub New()
		Controls.Add(Panel1)
		Controls.Add(Panel2)
	End Sub

	Public Property Collapsed As Boolean
		Get
			Return m_Collapsed
		End Get
		Set(value As Boolean)
			m_Collapsed = value
			PerformLayout()
		End Set
	End Property

	Public ReadOnly Property IsPanelCollapsed As Boolean
		Get
			Return m_Collapsed AndAlso CollapsePanel <> SplitCollapsePanel.None
		End Get
	End Property

	Protected Overrides Sub OnLayout(e As LayoutEventArgs)
		MyBase.OnLayout(e)
		Dim r = ClientRectangle, p = Math.Max(0, SplitterPosition)
		Dim has2 = Not Panel2.IsDisposed
		Dim hide1 = IsPanelCollapsed AndAlso CollapsePanel = SplitCollapsePanel.Panel1 AndAlso has2
		Dim hide2 = Not has2 OrElse (IsPanelCollapsed AndAlso CollapsePanel = SplitCollapsePanel.Panel2)
		Panel1.Visible = Not hide1
		If has2 Then Panel2.Visible = Not hide2
		If hide1 Then
			Panel2.Bounds = r
		ElseIf hide2 Then
			Panel1.Bounds = r
		ElseIf Horizontal Then
			Panel1.Bounds = New Rectangle(0, 0, p, r.Height)
			Panel2.Bounds = New Rectangle(p + Gap, 0, Math.Max(0, r.Width - p - Gap), r.Height)
		Else
			Panel1.Bounds = New Rectangle(0, 0, r.Width, p)
			Panel2.Bounds = New Rectangle(0, p + Gap, r.Width, Math.Max(0, r.Height - p - Gap))
		End If
	End Sub

	Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
		MyBase.OnMouseMove(e)
		Cursor = If(Horizontal, Cursors.VSplit, Cursors.HSplit)
		If e.Button = MouseButtons.Left Then
			SplitterPosition = If(Horizontal, e.X, e.Y)
			PerformLayout()
		End If
	End Sub

	Public Sub BeginInit() Implements ISupportInitialize.BeginInit : End Sub
	Public Sub EndInit() Implements ISupportInitialize.EndInit : End Sub
End Class
End Namespace
