' Stand-in for DevExpress (not available here): bar items (XtraBars) and a ribbon (XtraBars.Ribbon)
' shown as tool strips: one for the page captions, one for the buttons of the selected page's groups.
Imports System.ComponentModel
Imports DevExpress.Utils

Namespace DevExpress.XtraBars
Public Enum BarItemLinkAlignment
	[Default]
	Left
	Right
End Enum

Public Class ItemClickEventArgs
	Inherits EventArgs

	Public Sub New(item As BarItem)
		Me.Item = item
	End Sub

	Public ReadOnly Property Item As BarItem
End Class

Public Delegate Sub ItemClickEventHandler(sender As Object, e As ItemClickEventArgs)

''' <summary>A command; each place that shows it holds a tool strip item (a link) kept in step with it.</summary>
Public Class BarItem
	Inherits Component
	Private m_Caption As String = ""
	Private m_Enabled As Boolean = True
	Friend ReadOnly Links As New List(Of ToolStripItem)
	Public Property Id As Integer
	Public Property Name As String = ""
	Public ReadOnly Property ImageOptions As New ImageOptions
	Public Event ItemClick As ItemClickEventHandler

	Public Property Caption As String
		Get
			Return m_Caption
		End Get
		Set(value As String)
			m_Caption = If(value, "")
			For Each l As ToolStripItem In Links
				l.Text = m_Caption
			Next
		End Set
	End Property

	''' <summary>False shows the item disabled; clicks then do nothing.</summary>
	Public Property Enabled As Boolean
		Get
			Return m_Enabled
		End Get
		Set(value As Boolean)
			m_Enabled = value
			For Each l As ToolStripItem In Links
				l.Enabled = value
			Next
		End Set
	End Property

	''' <summary>Raises ItemClick, unless the item is disabled.</summary>
	Public Sub PerformClick()
		If m_Enabled Then RaiseEvent ItemClick(Me, New ItemClickEventArgs(Me))
	End Sub

	Friend Function AddLink(link As ToolStripItem) As ToolStripItem
		link.Text = m_Caption
		link.Enabled = m_Enabled
		link.Tag = Me
		Links.Add(link)
		Return link
	End Function

	Friend Overridable Function CreateLink() As ToolStripItem
		Dim b = AddLink(New ToolStripButton())
		AddHandler b.Click, Sub(s, e) PerformClick()
		Return b
	End Function
End Class

Public Class BarButtonItem
	Inherits BarItem
End Class

Public Class BarStaticItem
	Inherits BarItem

	Friend Overrides Function CreateLink() As ToolStripItem
		Return AddLink(New ToolStripStatusLabel())
	End Function
End Class

Public Class BarEditItem
	Inherits BarItem
	Public Property Alignment As BarItemLinkAlignment
	Public Property EditWidth As Integer
End Class
End Namespace

Namespace DevExpress.XtraBars.Ribbon
Public Class RibbonPageGroup
	Public Property Name As String = ""
	Public Property Text As String = ""
	Public ReadOnly Property ItemLinks As New List(Of BarItem)
End Class

Public Class RibbonPage
	Public Property Name As String = ""
	Public Property Text As String = ""
	Public ReadOnly Property Groups As New List(Of RibbonPageGroup)
End Class

''' <summary>
''' ShowCustomizeItem is only stored in this stub: no quick access toolbar is drawn, unlike
''' DevExpress, which shows one.
''' </summary>
Public Class RibbonQuickAccessToolbar
	Public Property ShowCustomizeItem As Boolean = True
End Class

''' <summary>Page captions on a first tool strip; on a second one the buttons of the selected page,
''' group after group. The strips are rebuilt at EndInit, when first shown and when the page changes.</summary>
Public Class RibbonControl
	Inherits Control
	Implements ISupportInitialize
	Private ReadOnly m_Tabs As New ToolStrip With {.GripStyle = ToolStripGripStyle.Hidden, .Dock = DockStyle.Top}
	Private ReadOnly m_Bar As New ToolStrip With {.GripStyle = ToolStripGripStyle.Hidden, .Dock = DockStyle.Top, .ImageScalingSize = New Size(32, 32)}
	Private m_Page As RibbonPage
	Public ReadOnly Property Items As New List(Of BarItem)
	Public ReadOnly Property Pages As New List(Of RibbonPage)
	Public ReadOnly Property ApplicationButtonImageOptions As New ImageOptions
	''' <summary>
	''' This item is only stored here and never shown, whereas DevExpress shows an expand/collapse
	''' button on the ribbon.
	''' </summary>
	Public ReadOnly Property ExpandCollapseItem As New BarButtonItem
	Public ReadOnly Property SearchEditItem As New BarEditItem
	Public ReadOnly Property Toolbar As New RibbonQuickAccessToolbar
	Public Property LargeImages As Object
	Public Property MaxItemId As Integer

	Public Sub New()
		Dock = DockStyle.Top
		Controls.Add(m_Bar)
		Controls.Add(m_Tabs)
		AddHandler m_Tabs.Click, Sub(s, e) OnClick(e)
		AddHandler m_Bar.Click, Sub(s, e) OnClick(e)
	End Sub

	Public Property SelectedPage As RibbonPage
		Get
			Return m_Page
		End Get
		Set(value As RibbonPage)
			m_Page = value
			Rebuild()
		End Set
	End Property

	''' <summary>
	''' This stub shows pages as buttons on one tool strip and the selected page's items on another.
	''' The DevExpress RibbonControl instead draws its own tabs and captioned groups.
	''' </summary>
	Private Sub Rebuild()
		For Each strip As ToolStrip In {m_Tabs, m_Bar}
			For Each t As ToolStripItem In strip.Items
				Dim owner = TryCast(t.Tag, BarItem)
				If owner IsNot Nothing Then owner.Links.Remove(t)
			Next
			strip.Items.Clear()
		Next
		If m_Page Is Nothing OrElse Not Pages.Contains(m_Page) Then m_Page = Pages.FirstOrDefault()
		For Each p As RibbonPage In Pages
			Dim page = p
			Dim tab As New ToolStripButton(p.Text) With {.Checked = p Is m_Page}
			AddHandler tab.Click, Sub(s, e) SelectedPage = page
			m_Tabs.Items.Add(tab)
		Next
		If m_Page IsNot Nothing Then
			Dim images = TryCast(LargeImages, ImageCollection)
			For Each g As RibbonPageGroup In m_Page.Groups
				If m_Bar.Items.Count > 0 AndAlso g.ItemLinks.Count > 0 Then m_Bar.Items.Add(New ToolStripSeparator())
				For Each item As BarItem In g.ItemLinks
					Dim link = item.CreateLink()
					Dim index = item.ImageOptions.LargeImageIndex
					If images IsNot Nothing AndAlso index >= 0 AndAlso index < images.Images.Count Then link.Image = images.Images(index)
					If link.Image Is Nothing Then link.Image = item.ImageOptions.Image
					link.TextImageRelation = TextImageRelation.ImageAboveText
					link.ToolTipText = g.Text
					m_Bar.Items.Add(link)
				Next
			Next
		End If
		Height = 0
	End Sub

	Protected Overrides Sub SetBoundsCore(x As Integer, y As Integer, width As Integer, height As Integer, specified As BoundsSpecified)
		If m_Tabs IsNot Nothing Then height = m_Tabs.PreferredSize.Height + m_Bar.PreferredSize.Height
		MyBase.SetBoundsCore(x, y, width, height, specified)
	End Sub

	Protected Overrides Sub OnCreateControl()
		MyBase.OnCreateControl()
		Rebuild()
	End Sub

	Public Sub BeginInit() Implements ISupportInitialize.BeginInit : End Sub
	Public Sub EndInit() Implements ISupportInitialize.EndInit
		Rebuild()
	End Sub
End Class
End Namespace
