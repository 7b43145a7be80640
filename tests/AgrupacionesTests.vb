Imports System.Globalization
Imports System.Threading
Imports EvteTor

''' <summary>CTRL_GeneralAgrupaciones hosted in a form, as another screen uses it.</summary>
Public Class AgrupacionesTests
    Implements IDisposable

    ''' <summary>
    ''' The fixed 820×460 host gives the docked control the same layout in every run.
    ''' </summary>
    Private ReadOnly Host As New Form With {.Size = New Size(820, 460)}
    Private ReadOnly Ctrl As New CTRL_GeneralAgrupaciones With {.Dock = DockStyle.Fill}

    Public Sub New()
        ' The en-US culture fixes the currency symbol and the separators that the formatted-text
        ' assertions below compare against.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        Host.Controls.Add(Ctrl)
        Host.Show()
        ' The Rows.Add calls fill the columns in this order: Mes, Origen, TipoComprobante and
        ' Agrupacion as text, AgrupacionId as Integer, then Total, Registros, Iva and Subtotal as
        ' Double.
        Dim dt As New DataTable
        For Each col In {"Mes", "Origen", "TipoComprobante", "Agrupacion"}
            dt.Columns.Add(col)
        Next
        dt.Columns.Add("AgrupacionId", GetType(Integer))
        For Each col In {"Total", "Registros", "Iva", "Subtotal"}
            dt.Columns.Add(col, GetType(Double))
        Next
        ' The two Enero Ventas rows (ids 1 and 4) share one cell with Total 1160 + 580 = 1740.
        ' Febrero Ventas holds only 0.5, and Devoluciones is a negative Enero total.
        dt.Rows.Add("Enero", "Clientes", "ingreso", "Ventas", 1, 1160, 1, 160, 1000)
        dt.Rows.Add("Enero", "Clientes", "ingreso", "Ventas", 4, 580, 1, 80, 500)
        dt.Rows.Add("Febrero", "Clientes", "ingreso", "Ventas", 1, 0.5, 1, 0, 0.5)
        dt.Rows.Add("Enero", "Proveedores", "egreso", "Devoluciones", 3, -116, 1, -16, -100)
        Ctrl.LoadPivotGridData(dt)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Host.Dispose()
    End Sub

    ''' <summary>The text and fore colour of a Total cell: X is the month column, Y the row.</summary>
    Private Function Cell(ByVal X As Integer, ByVal Y As Integer) As String
        ' Grid columns 0–2 hold Origen, Tipo Comprobante and Agrupacion, so month column X sits at
        ' index 3 + X. A red fore colour appends " red" to the text.
        Dim c = Ctrl.PivotGridControl1.Grid.Rows(Y).Cells(3 + X)
        Return c.FormattedValue & If(c.Style.ForeColor = Color.Red, " red", "")
    End Function

    <Fact>
    Public Sub FocusingACell_GivesTheDistinctGroupingIdsBehindIt_AndTheChartFollowsItsOptions()
        Dim raised As Integer = 0
        ' The handler is added after loading, so only events from the calls below are counted.
        AddHandler Ctrl.FocuserRowChanged, Sub() raised += 1
        Assert.Equal({"Origen", "Tipo Comprobante", "Agrupacion", "Enero Total", "Febrero Total"}, Ctrl.PivotGridControl1.Grid.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.HeaderText))
        ' On load, the first Total cell, Enero Ventas, is current (column index 3), and its ids
        ' are those of the two rows behind it.
        Assert.Equal({1, 4}, Ctrl.AgrupacionIdList)
        Assert.Equal(3, Ctrl.PivotGridControl1.Grid.CurrentCell.ColumnIndex)
        Ctrl.PivotGridControl1.Cells.FocusedCell = New Point(0, 0)
        Assert.Equal({1, 4}, Ctrl.AgrupacionIdList)
        Ctrl.PivotGridControl1.Cells.FocusedCell = New Point(0, 1)
        Ctrl.FocusedCellChanged()
        Assert.Equal({3}, Ctrl.AgrupacionIdList)
        Assert.Equal(3, raised)
        ' Febrero has no Devoluciones row, so this cell is empty, and both the expected list and
        ' the count of three stay as they were.
        Ctrl.PivotGridControl1.Cells.FocusedCell = New Point(1, 1)
        Assert.Equal({3}, Ctrl.AgrupacionIdList)
        Assert.Equal(3, raised)

        Dim combo = Ctrl.Panel1.Controls.OfType(Of DevExpress.XtraEditors.ComboBoxEdit).Single()
        Dim chart = Ctrl.SplitContainerControl1.Panel2.Controls.OfType(Of DevExpress.XtraCharts.ChartControl).Single()
        Assert.Equal({"Line", "Spline", "Area", "Bar", "Point", "Pie"}, combo.Properties.Items.Cast(Of String))
        Assert.Equal("Line", combo.Text)
        ' Index 3 is "Bar", which the chart takes as a side-by-side bar view.
        combo.SelectedIndex = 3
        Assert.IsType(Of DevExpress.XtraCharts.SideBySideBarSeriesView)(chart.SeriesTemplate.View)
        ' ShowGraph toggles: the first call opens the chart panel, and the second collapses it
        ' again.
        Ctrl.ShowGraph()
        Assert.False(Ctrl.SplitContainerControl1.IsPanelCollapsed)
        Assert.True(Ctrl.Panel1.Visible)
        Ctrl.ShowGraph()
        Assert.True(Ctrl.SplitContainerControl1.IsPanelCollapsed)

        Dim checks = Ctrl.Panel1.Controls.OfType(Of DevExpress.XtraEditors.CheckEdit).ToDictionary(Function(c) c.Properties.Caption)
        ' Each check is found by its caption. The asserts tie labels and crosshair, column order,
        ' and selection-only data to these three boxes.
        checks("Mostrar etiquetas").Checked = False
        Assert.Equal(DevExpress.Utils.DefaultBoolean.False, chart.SeriesTemplate.LabelsVisibility)
        Assert.Equal(DevExpress.Utils.DefaultBoolean.True, chart.CrosshairEnabled)
        checks("Ordenar por columna").Checked = True
        checks("Multiseleccion").Checked = False
        Assert.True(Ctrl.PivotGridControl1.OptionsChartDataSource.ProvideDataByColumns)
        Assert.False(Ctrl.PivotGridControl1.OptionsChartDataSource.SelectionOnly)
    End Sub

    <Fact>
    Public Sub TotalCells_ReadAsCurrency_NegativesInRed()
        ' The three cells hold 1740 for Enero Ventas, 0.5 for Febrero Ventas and -116 for Enero
        ' Devoluciones; the last is drawn in red.
        Assert.Equal("$1,740.00", Cell(0, 0))
        Assert.Equal("$.50", Cell(1, 0))
        Assert.Equal("-$116.00 red", Cell(0, 1))
    End Sub

    <Fact>
    Public Sub TheSummaryLayout_HidesMonthIvaSubtotalAndTheChart()
        ' The summary layout merges the months, so Ventas becomes 1740 + 0.5 = 1740.50 in a single
        ' Total column, and the chart panel is expected to be disposed rather than collapsed.
        Ctrl.IsResumenAnual = True
        Assert.False(Ctrl.MesPivotGridField.Visible)
        Assert.False(Ctrl.IvaPivotGridField.Visible)
        Assert.False(Ctrl.SubtotalPivotGridField.Visible)
        Assert.True(Ctrl.SplitContainerControl1.Panel2.IsDisposed)
        Assert.Equal({"Origen", "Tipo Comprobante", "Agrupacion", "Total"}, Ctrl.PivotGridControl1.Grid.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.HeaderText))
        Assert.Equal("$1,740.50", Cell(0, 0))
        Assert.Equal("-$116.00 red", Cell(0, 1))
    End Sub
End Class
