''' <summary>
''' A host form for CTRL_GeneralAgrupaciones: it loads a small table of totals by month, origin, type and
''' grouping, opens the chart pane, and shows in its title the grouping ids behind the focused cell.
''' </summary>
Module Program
    Sub Main()
        Application.EnableVisualStyles()
        Dim form As New Form With {.Text = "CTRL_GeneralAgrupaciones", .Size = New Size(820, 460)}
        Dim agrupaciones As New EvteTor.CTRL_GeneralAgrupaciones With {.Dock = DockStyle.Fill}
        form.Controls.Add(agrupaciones)
        AddHandler agrupaciones.FocuserRowChanged, Sub() form.Text = "AgrupacionId: " & String.Join(", ", agrupaciones.AgrupacionIdList)

        Dim dt As New DataTable
        For Each col In {"Mes", "Origen", "TipoComprobante", "Agrupacion"}
            dt.Columns.Add(col)
        Next
        dt.Columns.Add("AgrupacionId", GetType(Integer))
        For Each col In {"Total", "Registros", "Iva", "Subtotal"}
            dt.Columns.Add(col, GetType(Double))
        Next
        dt.Rows.Add("Enero", "Clientes", "ingreso", "Ventas", 1, 1160, 2, 160, 1000)
        dt.Rows.Add("Enero", "Clientes", "ingreso", "Ventas", 1, 580, 1, 80, 500)
        dt.Rows.Add("Febrero", "Clientes", "ingreso", "Ventas", 1, 2320, 3, 320, 2000)
        dt.Rows.Add("Enero", "Proveedores", "ingreso", "Compras", 2, 348, 1, 48, 300)
        dt.Rows.Add("Febrero", "Proveedores", "egreso", "Devoluciones", 3, -116, 1, -16, -100)
        agrupaciones.LoadPivotGridData(dt)
        agrupaciones.ShowGraph()
        Application.Run(form)
    End Sub
End Module
