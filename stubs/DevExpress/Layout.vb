' Stand-in for DevExpress (not available here): the layout control (XtraLayout), which keeps each
' control where the designer put it and shows each item's caption beside it, and the tab control (XtraTab).
Imports System.ComponentModel
Imports DevExpress.Utils

Namespace DevExpress.XtraLayout.Utils
Public Structure Padding
	Public Sub New(l As Integer, r As Integer, t As Integer, b As Integer)
		Left = l
		Right = r
		Top = t
		Bottom = b
	End Sub

	Public Property Left As Integer
	Public Property Right As Integer
	Public Property Top As Integer
	Public Property Bottom As Integer
End Structure
End Namespace

Namespace DevExpress.XtraLayout
Public Class OptionsCustomizationForm
	Public Property DesignTimeCustomizationFormPositionAndSize As Rectangle?
End Class

Public Class LayoutOptionsView
	Public Property UseDefaultDragAndDropRendering As Boolean = True
End Class

Public MustInherit Class BaseLayoutItem
	Inherits Component
	Implements ISupportInitialize
	Friend Owner As LayoutControl
	Private m_Text As String = ""
	Private m_TextVisible As Boolean = True
	Public Property Name As String = ""
	''' <summary>
	''' Stored only; the control keeps its own Location and Size, whereas in DevExpress the item's
	''' bounds decide where its control sits.
	''' </summary>
	Public Property Location As Point
	Public Property Size As Size
	Public Property TextSize As Size
	Public Property Padding As Global.DevExpress.XtraLayout.Utils.Padding
	Public Property CustomizationFormText As String = ""
	Public ReadOnly Property AppearanceItemCaption As New AppearanceObject

	Public Sub New()
		AppearanceItemCaption.Changed = AddressOf Update
	End Sub

	Public Property Text As String
		Get
			Return m_Text
		End Get
		Set(value As String)
			m_Text = If(value, "")
			Update()
		End Set
	End Property

	Public Property TextVisible As Boolean
		Get
			Return m_TextVisible
		End Get
		Set(value As Boolean)
			m_TextVisible = value
			Update()
		End Set
	End Property

	Friend Overridable Sub Update()
	End Sub

	Public Sub BeginInit() Implements ISupportInitialize.BeginInit : End Sub
	Public Sub EndInit() Implements ISupportInitialize.EndInit : End Sub
End Class

Public Class EmptySpaceItem
	Inherits BaseLayoutItem
	Public Property AllowHotTrack As Boolean = True
End Class

''' <summary>Holds a control; its caption is a label at the control's left, and Enabled
''' enables or disables both.</summary>
Public Class LayoutControlItem
	Inherits BaseLayoutItem
	Private m_Control As System.Windows.Forms.Control
	Private m_Enabled As Boolean = True
	Private m_Caption As Label
	Public ReadOnly Property ImageOptions As New ImageOptions
	''' <summary>
	''' Stored only; the control is not aligned within its item here as it is in DevExpress.
	''' </summary>
	Public Property ControlAlignment As ContentAlignment = ContentAlignment.MiddleCenter

	Public Property Control As System.Windows.Forms.Control
		Get
			Return m_Control
		End Get
		Set(value As System.Windows.Forms.Control)
			m_Control = value
			If value IsNot Nothing Then AddHandler value.LocationChanged, Sub(s, e) Update()
			Update()
		End Set
	End Property

	Public Property Enabled As Boolean
		Get
			Return m_Enabled
		End Get
		Set(value As Boolean)
			m_Enabled = value
			Update()
		End Set
	End Property

	Friend Overrides Sub Update()
		Dim c = m_Control
		If c Is Nothing Then Return
		c.Enabled = m_Enabled
		If m_Caption Is Nothing Then
			Dim host = If(c.Parent, Owner)
			If host Is Nothing Then Return
			m_Caption = New Label With {.AutoSize = False, .TextAlign = ContentAlignment.MiddleLeft}
			host.Controls.Add(m_Caption)
		End If
		m_Caption.Text = Text
		m_Caption.Enabled = m_Enabled
		m_Caption.ForeColor = If(AppearanceItemCaption.ForeColor.IsEmpty, SystemColors.ControlText, AppearanceItemCaption.ForeColor)
		m_Caption.Visible = TextVisible AndAlso Text <> ""
		Dim w = Math.Max(TextSize.Width, TextRenderer.MeasureText(Text, m_Caption.Font).Width + 2)
		Dim x = Math.Max(0, c.Left - 4 - w)
		m_Caption.SetBounds(x, c.Top, Math.Max(0, c.Left - 2 - x), c.Height)
	End Sub
End Class

Public Class LayoutControlGroup
	Inherits BaseLayoutItem
	Public ReadOnly Property Items As New List(Of BaseLayoutItem)
	Public Property EnableIndentsWithoutBorders As DefaultBoolean = DefaultBoolean.Default
	''' <summary>
	''' Stored only; no border or caption is drawn around the group here, unlike DevExpress when
	''' this is true.
	''' </summary>
	Public Property GroupBordersVisible As Boolean = True

	Friend Overrides Sub Update()
		For Each i As BaseLayoutItem In Items
			i.Owner = Owner
			i.Update()
		Next
	End Sub
End Class

''' <summary>Keeps its controls where the designer put them and adds the captions of Root's items.</summary>
Public Class LayoutControl
	Inherits Panel
	Implements ISupportInitialize
	Private m_Root As LayoutControlGroup
	Private m_Init As Boolean
	Public ReadOnly Property OptionsCustomizationForm As New OptionsCustomizationForm
	Public ReadOnly Property OptionsView As New LayoutOptionsView

	Public Property Root As LayoutControlGroup
		Get
			Return m_Root
		End Get
		Set(value As LayoutControlGroup)
			m_Root = value
			If Not m_Init Then ShowCaptions()
		End Set
	End Property

	Private Sub ShowCaptions()
		If m_Root Is Nothing Then Return
		m_Root.Owner = Me
		m_Root.Update()
	End Sub

	Protected Overrides Sub OnCreateControl()
		MyBase.OnCreateControl()
		ShowCaptions()
	End Sub

	Public Sub BeginInit() Implements ISupportInitialize.BeginInit
		m_Init = True
	End Sub

	Public Sub EndInit() Implements ISupportInitialize.EndInit
		m_Init = False
		ShowCaptions()
	End Sub
End Class
End Namespace

Namespace DevExpress.XtraTab
Public Class XtraTabPage
	Inherits TabPage
End Class

Public Class XtraTabControl
	Inherits TabControl
	Implements ISupportInitialize
	Private m_Selected As XtraTabPage

	Public Property SelectedTabPage As XtraTabPage
		Get
			Return If(TryCast(SelectedTab, XtraTabPage), m_Selected)
		End Get
		Set(value As XtraTabPage)
			m_Selected = value
			If value IsNot Nothing AndAlso TabPages.Contains(value) Then SelectedTab = value
		End Set
	End Property

	Public Sub BeginInit() Implements ISupportInitialize.BeginInit : End Sub
	Public Sub EndInit() Implements ISupportInitialize.EndInit
		SelectedTabPage = m_Selected
	End Sub
End Class
End Namespace
