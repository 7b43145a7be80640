' Stand-in for DevExpress (not available here): the chart control (XtraCharts). No chart is drawn:
' the control keeps its settings and paints a placeholder naming the series view type.
Imports System.ComponentModel
Imports DevExpress.Utils

Namespace DevExpress.XtraCharts
Public Enum NumericFormat
	General
	Number
	Currency
	Percent
End Enum

Public Enum ScaleType
	Qualitative
	Numerical
	DateTime
	Auto
End Enum

Public Class NumericOptions
	Public Property Format As NumericFormat = NumericFormat.General
End Class

Public Class AxisLabel
	Public Property Staggered As Boolean
End Class

Public Class AxisTitle
	Public Property Text As String = ""
End Class

Public Class RangeBase
	Public Property SideMarginsEnabled As Boolean = True
End Class

Public Class AxisRange
	Inherits RangeBase
	Public ReadOnly Property ScrollingRange As New RangeBase
End Class

Public Class Axis
	Public ReadOnly Property Label As New AxisLabel
	Public ReadOnly Property Range As New AxisRange
	Public ReadOnly Property Title As New AxisTitle
	Public ReadOnly Property NumericOptions As New NumericOptions
	Public Property VisibleInPanesSerializable As String = ""
End Class

Public Class Diagram
	Implements ISupportInitialize

	Public Sub BeginInit() Implements ISupportInitialize.BeginInit : End Sub
	Public Sub EndInit() Implements ISupportInitialize.EndInit : End Sub
End Class

Public Class XYDiagram
	Inherits Diagram
	Public ReadOnly Property AxisX As New Axis
	Public ReadOnly Property AxisY As New Axis
End Class

Public Class PointOptions
	Public ReadOnly Property ValueNumericOptions As New NumericOptions
End Class

Public Class SeriesLabelBase
	Implements ISupportInitialize
	Public Property PointOptions As New PointOptions

	Public Sub BeginInit() Implements ISupportInitialize.BeginInit : End Sub
	Public Sub EndInit() Implements ISupportInitialize.EndInit : End Sub
End Class

Public Class PointSeriesLabel
	Inherits SeriesLabelBase
	Public Property LineVisible As Boolean
End Class

''' <summary>Base of the series view types; the chart's SeriesTemplate.View can be changed at run time.</summary>
Public Class SeriesViewBase
	Implements ISupportInitialize

	Public Sub BeginInit() Implements ISupportInitialize.BeginInit : End Sub
	Public Sub EndInit() Implements ISupportInitialize.EndInit : End Sub
End Class

Public Class PointSeriesView
	Inherits SeriesViewBase
End Class

Public Class LineSeriesView
	Inherits SeriesViewBase
End Class

Public Class SplineSeriesView
	Inherits LineSeriesView
End Class

Public Class AreaSeriesView
	Inherits SeriesViewBase
End Class

Public Class BarSeriesView
	Inherits SeriesViewBase
End Class

Public Class SideBySideBarSeriesView
	Inherits BarSeriesView
End Class

Public Class PieSeriesView
	Inherits SeriesViewBase
End Class

Public Class SeriesBase
	Friend Owner As Control
	Private m_View As SeriesViewBase
	Public Property ArgumentDataMember As String = ""
	Public Property ArgumentScaleType As ScaleType = ScaleType.Auto
	Public Property CrosshairLabelPattern As String = ""
	Public Property Label As SeriesLabelBase = New PointSeriesLabel()
	Public Property LabelsVisibility As DefaultBoolean = DefaultBoolean.Default
	Public Property LegendPointOptions As New PointOptions
	Public Property SynchronizePointOptions As Boolean = True
	Public Property ValueDataMembersSerializable As String = ""

	Public Property View As SeriesViewBase
		Get
			Return m_View
		End Get
		Set(value As SeriesViewBase)
			m_View = value
			Owner?.Invalidate()
		End Set
	End Property
End Class

Public Class Series
	Inherits SeriesBase
End Class

Public Class Legend
	Public Property MaxHorizontalPercentage As Double = 100
End Class

Public Class ChartControl
	Inherits Control
	Implements ISupportInitialize
	''' <summary>
	''' Stored but never read in this stub, so no data is bound. DevExpress builds series from it.
	''' </summary>
	Public Property DataSource As Object
	Public Property Diagram As Diagram
	Public ReadOnly Property Legend As New Legend
	Public Property SeriesDataMember As String = ""
	Public Property SeriesSerializable As Series() = New Series() {}
	Public ReadOnly Property SeriesTemplate As New SeriesBase
	Public Property CrosshairEnabled As DefaultBoolean = DefaultBoolean.Default

	Public Sub New()
		SeriesTemplate.Owner = Me
		SetStyle(ControlStyles.ResizeRedraw, True)
	End Sub

	''' <summary>
	''' Only repaints the placeholder in this stub, whereas DevExpress reloads the data from
	''' DataSource.
	''' </summary>
	Public Sub RefreshData()
		Invalidate()
	End Sub

	''' <summary>
	''' Paints only the view type's name in gray text, unlike DevExpress, which draws the series,
	''' axes and legend.
	''' </summary>
	Protected Overrides Sub OnPaint(e As PaintEventArgs)
		MyBase.OnPaint(e)
		Dim view = If(SeriesTemplate.View?.GetType().Name, "no view")
		TextRenderer.DrawText(e.Graphics, "Chart (" & view & ")", Font, ClientRectangle, SystemColors.GrayText)
	End Sub

	Public Sub BeginInit() Implements ISupportInitialize.BeginInit : End Sub
	Public Sub EndInit() Implements ISupportInitialize.EndInit : End Sub
End Class
End Namespace
