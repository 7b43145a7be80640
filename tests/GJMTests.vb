Imports EvteTor.Forms

''' <summary>GJM: the import by date range (xGDC450010) from the configured views into Guardata.</summary>
Public Class GJMTests
    ''' <summary>
    ''' This is the column list of the external view, in the order in which Row writes its values.
    ''' </summary>
    Friend Const Columns As String = "UUID, TipoComprobante, Origen, RFCEmisor, RFCReceptor, FechaTimbrado, FechaAlta, Moneda, Version, Folio, Serie, RazonSocialEmisor, RazonSocialReceptor, FechaFacturacion, TipoDeCambio, Subtotal, Iva, Total, UsoCFDI"

    ''' <summary>A comprobante of the external view, with its mandatory fields filled unless Moneda is null.</summary>
    Friend Shared Function Row(ByVal UUID As String, ByVal Tipo As String, ByVal Origen As String, ByVal Emisor As String, ByVal Receptor As String, ByVal Fecha As Date, Optional ByVal Moneda As String = "'MXN'") As String
        ' The arguments go into SQL text as they are, so they must hold no single quote, and
        ' Moneda is itself an SQL literal ("null" for a missing one). Fecha fills FechaTimbrado
        ' and FechaAlta, and FechaFacturacion is always 2024-04-30. Folio is F plus the UUID and
        ' Serie is A, so G1 becomes comprobante A-FG1.
        Return String.Format("'{0}', '{1}', '{2}', '{3}', '{4}', '{5:yyyy-MM-dd}', '{5:yyyy-MM-dd}', {6}, '4.0', 'F{0}', 'A', 'Emisor {3}', 'Receptor {4}', '2024-04-30', 1, 100, 16, 116, 'G03'", UUID, Tipo, Origen, Emisor, Receptor, Fecha, Moneda)
    End Function

    Public Sub New()
        Db.ResetGuardata()
        ' Every test imports from t_gjm, dated by Fecha de Timbrado unless a test changes
        ' GeneralConfig.
        Db.ConfigureViews("t_gjm")
        Db.Exec("pruebas", "update GeneralConfig set TipoFecha = 'Fecha de Timbrado'")
    End Sub

    ''' <summary>Opens GJM through the program's start, picks the filter and the dates, and presses Importar (or does Press instead).</summary>
    Private Shared Sub Import(ByVal Filter As Integer, ByVal Desde As Object, ByVal Hasta As Object, Optional ByVal Press As Action(Of xGDC450010) = Nothing)
        UI.Start("GJM [ProjectId=2]", Sub(f)
                                          Dim gjm = DirectCast(f, xGDC450010)
                                          ' Desde and Hasta are Object so a test can leave them
                                          ' Nothing; a given Press replaces the click on Importar.
                                          gjm.FltFhaComboBoxEdit.SelectedIndex = Filter
                                          gjm.FechaIniDateEdit.EditValue = Desde
                                          gjm.FechaFinDateEdit.EditValue = Hasta
                                          If Press Is Nothing Then gjm.SearchBarButtonItem.PerformClick() Else Press(gjm)
                                          f.Close()
                                      End Sub)
    End Sub

    Private Shared Function Log(ByVal Folder As String, ByVal Pattern As String) As String()
        ' Single fails the test unless exactly one file matches; blank lines are dropped.
        Return File.ReadAllLines(Directory.GetFiles(Folder, Pattern).Single()).Where(Function(l) l <> "").ToArray()
    End Function

    Private Shared Function Masters(Optional ByVal Database As String = "pruebas") As String
        ' Each master gives one UUID|Origen|TipoComprobante|Año|Mes|AgrupacionId|linked string,
        ' space-separated and ordered by UUID. Linked says whether gComprobante.IdgMaestra points
        ' at that master, e.g. G1|Clientes|ingreso|2024|Abril|0|True.
        Return String.Join(" ", Db.Rows(Database, "select m.UUID, m.Origen, m.TipoComprobante, m.Año, m.Mes, m.AgrupacionId, c.IdgMaestra = m.ID from gMaestra m join gComprobante c on c.UUID = m.UUID order by m.UUID").Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)))
    End Function

    <Fact>
    Public Sub Importar_WritesEachValidRowOfTheRangeIntoGuardata_AndLogsEveryRow()
        ' With range May 1–31 and filter 0, G1 and G2 are imported and G3 is refused for its null
        ' Moneda. G4 (June 1) lies outside the range, and G5 has EKU9003173C9 on neither side;
        ' neither G4 nor G5 appears in this log.
        Db.ExternalTable("t_gjm", Columns,
            Row("G1", "I", "Clientes", "EKU9003173C9", "XAXX010101000", #5/10/2024#),
            Row("G2", "E", "Proveedores", "AAA010101AAA", "EKU9003173C9", #5/31/2024#),
            Row("G3", "I", "Clientes", "EKU9003173C9", "XAXX010101000", #5/12/2024#, "null"),
            Row("G4", "I", "Clientes", "EKU9003173C9", "XAXX010101000", #6/1/2024#),
            Row("G5", "I", "Clientes", "AAA010101AAA", "XAXX010101000", #5/10/2024#))
        ' With Fecha de Facturación, both masters are expected in Abril (FechaFacturacion is
        ' 2024-04-30), even though the range is May.
        Db.Exec("pruebas", "update GeneralConfig set TipoFecha = 'Fecha de Facturación'")
        Dim folder = Db.LogFolder()
        Import(0, #5/1/2024#, #5/31/2024#)

        Assert.Equal({"Proceso Finalizado."}, UI.Messages)
        Assert.Equal("G1|Clientes|ingreso|2024|Abril|0|True G2|Proveedores|egreso|2024|Abril|0|True", Masters())
        Assert.Equal("Importado ok,Importado ok", String.Join(",", Db.Rows("pruebas", "select b.Message from gBitacora b join gMaestra m on m.ID = b.IdgMaestra order by m.UUID").Cast(Of DataRow).Select(Function(r) r(0))))
        ' Log lines read |UUID|n|1|message|, where n is 1 for the imported rows and 2 for the
        ' refused G3.
        Assert.Equal({"Inicia Importación de Vista t_gjm.", "|G1|1|1|Importado ok|", "|G2|1|1|Importado ok|", "|G3|2|1|El campo Valid: Moneda se encuentra vacio.|", "Termina Importación de Vista t_gjm."}, Log(folder, "Log_RFC_EKU9003173C9_*.txt"))
        Assert.Equal({"Proceso Finalizado."}, Log(folder, "Result_*.txt"))
    End Sub

    <Fact>
    Public Sub ARowAlreadyImported_IsReportedAndNotWrittenAgain()
        Db.ExternalTable("t_gjm", Columns, Row("G1", "I", "Clientes", "EKU9003173C9", "XAXX010101000", #5/10/2024#))
        ' A master with ID 5 for G1 already exists, and the first import is expected to link the
        ' new comprobante to it rather than add a master.
        Db.Exec("pruebas", "insert into gMaestra (ID, UUID) values (5, 'G1')")
        Import(1, #5/10/2024#, #5/10/2024#)
        Assert.Equal(5, Db.Scalar("pruebas", "select IdgMaestra from gComprobante"))
        Dim folder = Db.LogFolder()
        Import(1, #5/10/2024#, #5/10/2024#)
        ' The second run is refused with Serie-Folio A-FG1, and neither table grows.
        Assert.Contains("|G1|2|1|Ya existe el comprobante A-FG1|", Log(folder, "Log_RFC_*.txt"))
        Assert.Equal(1, Db.Rows("pruebas", "select * from gMaestra").Count)
        Assert.Equal(1, Db.Rows("pruebas", "select * from gComprobante").Count)
    End Sub

    <Fact>
    Public Sub OrigenAndTipoComprobante_FollowTheRulesOfTheMaster()
        Db.ExternalTable("t_gjm", Columns,
            Row("R1", "P", "pagos", "EKU9003173C9", "XAXX010101000", #5/1/2024#),
            Row("R2", "I", "Pagos", "AAA010101AAA", "EKU9003173C9", #5/1/2024#),
            Row("R3", "e", "proveedor", "AAA010101AAA", "EKU9003173C9", #5/1/2024#),
            Row("R4", "N", "recibonomina", "EKU9003173C9", "XAXX010101000", #5/1/2024#),
            Row("R5", "T", "clientes", "EKU9003173C9", "XAXX010101000", #5/1/2024#),
            Row("R6", "Otro", "Clientes", "EKU9003173C9", "XAXX010101000", #5/1/2024#))
        ' These are groupings 7 to 10. The expected ids are 9 for R1, 7 for R4 (not 10, the only
        ' inserted row ending in 'nomina'), 8 for R5 and R6, and 0 where none fits.
        Db.Exec("pruebas", "insert into gAgrupaciones values (7, 'Sin Clasificar', 'Recibos de Nómina', 'egreso'), (8, 'Sin Clasificar', 'Clientes', 'ingreso'), (9, 'Sin Clasificar', 'Clientes', 'pago'), (10, 'Nomina', 'Recibos de Nómina', 'nomina')")
        Import(0, #5/1/2024#, #5/1/2024#)
        Assert.Equal("R1|Clientes|pago|2024|Mayo|9|True R2|Proveedores|pago|2024|Mayo|0|True R3|Proveedores|egreso|2024|Mayo|0|True " &
                     "R4|Recibos de Nómina|nomina|2024|Mayo|7|True R5|Clientes|traslado|2024|Mayo|8|True R6|Clientes|otro|2024|Mayo|8|True", Masters())
    End Sub

    <Fact>
    Public Sub ARowOfACompanyWithItsOwnConnection_GoesToThatCompanysDatabase()
        ' t_estudio is built only once, with the Guardata.sql schema plus an empty GeneralConfig,
        ' and later runs only clear its two tables.
        If Db.Scalar("master", "select count(*) from pg_database where datname = 't_estudio'") = 0 Then
            Db.Exec("master", "create database t_estudio")
            Db.Exec("t_estudio", File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../ZalmeRel/Schema/Guardata.sql")) & "; create table GeneralConfig (TipoFecha varchar(50))")
        End If
        Db.Exec("t_estudio", "delete from gMaestra; delete from gComprobante")
        ' Receptor XAXX010101000 is mapped to t_estudio and BBB010101BBB to master. S0's receptor
        ' is the latter, and nothing here reads master.
        Db.Exec("pruebas", String.Format("insert into gCompCon values ('XAXX010101000', '{0}'), ('BBB010101BBB', '{1}')", Db.Cs("t_estudio"), Db.Cs("master")))
        Db.ExternalTable("t_gjm", Columns,
            Row("S0", "I", "Clientes", "EKU9003173C9", "BBB010101BBB", #5/1/2024#),
            Row("S1", "I", "Clientes", "EKU9003173C9", "XAXX010101000", #5/1/2024#),
            Row("S2", "I", "Proveedores", "AAA010101AAA", "EKU9003173C9", #5/1/2024#))
        Import(0, #5/1/2024#, #5/1/2024#)
        ' S1 is expected in t_estudio with Año 0 and an empty Mes, unlike S2 in pruebas (2024,
        ' Mayo); t_estudio's GeneralConfig has no row.
        Assert.Equal("S1|Clientes|ingreso|0||0|True", Masters("t_estudio"))
        Assert.Equal("S2|Proveedores|ingreso|2024|Mayo|0|True", Masters())
        ' The import must leave SystemConnectionString equal to Db.Cs("pruebas") after using
        ' another company's database.
        Assert.Equal(Db.Cs("pruebas"), LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
    End Sub

    <Fact>
    Public Sub Importar_RefusesMissingOrReversedDatesAndNoFilter_AndWithoutCompanyDataOffersTheBook()
        UI.Start("GJM [ProjectId=2]", Sub(f)
                                          Dim gjm = DirectCast(f, xGDC450010)
                                          ' Each press meets one missing condition in turn: both
                                          ' dates, the final date, the order (5/1 before 5/2), and
                                          ' the search criterion, which stays unselected.
                                          gjm.SearchBarButtonItem.PerformClick()
                                          gjm.FechaIniDateEdit.EditValue = #5/2/2024#
                                          gjm.SearchBarButtonItem.PerformClick()
                                          gjm.FechaFinDateEdit.EditValue = #5/1/2024#
                                          gjm.SearchBarButtonItem.PerformClick()
                                          gjm.FechaFinDateEdit.EditValue = #5/2/2024#
                                          gjm.SearchBarButtonItem.PerformClick()
                                          f.Close()
                                      End Sub)
        Assert.Equal({"seleccione una fecha inicial.", "seleccione una fecha final.", "La fecha inicial no debe ser mayor que la fecha final.", "seleccione un criterio de busqueda ([FechaEmision], [FechaAlta])."}, UI.Messages)
        ' With the extra 1 argument, no message is expected and no form may stay open.
        UI.Start("GJM 1 [ProjectId=2]")
        Assert.Empty(UI.Messages)
        Assert.Empty(Application.OpenForms)

        ' After Db.ResetGuardata(Nothing), the start is expected to ask for company data. Answered
        ' with Yes, it opens a form titled Book 1, while the script skips the GJM form itself.
        Db.ResetGuardata(Nothing)
        Dim opened As New List(Of String)
        UI.Start("GJM [ProjectId=2]", Sub(f)
                                          If TypeOf f Is xGDC450010 Then Return
                                          opened.Add(f.Text)
                                          f.Close()
                                      End Sub, DialogResult.Yes)
        Assert.Equal({String.Format("Configure los datos de la compañia antes de continuar.{0}¿Abrir configuración?", vbNewLine)}, UI.Messages)
        Assert.Equal({"Book 1"}, opened)
    End Sub

    <Fact>
    Public Sub Importar_PressedAgainWhileImporting_StartsNoSecondRun()
        Db.ExternalTable("t_gjm", Columns, Row("G1", "I", "Clientes", "EKU9003173C9", "XAXX010101000", #5/10/2024#))
        Dim folder = Db.LogFolder()
        Import(0, #5/10/2024#, #5/10/2024#, Sub(gjm)
                                                ' A WinForms timer ticks on the UI thread only while
                                                ' messages are pumped, so its click can come only
                                                ' during the first import. Using disposes the timer
                                                ' once that click returns, and Stop keeps it to one
                                                ' tick.
                                                Using again As New Timer With {.Interval = 1}
                                                    AddHandler again.Tick, Sub()
                                                                               again.Stop()
                                                                               gjm.SearchBarButtonItem.PerformClick()
                                                                           End Sub
                                                    again.Start()
                                                    gjm.SearchBarButtonItem.PerformClick()
                                                End Using
                                            End Sub)
        ' One message and one Result file show that the second press started no run.
        Assert.Equal({"Proceso Finalizado."}, UI.Messages)
        Assert.Single(Directory.GetFiles(folder, "Result_*"))
    End Sub

    <Fact>
    Public Sub UpdateComprobantes_SendsTheTableToTheExternalSystemsProcedure()
        Db.ExternalTable("t_upd", "UUID", "'U1'", "'U2'")
        Db.Exec("externa", "drop procedure if exists SP_UpdateComprobantes; drop type if exists TablaValType")
        ' This is T-SQL, and SqlHelper.Rewrite has a rule for each form used here: TYPE_ID, IF …
        ' begin … end, bracketed names, dbo., nvarchar and as table, plus the READONLY table
        ' argument read through unnest.
        Db.Exec("externa", "IF TYPE_ID(N'TablaValType') IS NULL begin CREATE TYPE dbo.TablaValType as table ([uuid] nvarchar(36), [EstImport] int, [Procesado] int, [Message] nvarchar(200)) end")
        Db.Exec("externa", "CREATE PROCEDURE SP_UpdateComprobantes @TablaVal TablaValType READONLY AS BEGIN UPDATE t_upd SET Observaciones03 = (SELECT Message FROM @TablaVal v WHERE v.uuid = t_upd.UUID) WHERE UUID IN (SELECT uuid FROM @TablaVal); END")
        Dim dt As New DataTable
        ' The untyped columns hold text. The one row names only U2, so U1's Observaciones03 is
        ' expected to stay empty.
        For Each c In {"uuid", "EstImport", "Procesado", "Message"}
            dt.Columns.Add(c)
        Next
        dt.Rows.Add("U2", 1, 1, "Importado ok")
        Call New xGDC450010().UpdateComprobantes(dt, Db.Cs("externa"))
        Assert.Equal("U1=,U2=Importado ok", String.Join(",", Db.Rows("externa", "select UUID, Observaciones03 from t_upd order by UUID").Cast(Of DataRow).Select(Function(r) r(0) & "=" & r(1))))
    End Sub
End Class
