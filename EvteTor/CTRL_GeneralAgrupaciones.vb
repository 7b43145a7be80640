' A user control that shows grouped totals in a pivot grid with a linked chart. A host passes a
' DataTable to LoadPivotGridData, and the grid and chart refresh from it. When the focused pivot
' cell changes, the rows behind that cell are copied into a DataTable and their distinct
' AgrupacionId values are stored in AgrupacionIdList before FocuserRowChanged is raised, so the
' host reads the list from its event handler. Setting IsResumenAnual to True locks the grid and
' removes the chart panel. Option Compare Text makes every string comparison and Select Case here
' case-insensitive.
Option Compare Text
Imports DevExpress.Utils
Imports DevExpress.XtraPivotGrid
Imports System.Data

Public Class CTRL_GeneralAgrupaciones
    Public Event FocuserRowChanged(sender As Object, e As EventArgs)
    Dim m_gMaestraList As List(Of ZalmeRel.EntityObjects.CLS_gMaestraInfo)
    Public m_anio As Integer = 0
    Public m_Mes As String = ""
    ''' <summary>
    ''' Only read when LoadPivotGridData rewraps an exception, where it is appended to the message.
    ''' </summary>
    Private LastUUID As String = ""
    Private m_IsResumenanual As Boolean
    Private m_AgrupacionIdList As List(Of Integer)
    ''' <summary>
    ''' Setting True calls HideResumenAnual, which disposes the chart panel, so the change is
    ''' one-way; setting False afterwards only changes the flag.
    ''' </summary>
    Property IsResumenAnual() As Boolean
        Get
            Return m_IsResumenanual
        End Get
        Set(ByVal value As Boolean)
            m_IsResumenanual = value
            If value = True Then
                HideResumenAnual()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Replaced by a new list on each focused-cell change that has drill-down rows, so a reference
    ''' the host kept from an earlier event is not updated.
    ''' </summary>
    Property AgrupacionIdList() As List(Of Integer)
        Get
            Return m_AgrupacionIdList
        End Get
        Set(ByVal value As List(Of Integer))
            m_AgrupacionIdList = value
        End Set
    End Property

    Public Property IsCancelledVisible As Boolean

    Sub New()
        InitializeComponent()
        LoadComboInformation()
        ' Wired with AddHandler rather than Handles, after the items are filled, so the view is
        ' only changed by later selections.
        AddHandler comboChartType.SelectedIndexChanged, AddressOf comboChartType_SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Lists the chart types; the designer starts the combo on Line.
    ''' </summary>
    Private Sub LoadComboInformation()
        comboChartType.Properties.Items.AddRange(New Object() {"Line", "Spline", "Area", "Bar", "Point", "Pie"})
    End Sub

    ''' <summary>
    ''' The chart takes the view of the picked type.
    ''' </summary>
    Private Sub comboChartType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Text that matches no case leaves the current series view unchanged; matching ignores
        ' case because of Option Compare Text.
        Select Case comboChartType.Text
            Case "Line" : chartControl1.SeriesTemplate.View = New DevExpress.XtraCharts.LineSeriesView()
            Case "Spline" : chartControl1.SeriesTemplate.View = New DevExpress.XtraCharts.SplineSeriesView()
            Case "Area" : chartControl1.SeriesTemplate.View = New DevExpress.XtraCharts.AreaSeriesView()
            Case "Bar" : chartControl1.SeriesTemplate.View = New DevExpress.XtraCharts.SideBySideBarSeriesView()
            Case "Point" : chartControl1.SeriesTemplate.View = New DevExpress.XtraCharts.PointSeriesView()
            Case "Pie" : chartControl1.SeriesTemplate.View = New DevExpress.XtraCharts.PieSeriesView()
        End Select
    End Sub

    Private Sub checkShowPointLabels_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles checkShowPointLabels.CheckedChanged
        ' Labels and crosshair are kept opposite: checked gives labels True and crosshair False,
        ' unchecked gives the reverse.
        Try
            ' Show/hide the point labels depending on the CheckBox's state: 
            chartControl1.SeriesTemplate.LabelsVisibility = If(checkShowPointLabels.Checked, DefaultBoolean.[True], DefaultBoolean.[False])
            ' Enable/disable crosshair cursor representing data points depending on the CheckBox's state: 
            chartControl1.CrosshairEnabled = If(checkShowPointLabels.Checked, DefaultBoolean.[False], DefaultBoolean.[True])
        Catch ex As Exception
            MessageBox.Show(ex.Message & Microsoft.VisualBasic.vbCrLf + ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Private Sub ceChartDataVertical_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ceChartDataVertical.CheckedChanged
        ' When checked, the chart builds its series from pivot columns instead of rows.
        PivotGridControl1.OptionsChartDataSource.ProvideDataByColumns = ceChartDataVertical.Checked
    End Sub
    ' Toggles data selection area maintained by end-users.
    Private Sub ceSelectionOnly_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ceSelectionOnly.CheckedChanged
        PivotGridControl1.OptionsChartDataSource.SelectionOnly = ceSelectionOnly.Checked
    End Sub

    Private Sub PivotGridControl1_CustomDrawCell(sender As Object, e As DevExpress.XtraPivotGrid.PivotCustomDrawCellEventArgs) Handles PivotGridControl1.CustomDrawCell
        Try
            If Not e Is Nothing Then

                ' Only the data field captioned Total is coloured, and only when its cell value is
                ' below zero.
                If e.DataField.Caption = "Total" Then
                    If e.Value < 0 Then
                        e.Appearance.ForeColor = Color.Red
                    End If
                End If


            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & Microsoft.VisualBasic.vbCrLf + ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub PivotGridControl1_CustomCellDisplayText(sender As Object, e As PivotCellDisplayTextEventArgs) Handles PivotGridControl1.CustomCellDisplayText
        Try
            If e.DataField.Caption = "Total" Then
                ' Two decimals, no leading zero, no parentheses and default grouping, with the
                ' currency symbol of the current culture, so 0.5 shows as the symbol followed by
                ' .50 and -1234.5 keeps a minus sign.
                e.DisplayText = FormatCurrency(e.Value, 2, TriState.False, TriState.False, TriState.UseDefault)
                If e.DataField.Caption = "Registros" Then
                    e.DisplayText = String.Format("{0:D}", e.Value)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & Microsoft.VisualBasic.vbCrLf + ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub
    Private Sub PivotGridControl1_FocusedCellChanged(sender As Object, e As EventArgs) Handles PivotGridControl1.FocusedCellChanged
        Try


            Dim src As DevExpress.XtraPivotGrid.PivotGridCells = PivotGridControl1.Cells
            ' The focused cell's info gives a drill-down source holding the underlying data rows
            ' aggregated into that cell.
            Dim pivotCellEventArgs As DevExpress.XtraPivotGrid.PivotCellEventArgs = src.GetFocusedCellInfo()
            Dim dtFilter As DataTable = ConvertPivotDrillDownDataSourceToDataTable(pivotCellEventArgs.CreateDrillDownDataSource())
            ' An empty drill-down, or a source that is not an ITypedList, leaves the previous list
            ' in place and raises no event.
            If dtFilter IsNot Nothing AndAlso dtFilter.Rows.Count > 0 Then
                Dim dvItem As DataView = New DataView(dtFilter)
                ' Keeps one row per distinct AgrupacionId; for ids 3, 3, 7, DBNull and 7 the list
                ' becomes 3 and 7. A data source without that column throws, which ends in the
                ' message box.
                dtFilter = dvItem.ToTable(True, "AgrupacionId")
                m_AgrupacionIdList = New List(Of Integer)
                For Each Xrow As DataRow In dtFilter.Rows
                    If Not IsDBNull(Xrow(0)) Then
                        m_AgrupacionIdList.Add(CInt(Xrow(0)))

                    End If
                Next
                ' Raised after the list is rebuilt, so handlers can read AgrupacionIdList
                ' directly.
                RaiseEvent FocuserRowChanged(sender, e)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message & Microsoft.VisualBasic.vbCrLf + ex.StackTrace, "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub


    ''' <summary>
    ''' Rebinds the grid and refreshes the chart; any failure is rethrown with LastUUID attached,
    ''' and the host's status message is cleared in every case.
    ''' </summary>
    Sub LoadPivotGridData(ByVal DataSource As DataTable)
        Try
            PivotGridControl1.DataSource = DataSource
            PivotGridControl1.RefreshData()
            chartControl1.RefreshData()
        Catch ex As Exception
            Throw New Exception(String.Format("LoadPivotGridData: {0}{1}Ultimo UUID{2}", ex.Message, vbCrLf, LastUUID))
        Finally
            SetProgramMessageToFront("")
        End Try

    End Sub
    Private Function GetdtStructure() As DataTable
        ' Builds an empty schema: Total, Registros, Iva and Subtotal are Double, AgrupacionId is
        ' Integer, and the rest use the DataColumn default type of String.
        Dim Xdatatable As New DataTable
        Dim NewCol As DataColumn

        Dim Xcols As String() = {"Mes", "Origen", "TipoComprobante", "Total", "Registros", "Agrupacion", "Iva", "Subtotal", "AgrupacionId"}
        For Each col As String In Xcols
            If col = "Total" Then
                NewCol = New DataColumn(col, GetType(Double))
            ElseIf col = "Registros" Then
                NewCol = New DataColumn(col, GetType(Double))
            ElseIf col = "Iva" Then
                NewCol = New DataColumn(col, GetType(Double))
            ElseIf col = "Subtotal" Then
                NewCol = New DataColumn(col, GetType(Double))
            ElseIf col = "AgrupacionId" Then
                NewCol = New DataColumn(col, GetType(Integer))
            Else
                NewCol = New DataColumn(col)
            End If

            Xdatatable.Columns.Add(NewCol)

        Next
        Return Xdatatable

    End Function
    Private Function getMontName(Mes As String) As String
        ' Prefixes the two-digit month number and keeps the caller's casing, so "marzo" returns
        ' "03-marzo"; empty, null or unknown names return Nothing.
        If Not String.IsNullOrEmpty(Mes) Then
            Select Case Mes.ToUpper
                Case "ENERO" : Return String.Format("01-{0}", Mes)
                Case "FEBRERO" : Return String.Format("02-{0}", Mes)
                Case "MARZO" : Return String.Format("03-{0}", Mes)
                Case "ABRIL" : Return String.Format("04-{0}", Mes)
                Case "MAYO" : Return String.Format("05-{0}", Mes)
                Case "JUNIO" : Return String.Format("06-{0}", Mes)
                Case "JULIO" : Return String.Format("07-{0}", Mes)
                Case "AGOSTO" : Return String.Format("08-{0}", Mes)
                Case "SEPTIEMBRE" : Return String.Format("09-{0}", Mes)
                Case "OCTUBRE" : Return String.Format("10-{0}", Mes)
                Case "NOVIEMBRE" : Return String.Format("11-{0}", Mes)
                Case "DICIEMBRE" : Return String.Format("12-{0}", Mes)

            End Select
        End If

        Return Nothing
    End Function
    Private Function GetMonthNumber(NombreMes As String) As Integer
        ' Month names match case-insensitively; empty, null or unknown names return 0.
        If Not String.IsNullOrEmpty(NombreMes) Then
            Select Case NombreMes.ToUpper
                Case "ENERO" : Return 1
                Case "FEBRERO" : Return 2
                Case "MARZO" : Return 3
                Case "ABRIL" : Return 4
                Case "MAYO" : Return 5
                Case "JUNIO" : Return 6
                Case "JULIO" : Return 7
                Case "AGOSTO" : Return 8
                Case "SEPTIEMBRE" : Return 9
                Case "OCTUBRE" : Return 10
                Case "NOVIEMBRE" : Return 11
                Case "DICIEMBRE" : Return 12
            End Select
        End If

        Return 0
    End Function
    Public Sub ShowGraph()
        ' Toggles the chart panel, keeping Panel1's visibility in step with the collapsed state.
        If SplitContainerControl1.IsPanelCollapsed Then
            SplitContainerControl1.Collapsed = False
            Panel1.Visible = True
        Else
            SplitContainerControl1.Collapsed = True
            Panel1.Visible = False
        End If
    End Sub

    Protected Function ConvertPivotDrillDownDataSourceToDataTable(ByVal source As PivotDrillDownDataSource) As DataTable
        Dim table As DataTable = New DataTable()
        ' The drill-down source is read through ITypedList so that its column names and types can
        ' be copied; if the cast fails an empty table with no columns is returned.
        Dim columns As System.ComponentModel.ITypedList = TryCast(source, System.ComponentModel.ITypedList)
        If columns Is Nothing Then
            Return table
        End If

        For Each pd As System.ComponentModel.PropertyDescriptor In columns.GetItemProperties(Nothing)
            table.Columns.Add(pd.Name, pd.PropertyType)
        Next

        For i As Integer = 0 To source.RowCount - 1
            Dim values As List(Of Object) = New List(Of Object)()
            ' Values are fetched by column name in the order the columns were added, so each array
            ' lines up with table.Columns for Rows.Add.
            For Each column As DataColumn In table.Columns
                values.Add(source.GetValue(i, column.ColumnName))
            Next

            table.Rows.Add(values.ToArray())
        Next

        Return table
    End Function

    Private Sub HideResumenAnual()
        ' Hides the month, IVA and subtotal fields and turns off customisation, editing, dragging,
        ' filtering and multi-selection, leaving a read-only fully expanded summary.
        MesPivotGridField.Visible = False
        IvaPivotGridField.Visible = False
        SubtotalPivotGridField.Visible = False
        PivotGridControl1.OptionsCustomization.AllowCustomizationForm = False
        PivotGridControl1.OptionsCustomization.AllowEdit = False
        PivotGridControl1.OptionsCustomization.AllowDrag = False
        PivotGridControl1.OptionsCustomization.AllowDragInCustomizationForm = False
        PivotGridControl1.OptionsCustomization.AllowFilter = False
        PivotGridControl1.OptionsSelection.MultiSelect = False
        PivotGridControl1.ExpandAll()

        ' The chart panel is disposed rather than collapsed, and the split container fills the
        ' control so the grid takes the whole area.
        SplitContainerControl1.Panel2.Dispose()
        SplitContainerControl1.Dock = DockStyle.Fill
        PivotGridControl1.OptionsChartDataSource.SelectionOnly = False
        ' Limits a selection to one row high, and with SelectionOnly off the chart no longer
        ' follows the selection.
        PivotGridControl1.OptionsSelection.MaxHeight = 1

    End Sub

    ''' <summary>
    ''' Lets the host rerun the focused-cell logic, for example after loading data, to rebuild
    ''' AgrupacionIdList and raise FocuserRowChanged with this control as sender.
    ''' </summary>
    Public Sub FocusedCellChanged()
        PivotGridControl1_FocusedCellChanged(Me, New EventArgs())
    End Sub

    Private Sub SetProgramMessageToFront(Message As String)
        Try
            ' The message is shown only when the parent form is that ribbon form type; otherwise
            ' nothing happens.
            Dim parentForm = TryCast(Me.ParentForm, LORVAVEX.MINETRA.WinForms.eBookGeneralRibbonForm)
            If parentForm IsNot Nothing Then
                parentForm.SetProgramMessage(Message)
                ' Pumps pending messages so the status text is painted before the caller
                ' continues.
                Application.DoEvents()
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
