Imports ZalmeRel.BusinessLayer
Imports ZalmeRel.EntityObjects

''' <summary>The settings file of external servers and field bindings.</summary>
Public Class ExternalTableInfoTests
    ''' <summary>
    ''' One server config and one binding set share Id 7 and key "GuardataDefaultImport", so lookups
    ''' by id and key find both.
    ''' </summary>
    Private Shared Function Settings() As CLS_ExternalTable_Info
        Return New CLS_ExternalTable_Info With {
            .ServerConfig = New List(Of CLS_ExternalTable_InfoServerConfig) From {New CLS_ExternalTable_InfoServerConfig With {.Id = 7, .Key = "GuardataDefaultImport", .Server = "srv-alfa", .UserName = "usr-beta", .Password = "pwd-gama", .DataBaseName = "db-delta", .TableName = "tbl-epsilon"}},
            .BindingFields = New List(Of CLS_ExternalTable_InfoBindingFields) From {New CLS_ExternalTable_InfoBindingFields With {.ConfigId = 7, .ConfigKey = "GuardataDefaultImport", .Field = New List(Of CLS_ExternalTable_InfoBindingFieldsField) From {New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "UUID", .BindingFieldName = "uuid"}}}}}
    End Function

    <Fact>
    Public Sub SaveToFile_EncryptsTheServerValuesInTheFileOnly_AndLoadFromFileGivesThemBack()
        Dim file As String = Path.GetTempFileName()
        Dim info = Settings()
        info.SaveToFile(file)

        Dim text As String = IO.File.ReadAllText(file)
        ' None of the five server values may appear in plain text in the written file.
        For Each plain In {"srv-alfa", "usr-beta", "pwd-gama", "db-delta", "tbl-epsilon"}
            Assert.DoesNotContain(plain, text)
        Next
        ' Binding field names are written unencrypted.
        Assert.Contains("uuid", text)
        ' Encryption happens only in the file, so the object in memory still holds the plain
        ' password after saving.
        Assert.Equal("pwd-gama", info.ServerConfig(0).Password)
        Dim failure As Exception = Nothing
        ' The directory file & ".none" does not exist, so the save fails. It returns False and
        ' passes the exception back through failure. The in-memory values stay plain even on this
        ' failure path.
        Assert.False(info.SaveToFile(Path.Combine(file & ".none", "x.xml"), failure))
        Assert.Equal("pwd-gama", info.ServerConfig(0).Password)

        ' Loading decrypts the five server values back to their plain form.
        Dim loaded = CLS_ExternalTable_Info.LoadFromFile(file)
        Dim server = loaded.ServerConfig.Single()
        Assert.Equal({"srv-alfa", "usr-beta", "pwd-gama", "db-delta", "tbl-epsilon"}, {server.Server, server.UserName, server.Password, server.DataBaseName, server.TableName})
        Assert.Equal("uuid", loaded.BindingFields(0).Field(0).BindingFieldName)

        Dim copy As CLS_ExternalTable_Info = Nothing
        ' Serialize and Deserialize round-trip in memory. The result comes back through the ByRef
        ' copy.
        Assert.True(CLS_ExternalTable_Info.Deserialize(info.Serialize(), copy))
        Assert.Equal("srv-alfa", copy.ServerConfig(0).Server)
        ' XML with a different root element gives False and resets copy to Nothing.
        Assert.False(CLS_ExternalTable_Info.Deserialize("<Other/>", copy))
        Assert.Null(copy)
    End Sub

    <Fact>
    Public Sub LoadOrSaveFromFile_WritesOnlyWhenThereIsNoFile_AndTheConfigIsFoundByIdAndKey()
        ' A fresh GUID name guarantees that no file exists yet.
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".xml")
        ' With no file present, the instance's own settings are written and returned.
        Assert.Equal("srv-alfa", Settings().LoadOrSaveFromFile(file).ServerConfig(0).Server)
        ' The file now exists, so an empty instance loads it instead of overwriting it, and gets
        ' srv-alfa back.
        Assert.Equal("srv-alfa", New CLS_ExternalTable_Info().LoadOrSaveFromFile(file).ServerConfig(0).Server)

        ' Both the id and the key must match. A right key with id 8, or id 7 with another key,
        ' gives False.
        Assert.True(CLS_InterfazSql_BAL.ConfigExists(file, 7, "GuardataDefaultImport"))
        Assert.False(CLS_InterfazSql_BAL.ConfigExists(file, 8, "GuardataDefaultImport"))
        Assert.False(CLS_InterfazSql_BAL.ConfigExists(file, 7, "Other"))
        Assert.Equal(7, CLS_InterfazSql_BAL.FindFirstConfigIdByKey(file, "GuardataDefaultImport"))
        ' A key that is not present gives 0.
        Assert.Equal(0, CLS_InterfazSql_BAL.FindFirstConfigIdByKey(file, "Other"))
    End Sub
End Class

''' <summary>CLS_InterfazSql_BAL against the SQL Server stand-in.</summary>
Public Class InterfazSqlTests
    ''' <summary>
    ''' Only these columns are filled. The others come from the comprobantes layout and keep their
    ''' defaults.
    ''' </summary>
    Private Const Cols As String = "UUID, RFCEmisor, RFCReceptor, FechaTimbrado, FechaAlta, XML, Observaciones03"
    Private ReadOnly Bal As New CLS_InterfazSql_BAL With {.ConnectionString = Db.Cs("externa")}

    ''' <summary>
    ''' The table is rebuilt for each test, so updates and deletes in one test don't reach the
    ''' others. U1 and U3 are issued by EKU9003173C9, U2 is received by it, and U4 does not involve
    ''' it. U2 and U4 have no XML.
    ''' </summary>
    Public Sub New()
        Db.ExternalTable("t_cfdi", Cols,
            "'U1', 'EKU9003173C9', 'XAXX010101000', '2024-03-01 10:00', '2024-03-10', '<a/>', null",
            "'U2', 'AAA010101AAA', 'EKU9003173C9', '2024-03-05 23:00', '2024-03-06', null, ''",
            "'U3', 'EKU9003173C9', 'XAXX010101000', '2024-03-09', '2024-03-09', '<c/>', 'OK'",
            "'U4', 'AAA010101AAA', 'XAXX010101000', '2024-03-05', '2024-03-06', '<d/>', null")
    End Sub

    ''' <summary>
    ''' UUIDs are joined in the order the rows come back.
    ''' </summary>
    Private Shared Function Uuids(ByVal dt As DataTable) As String
        Return String.Join(",", dt.Rows.Cast(Of DataRow).Select(Function(r) r("UUID")))
    End Function

    <Fact>
    Public Sub Comprobantes_AreTheCompanysRowsWithinTheDateRangeOfTheChosenColumn()
        ' The company matches as issuer (U1) or as receiver (U2). U2 is stamped 2024-03-05 23:00
        ' yet still falls within an end date of 2024-03-05, so the time of day is ignored.
        Dim emision = Bal.GetComprobantesPorFiltroFecha("EKU9003173C9", "t_cfdi", 0, "2024-03-01", "2024-03-05", "FechaEmision", Db.Cs("externa"))
        Assert.Equal("U1,U2", Uuids(emision))
        ' The result carries extra ResultMessage and IsValid columns, set to empty strings.
        Assert.Equal("", emision.Rows(0)("ResultMessage"))
        Assert.Equal("", emision.Rows(0)("IsValid"))
        ' Filtering on FechaAlta 2024-03-06 matches U2 and U4, but U4 is not the company's.
        Assert.Equal("U2", Uuids(Bal.GetComprobantesPorFiltroFecha("EKU9003173C9", "t_cfdi", 0, "2024-03-06", "2024-03-06", "FechaAlta", Db.Cs("externa"))))
        ' U1 is outside 03-02..03-09 on both date columns, so only U2 and U3 remain.
        Assert.Equal("U2,U3", Uuids(Bal.GetComprobantes("EKU9003173C9", "t_cfdi", 0, "2024-03-02", "2024-03-09", Db.Cs("externa"))))
    End Sub

    <Fact>
    Public Sub Counts_Ranges_AndDateFilters()
        ' An empty filter counts all four rows.
        Assert.Equal(4, Bal.GetTotalCFDI("t_cfdi", ""))
        Assert.Equal(2, Bal.GetTotalCFDI("t_cfdi", "RFCEmisor = 'EKU9003173C9'"))
        ' Rows are ordered by UUID, then one is skipped and two are taken: U2, U3.
        Assert.Equal("U2,U3", Uuids(Bal.GetCFDIByRange("t_cfdi", 1, 2, "", "UUID")))
        ' U2 has a null XML and is left out, leaving U1, U3 and U4. Skipping one gives U3, U4, and
        ' the next line confirms the unskipped set.
        Assert.Equal("U3,U4", Uuids(Bal.GetXMLCFDIByRange("t_cfdi", 1, 5, "UUID, XML", "UUID <> ''", "UUID")))
        Assert.Equal("U1,U3,U4", Uuids(Bal.GetXMLCFDIByRange("t_cfdi", 0, 5, "UUID, XML", "", "UUID")))

        Dim both = CLS_InterfazSql_BAL.GetFilterByDateRange("FechaTimbrado", #3/5/2024#, #3/9/2024#)
        ' Both sides truncate the column to its day, which is why a 23:00 stamp still counts on
        ' its date.
        Assert.Equal("dateadd(DD,datediff(DD,0,cast(FechaTimbrado as date)),0) >= '2024-03-05' and dateadd(DD,datediff(DD,0,cast(FechaTimbrado as date)),0) <= '2024-03-09'", both)
        ' Stamped 03-05 through 03-09: U2, U3 and U4.
        Assert.Equal(3, Bal.GetTotalCFDI("t_cfdi", both))
        ' With a MinValue start only the upper bound applies: U1, U2 and U4 are on or before
        ' 03-05.
        Assert.Equal(3, Bal.GetTotalCFDI("t_cfdi", CLS_InterfazSql_BAL.GetFilterByDateRange("FechaTimbrado", Date.MinValue, #3/5/2024#)))
        ' Here the end date of 1 Jan 1700 imposes no limit, so only the lower bound applies and U3
        ' alone is on or after 03-06.
        Assert.Equal(1, Bal.GetTotalCFDI("t_cfdi", CLS_InterfazSql_BAL.GetFilterByDateRange("FechaTimbrado", #3/6/2024#, #1/1/1700#)))
        ' With neither bound set, the filter is empty.
        Assert.Equal("", CLS_InterfazSql_BAL.GetFilterByDateRange("FechaTimbrado", Date.MinValue, Date.MinValue))
    End Sub

    Private Shared Function Fields(ParamArray ByVal Pairs As String()) As CLS_ExternalTable_InfoBindingFields
        ' Each pair is "FieldName=BindingFieldName". A pair without "=" uses the same text for
        ' both, so "UUID" binds to the column "UUID".
        Return New CLS_ExternalTable_InfoBindingFields With {.ConfigId = 1, .ConfigKey = "ZalrevikDefaultImport", .Field = Pairs.Select(Function(p) New CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = p.Split("="c)(0), .BindingFieldName = p.Split("="c).Last}).ToList()}
    End Function

    <Fact>
    Public Sub ColumnChecks_PassOrNameWhatIsMissing()
        ' Column names come back in lower case.
        Assert.Contains("fechaalta", Bal.GetTableColumns("t_cfdi"))
        Assert.True(Bal.CheckColumns("t_cfdi", Fields("UUID=uuid", "Xml=xml")))
        ' "UUID" fails although uuid exists, so binding names are compared with exact case.
        ' Missing columns are listed in binding order.
        Assert.Equal("CheckColumns: La tabla t_cfdi no contiene las siguientes columnas: UUID, folio2.", Assert.Throws(Of Exception)(Function() Bal.CheckColumns("t_cfdi", Fields("UUID", "Xml=xml", "Folio=folio2"))).Message)
        ' A table whose columns cannot be read gives a separate error, not a list of missing
        ' columns.
        Assert.Equal("CheckColumns: No fue posible verificar las columnas de la tabla <nada>", Assert.Throws(Of Exception)(Function() Bal.CheckColumns("nada", Fields("UUID=uuid"))).Message)

        Dim server As New CLS_ExternalTable_InfoServerConfig With {.Id = 1, .Key = "ZalrevikDefaultImport", .Server = "localhost", .UserName = "guardata", .Password = "guardata", .DataBaseName = "externa", .TableName = "t_cfdi"}
        Dim xmlFields = Fields("Fecha=fechatimbrado", "RFC=rfcemisor", "Origen=no_hay", "TipoComprobante=tipocomprobante", "Serie=serie", "Folio=folio", "UUID=uuid", "Xml=xml")
        Dim info As New CLS_ExternalTable_Info With {.ServerConfig = New List(Of CLS_ExternalTable_InfoServerConfig) From {server}, .BindingFields = New List(Of CLS_ExternalTable_InfoBindingFields) From {xmlFields}}
        ' A fixed origin (no "VARIADO") needs no column of its own.
        Assert.True(Bal.LayoutCheckConfig(info, 1, "ZalrevikDefaultImport"))

        ' Runs LayoutCheckConfig for a given id and returns the message of the exception it must
        ' throw.
        Dim fails = Function(i As CLS_ExternalTable_Info, id As Integer) Assert.Throws(Of Exception)(Function() Bal.LayoutCheckConfig(i, id, "ZalrevikDefaultImport")).Message
        ' The lower-case "variado" still switches on the origin column check, so the value's case
        ' doesn't matter.
        server.CustomField1 = "variado"
        ' With a variable origin, the Origen binding must name an existing column, and no_hay does
        ' not.
        Assert.Equal("LayoutCheckConfig(1): La tabla <t_cfdi> no contiene las siguientes columnas: no_hay.", fails(info, 1))
        xmlFields.Field.RemoveAll(Function(f) f.FieldName = "Xml" OrElse f.FieldName = "Origen")
        ' Missing layout fields are named in the order Origen, Xml.
        Assert.Equal("LayoutCheckConfig(1): La configuración no contiene todos los campos de layout: Origen, Xml.", fails(info, 1))
        ' For id 2 the server config is reported missing before the missing bindings.
        Assert.Equal("LayoutCheckConfig(2): No existe la configuración del server.", fails(info, 2))
        server.TableName = "nada"
        ' The unreadable table is reported even though Origen and Xml are still missing, so the
        ' table is read before the layout fields are checked.
        Assert.Equal("LayoutCheckConfig(1): No fue posible verificar las columnas de la tabla <nada>.", fails(info, 1))
        info.BindingFields(0).ConfigId = 9
        ' A server for id 1 exists, but no binding set carries ConfigId 1.
        Assert.Equal("LayoutCheckConfig(1): No existe la configuración de campos del layout.", fails(info, 1))
        info.BindingFields.Clear()
        Assert.Equal("LayoutCheckConfig(1): No existe ninguna configuración de campos.", fails(info, 1))
        info.ServerConfig.Clear()
        Assert.Equal("LayoutCheckConfig(1): No existe ninguna configuración de servidor.", fails(info, 1))
        ' Each message carries the requested id in parentheses, even when info is Nothing.
        Assert.Equal("LayoutCheckConfig(1): No se recibió el parámetro <ExternalTableInfo>.", fails(Nothing, 1))
    End Sub

    <Fact>
    Public Sub StatusUpdates_ChangeOnlyTheirRows()
        ' Matching rows get "1" in the XML column for status "S". "U'4" matches no row, and its
        ' quote does not break the statement.
        Bal.UpdateStatuImport("t_cfdi", New List(Of String) From {"U1", "U'4"}, "XML", "UUID", "S", Db.Cs("externa"))
        Assert.Equal("U1=1,U2=,U3=<c/>,U4=<d/>", String.Join(",", Db.Rows("externa", "select UUID, XML from t_cfdi order by UUID").Cast(Of DataRow).Select(Function(r) r(0) & "=" & r(1))))

        Dim binding = Fields("UUID=UUID", "Observaciones3=Observaciones03")
        ' The count is the rows updated. U2 had an empty Observaciones03 and is updated. U3
        ' already held "OK" and is left as it was.
        Assert.Equal(1, Bal.UpdateExternalImportationStatus("t_cfdi", binding, "U2", "OK"))
        Assert.Equal(0, Bal.UpdateExternalImportationStatus("t_cfdi", binding, "U3", "FOLIO DUPLICADO"))
        ' Without an Observaciones3 binding there is no column to write to, so the call throws.
        Assert.Equal("UpdateExternalImportationStatus: No se encontró el campo <Observaciones3>", Assert.Throws(Of Exception)(Function() Bal.UpdateExternalImportationStatus("t_cfdi", Fields("UUID=UUID"), "U2", "OK")).Message)
        ' Rows with a status are deleted: U2, now "OK", and U3. U1 and U4, which have none,
        ' remain.
        Assert.Equal(2, Bal.DeleteProcessed("t_cfdi", "Observaciones03"))
        Assert.Equal("U1,U4", String.Join(",", Db.Rows("externa", "select UUID from t_cfdi order by UUID").Cast(Of DataRow).Select(Function(r) r(0))))
    End Sub

    <Fact>
    Public Sub ServerCatalog_AndTheViewConfigTable()
        ' The database list needs a connection to master.
        Bal.ConnectionString = Db.Cs("master")
        Assert.Superset(New HashSet(Of String) From {"master", "guardata", "externa"}, New HashSet(Of String)(Bal.GetDatabases().Rows.Cast(Of DataRow).Select(Function(r) CStr(r("name")))))
        Bal.ConnectionString = Db.Cs("externa")
        ' Views such as vw_clientes are listed, but system catalog tables are not.
        Dim tables = Bal.GetTablesName().Rows.Cast(Of DataRow).Select(Function(r) CStr(r(0))).ToList()
        Assert.Contains("vw_clientes", tables)
        Assert.Contains("t_cfdi", tables)
        Assert.DoesNotContain("pg_class", tables)
        Assert.Contains("observaciones03", Bal.GetColumnsNameByExternalTable("t_cfdi").Rows.Cast(Of DataRow).Select(Function(r) CStr(r("ColumnName"))))

        Bal.ConnectionString = Db.Cs("pruebas")
        ' Both the table and its table type are dropped, so the first pass creates them from
        ' nothing and the second runs against existing objects.
        Db.Exec("pruebas", "drop table if exists GConfigVistas; drop type if exists VTTGConfigVistas cascade")
        For i = 1 To 2
            Bal.CreaVariableTipoTabla(Db.Cs("pruebas"))
            Assert.Equal({"id", "server", "username", "password", "databasename", "tablename"}, Bal.CeateTableConfigVista().Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName.ToLower))
        Next
        ' After two passes the table type still has six attributes, so repeating the call adds
        ' none.
        Assert.Equal(6, Db.Rows("pruebas", "select attname from pg_attribute where attrelid = 'vttgconfigvistas'::regclass and attnum > 0").Count)
    End Sub
End Class
