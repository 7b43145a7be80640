Imports LORVAVEX.PROCNASA.DataAccess
Imports ZalmeRel.BusinessLayer

''' <summary>
''' A caller of the ZalmeRel library: lists the databases of a server and the views of one of them, then
''' reads the comprobantes of an RFC in a view by FechaAlta. Arguments (all optional): server, user,
''' password, database, view, RFC; the defaults are the sample of the database stand-in.
''' </summary>
Module Program
    Sub Main(ByVal args As String())
        Dim arg = Function(i As Integer, d As String) If(args.Length > i, args(i), d)
        Dim server = arg(0, "localhost"), user = arg(1, "guardata"), password = arg(2, "guardata")
        Dim database = arg(3, "externa"), view = arg(4, "vw_clientes"), rfc = arg(5, "EKU9003173C9")
        Dim bal As New CLS_InterfazSql_BAL With {.ConnectionString = SqlHelper.BuildSQLConnectionString(server, user, password, "master")}

        Console.WriteLine("Databases: " & String.Join(", ", bal.GetDatabases().Rows.Cast(Of DataRow).Select(Function(r) r(0))))
        bal.ConnectionString = SqlHelper.BuildSQLConnectionString(server, user, password, database)
        Console.WriteLine("Tables and views of {0}: {1}", database, String.Join(", ", bal.GetTablesName().Rows.Cast(Of DataRow).Select(Function(r) r(0))))

        Dim filter = String.Format("(RFCEmisor = '{0}' or RFCReceptor = '{0}')", rfc.Replace("'", "''"))
        Console.WriteLine("Comprobantes of {0} in {1}: {2}", rfc, view, bal.GetTotalCFDI(view, filter))
        Dim desde = Date.Today.AddDays(-7), hasta = Date.Today
        Dim dt = bal.GetComprobantesPorFiltroFecha(rfc, view, 0, desde.ToString("yyyy-MM-dd"), hasta.ToString("yyyy-MM-dd"), "FechaAlta", bal.ConnectionString)
        Console.WriteLine("With FechaAlta from {0:yyyy-MM-dd} to {1:yyyy-MM-dd}:", desde, hasta)
        For Each r As DataRow In dt.Rows
            Console.WriteLine("  {0} {1}-{2} {3} {4} -> {5} total {6}", r("UUID"), r("Serie"), r("Folio"), r("Origen"), r("RFCEmisor"), r("RFCReceptor"), r("Total"))
        Next
    End Sub
End Module
