Imports System.Data.SqlClient
Imports System.Runtime.CompilerServices
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.Funciones
Imports System.Text
Imports LORVAVEX.PROCNASA.BusinessLayer


Namespace DataLayer
''' <summary>
''' Builds SQL Server statements as text and runs them through SqlHelper to read invoice rows
''' (comprobantes) from a view, to inspect databases, tables and columns, and to mark or delete
''' imported rows in external tables. Every method formats identifiers, filters and sort columns
''' straight into the statement; only values passed through sqlEscape are treated as quoted
''' literals. The connection comes from the ConnectionString property, which the constructor fills
''' from the global config, unless a method's optional connection argument overrides it. Status
''' handling runs in two steps: UpdateExternalImportationStatus or UpdateStatuImport stamps a status
''' column, and DeleteProcessed later removes every row whose status column is non-blank.
''' </summary>
Public Class CLS_InterfazSql_DAL
    ''' <summary>
    ''' Literal that GetComprobantesPorFechaFiltro compares fflt against; choosing it filters on the
    ''' FechaTimbrado column, not on a column of this name.
    ''' </summary>
    Dim FEmision As String = "FechaEmision"
    ''' <summary>
    ''' Literal that selects filtering on the FechaAlta column in GetComprobantesPorFechaFiltro.
    ''' </summary>
    Dim FAlta As String = "FechaAlta"
    Public Property ConnectionString As String

    ''' <summary>
    ''' If the configured string is null or empty, ConnectionString stays Nothing, so it must be set
    ''' before calling any method that falls back to it.
    ''' </summary>
    Public Sub New()
        If Not String.IsNullOrEmpty([GLOBAL].CONFIG.SystemConnectionString) Then
            Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
        End If
    End Sub


    ''' <summary>
    ''' Returns the rows where RFC is either the issuer or the receiver, limited to a stamping-date
    ''' window; the connection string is handed to SqlHelper exactly as passed.
    ''' </summary>
    Function GetComprobantes(ByVal RFC As String, ByVal Vista As String, ByVal bloque As Integer, Optional ByVal fini As String = "", Optional ByVal ffin As String = "", Optional _ConnectionString As String = "") As DataTable

        Try

            Dim strSQL As New StringBuilder

            ' AppendLine ends the select list with a line break, so the FROM clause can follow
            ' with no separator; ResultMessage and IsValid come back as empty-string columns in
            ' every row.
            strSQL.AppendLine("SELECT Maestra.version,Maestra.tipoComprobante,Maestra.folio,Maestra.serie,Maestra.uuid,Maestra.origen,Maestra.FechaTimbrado,Maestra.RazonSocialEmisor,
                Maestra.RazonSocialReceptor,Maestra.RFCEmisor,Maestra.RFCReceptor,Maestra.FechaFacturacion,Maestra.FormaDePago,Maestra.MetodoDePago,Maestra.Moneda,Maestra.TipoDeCambio,Maestra.Subtotal,
                Maestra.Iva,Maestra.Total,Maestra.Cancelado,Maestra.ClaveNomina,Maestra.TipoNomina,Maestra.PeriodicidadPago,Maestra.UsoCFDI,Maestra.Observaciones01,Maestra.Observaciones02,Maestra.Observaciones03,
                Maestra.Observaciones04,Maestra.Observaciones05,Maestra.Observaciones06,Maestra.Observaciones07,Maestra.Observaciones08,Maestra.Observaciones09,Maestra.Observaciones10,Maestra.ExtraNumerico01,
                Maestra.ExtraNumerico02,Maestra.ExtraNumerico03,Maestra.ExtraNumerico04,Maestra.ExtraNumerico05,Maestra.ExtraNumerico06,Maestra.ExtraNumerico07,Maestra.ExtraNumerico08,Maestra.ExtraNumerico09,
                Maestra.ExtraNumerico10,'' as ResultMessage,'' as IsValid")

            strSQL.AppendFormat("FROM {0} Maestra ", Vista)
            ' The WHERE text has no trailing space, which is why each date clause below starts
            ' with " and".
            strSQL.AppendFormat("WHERE (Maestra.RFCEmisor='{0}' OR Maestra.RFCReceptor='{0}' )", sqlEscape(RFC))

            ' Both bounds must be non-blank; if only one is given, the code falls through to the
            ' default single-day filter.
            If (Not String.IsNullOrWhiteSpace(fini) And Not String.IsNullOrWhiteSpace(ffin)) Then

                ' Implicit String-to-Date conversion uses the current culture; text that does not
                ' parse throws and is rewrapped by the Catch below.
                Dim iniDate As Date = fini
                Dim finDate As Date = ffin

                ' dateadd(dd, datediff(dd, 0, x), 0) cuts a value to midnight, so the comparison
                ' is per whole day and BETWEEN includes both end days; a stamp at 17:45 on the end
                ' day still matches.
                strSQL.AppendFormat(" and dateadd(dd, datediff(dd, 0, convert(varchar(25),Maestra.FechaTimbrado, 120)), 0) between dateadd(dd, datediff(dd, 0, convert(varchar(25),'{0}', 120)), 0) and dateadd(dd, datediff(dd, 0, convert(varchar(25),'{1}', 120)), 0)", iniDate.ToString("yyyy-MM-dd"), finDate.ToString("yyyy-MM-dd"))
            Else
                ' With no range, only rows stamped on the day before today on this machine's clock
                ' are returned.
                strSQL.AppendFormat(" and dateadd(dd, datediff(dd, 0, convert(varchar(25),Maestra.FechaTimbrado, 120)), 0) = dateadd(dd, datediff(dd, 0, convert(varchar(25),'{0}', 120)), 0)", DateTime.Now.AddDays(-1).ToString("yyyy-MM-dd"))
            End If

            Return SqlHelper.ExecuteDatatable(strSQL.ToString(), _ConnectionString, 600)
        Catch ex As Exception
            ' Every failure reaches the caller as a plain Exception whose message carries a method
            ' prefix; the original exception type is not kept.
            Throw New Exception(String.Format("GetComprobantes: {0}", ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' Same query as GetComprobantes, but fflt chooses the date column: "FechaEmision" filters on
    ''' FechaTimbrado, "FechaAlta" on FechaAlta, and any other value, including the empty default,
    ''' adds no date condition at all.
    ''' </summary>
    Function GetComprobantesPorFechaFiltro(ByVal RFC As String, ByVal Vista As String, ByVal bloque As Integer, Optional ByVal fini As String = "", Optional ByVal ffin As String = "", Optional ByVal fflt As String = "", Optional _ConnectionString As String = "") As DataTable

        Try
            Dim strSQL As New StringBuilder

            strSQL.AppendLine("SELECT Maestra.version,Maestra.tipoComprobante,Maestra.folio,Maestra.serie,Maestra.uuid,Maestra.origen,Maestra.FechaTimbrado,Maestra.RazonSocialEmisor,
                Maestra.RazonSocialReceptor,Maestra.RFCEmisor,Maestra.RFCReceptor,Maestra.FechaFacturacion,Maestra.FormaDePago,Maestra.MetodoDePago,Maestra.Moneda,Maestra.TipoDeCambio,Maestra.Subtotal,
                Maestra.Iva,Maestra.Total,Maestra.Cancelado,Maestra.ClaveNomina,Maestra.TipoNomina,Maestra.PeriodicidadPago,Maestra.UsoCFDI,Maestra.Observaciones01,Maestra.Observaciones02,Maestra.Observaciones03,
                Maestra.Observaciones04,Maestra.Observaciones05,Maestra.Observaciones06,Maestra.Observaciones07,Maestra.Observaciones08,Maestra.Observaciones09,Maestra.Observaciones10,Maestra.ExtraNumerico01,
                Maestra.ExtraNumerico02,Maestra.ExtraNumerico03,Maestra.ExtraNumerico04,Maestra.ExtraNumerico05,Maestra.ExtraNumerico06,Maestra.ExtraNumerico07,Maestra.ExtraNumerico08,Maestra.ExtraNumerico09,
                Maestra.ExtraNumerico10,'' as ResultMessage,'' as IsValid")

            strSQL.AppendFormat("FROM {0} Maestra ", Vista)
            strSQL.AppendFormat("WHERE (Maestra.RFCEmisor='{0}' OR Maestra.RFCReceptor='{0}' )", sqlEscape(RFC))

            ' The match is against the exact text held in FEmision and FAlta.
            Select Case fflt
                Case FEmision
                    If (Not String.IsNullOrWhiteSpace(fini) And Not String.IsNullOrWhiteSpace(ffin)) Then

                        Dim iniDate As Date = fini
                        Dim finDate As Date = ffin

                        strSQL.AppendFormat(" and dateadd(dd, datediff(dd, 0, convert(varchar(25),Maestra.FechaTimbrado, 120)), 0) between dateadd(dd, datediff(dd, 0, convert(varchar(25),'{0}', 120)), 0) and dateadd(dd, datediff(dd, 0, convert(varchar(25),'{1}', 120)), 0)", iniDate.ToString("yyyy-MM-dd"), finDate.ToString("yyyy-MM-dd"))
                    Else
                        ' The default window here is the single day four days before today, not
                        ' yesterday as in GetComprobantes.
                        strSQL.AppendFormat(" and dateadd(dd, datediff(dd, 0, convert(varchar(25),Maestra.FechaTimbrado, 120)), 0) = dateadd(dd, datediff(dd, 0, convert(varchar(25),'{0}', 120)), 0)", DateTime.Now.AddDays(-4).ToString("yyyy-MM-dd"))
                    End If
                Case FAlta
                    If (Not String.IsNullOrWhiteSpace(fini) And Not String.IsNullOrWhiteSpace(ffin)) Then

                        Dim iniDate As Date = fini
                        Dim finDate As Date = ffin

                        strSQL.AppendFormat(" and dateadd(dd, datediff(dd, 0, convert(varchar(25),Maestra.FechaAlta, 120)), 0) between dateadd(dd, datediff(dd, 0, convert(varchar(25),'{0}', 120)), 0) and dateadd(dd, datediff(dd, 0, convert(varchar(25),'{1}', 120)), 0)", iniDate.ToString("yyyy-MM-dd"), finDate.ToString("yyyy-MM-dd"))
                    Else
                        ' Same four-days-back default, applied to FechaAlta.
                        strSQL.AppendFormat(" and dateadd(dd, datediff(dd, 0, convert(varchar(25),Maestra.FechaAlta, 120)), 0) = dateadd(dd, datediff(dd, 0, convert(varchar(25),'{0}', 120)), 0)", DateTime.Now.AddDays(-4).ToString("yyyy-MM-dd"))
                    End If
            End Select


            Return SqlHelper.ExecuteDatatable(strSQL.ToString(), _ConnectionString, 600)
        Catch ex As Exception
            Throw New Exception(String.Format("GetComprobantes: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Reads column names from information_schema for a table name that is matched in any schema,
    ''' using vConnectionString when it is non-blank and ConnectionString otherwise.
    ''' </summary>
    Function GetTableColumns(ByVal TableName As String, Optional vConnectionString As String = "") As List(Of String)
        Dim strSQL As String
        Dim dt As DataTable
        Dim lstColumnName As List(Of String)

        Try
            ' A blank name throws, and the Catch rewraps it with the GetTableColumns prefix.
            If (String.IsNullOrWhiteSpace(TableName)) Then Throw New Exception("No se recibió el nombre de la tabla.")

            strSQL = String.Format("select COLUMN_NAME from information_schema.columns where TABLE_NAME = '{0}'", sqlEscape(TableName))

            dt = SqlHelper.ExecuteDatatable(strSQL, If(String.IsNullOrWhiteSpace(vConnectionString), Me.ConnectionString, vConnectionString))

            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                lstColumnName = New List(Of String)
                For Each dr As DataRow In dt.Rows
                    lstColumnName.Add(dr("COLUMN_NAME").ToString)
                Next

                Return lstColumnName
            Else
                ' An unknown table or one with no columns yields Nothing rather than an empty
                ' list, so callers must test for Nothing.
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("GetTableColumns: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Writes Status into one row found by UUID, but only while that row's status column is still
    ''' null or blank, so the first stamp wins and later calls for the same UUID affect zero rows.
    ''' </summary>
    Function UpdateExternalImportationStatus(ByVal TableName As String, ByVal UUIDFieldName As String, ByVal UUID As String, ByVal StatusFieldName As String, ByVal Status As String) As Integer
        Dim strSQL As String
        Try

            If (String.IsNullOrWhiteSpace(TableName)) Then Throw New Exception("No se recibió el parámetro <TableName>")
            If (String.IsNullOrWhiteSpace(UUIDFieldName)) Then Throw New Exception("No se recibió el parámetro <UUIDFieldName>")
            If (String.IsNullOrWhiteSpace(UUID)) Then Throw New Exception("No se recibió el parámetro <UUID>")
            ' Status itself is not checked, so a blank status can be written, and the row stays
            ' eligible for another update.
            If (String.IsNullOrWhiteSpace(StatusFieldName)) Then Throw New Exception("No se recibió el parámetro <StatusFieldName>")

            ' Table and field names go into the text unquoted; only Status and UUID pass through
            ' sqlEscape.
            strSQL = String.Format("update {0} set {1} = '{2}' where {3} = '{4}' and rtrim(isnull({1},'')) = ''", TableName, StatusFieldName, sqlEscape(Status), UUIDFieldName, sqlEscape(UUID))

            ' The result is whatever count SqlHelper.ExecuteNonQuery returns for the update.
            Return SqlHelper.ExecuteNonQuery(strSQL, Me.ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("UpdateExternalImportationStatus: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Removes every row whose status column holds non-blank text, the rows stamped by the update
    ''' methods; rows with null, empty or space-only status stay.
    ''' </summary>
    Function DeleteProcessed(ByVal TableName As String, ByVal FieldStatus As String) As Integer
        Dim strSQL As String

        Try
            ' Neither argument is validated; both are inserted into the statement as given.
            strSQL = String.Format("Delete from {0} where rtrim(isnull({1},'')) <> ''", TableName, FieldStatus)

            Return SqlHelper.ExecuteNonQuery(strSQL, Me.ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("DeleteProcessed: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Lists the names of the databases visible to the login in ConnectionString.
    ''' </summary>
    Function GetDatabases() As DataTable
        Dim strSQL As String

        Try
            strSQL = "select name from sys.databases;"
            Return SqlHelper.ExecuteDatatable(strSQL, Me.ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("GetDatabases: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Lists every table and view name in the current database of ConnectionString, without schema
    ''' names.
    ''' </summary>
    Function GetTablesName() As DataTable
        Dim strSQL As String

        Try
            strSQL = "select table_name from information_schema.tables;"
            Return SqlHelper.ExecuteDatatable(strSQL, Me.ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("GetDatabases: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns one ColumnName column per column of the named table; a null or empty name returns
    ''' Nothing instead of throwing.
    ''' </summary>
    Function GetColumnsNameByExternalTable(ByVal TableName As String) As DataTable
        Dim strSQL As String

        Try
            If Not String.IsNullOrEmpty(TableName) Then
                strSQL = String.Format("SELECT COLUMN_NAME as [ColumnName] FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = N'{0}'", sqlEscape(TableName))
                Return SqlHelper.ExecuteDatatable(strSQL, Me.ConnectionString)
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("GetColumnsNameByTable: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Counts the rows of Vista that match Filter, a raw SQL predicate written without the WHERE
    ''' keyword; an empty Filter counts every row.
    ''' </summary>
    Function GetTotalCFDI(ByVal Vista As String, ByVal Filter As String, Optional _ConnectionString As String = "") As Integer


        Try
            If (String.IsNullOrEmpty(_ConnectionString)) Then _ConnectionString = Me.ConnectionString


            If (Not String.IsNullOrEmpty(Filter)) Then
                Filter = String.Format(" WHERE {0}", Filter)
            End If

            ' The scalar from ExecuteScalar is converted implicitly to the Integer return value.
            Return LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteScalar(String.Format("select count(*) from {0} {1}", Vista, Filter), _ConnectionString)

        Catch ex As Exception
            Throw New Exception(String.Format("GetCFDIByRange: {0}", ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Creates the user-defined table type dbo.VTTGConfigVistas only when TYPE_ID finds no type of
    ''' that name, so repeated calls leave an existing type untouched.
    ''' </summary>
    Function CreaVariableTipoTabla(Optional _ConnectionString As String = "")
        Try

            ' The connection string is passed as given, with no fallback to ConnectionString.
            Return DataAccess.SqlHelper.ExecuteNonQuery("IF TYPE_ID(N'VTTGConfigVistas') IS NULL
                                                    begin
                                                    CREATE TYPE dbo.VTTGConfigVistas as table
                                                    (
                                                    [Id] nvarchar (10) ,
                                                    [Server] nvarchar (100) ,
                                                    [UserName] nvarchar (100) ,
                                                    [Password] nvarchar (100) ,
                                                    [DataBaseName] nvarchar (100) ,
                                                    [TableName] nvarchar (100) 
                                                    )
                                                    end", _ConnectionString)

        Catch ex As Exception
            Throw New Exception(String.Format("GetCFDIByRange: {0}", ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' Pages through TableName with OFFSET/FETCH, which SQL Server only accepts after an ORDER BY,
    ''' so ColumnOrder must name at least one column.
    ''' </summary>
    Function GetCFDIByRange(ByVal TableName As String, ByVal Offset As Integer, ByVal Top As Integer, ByVal Filter As String, ByVal ColumnOrder As String, Optional _ConnectionString As String = "") As DataTable


        Try
            If (String.IsNullOrEmpty(_ConnectionString)) Then _ConnectionString = Me.ConnectionString


            If (Not String.IsNullOrEmpty(Filter)) Then
                Filter = String.Format(" WHERE {0}", Filter)
            End If

            ' Offset counts rows, not pages: Offset 200 and Top 100 return rows 201 to 300 in
            ' ColumnOrder order.
            Return DataAccess.SqlHelper.ExecuteDatatable(String.Format("select * from {0} {1} ORDER BY {2} OFFSET {3} ROWS FETCH NEXT {4} ROWS ONLY", TableName, Filter, ColumnOrder, Offset, Top), _ConnectionString)
        Catch ex As Exception
            Throw New Exception(String.Format("GetCFDIByRange: {0}", ex.Message))
        End Try

    End Function

    ''' <summary>
    ''' Like GetCFDIByRange, but returns only the Columns list and only rows whose [XML] column is
    ''' not null.
    ''' </summary>
    Function GetXMLCFDIByRange(ByVal TableName As String, ByVal Offset As Integer, ByVal Top As Integer, ByVal Columns As String, ByVal Filter As String, ByVal ColumnOrder As String, Optional _ConnectionString As String = "") As DataTable

        Try
            If (String.IsNullOrEmpty(_ConnectionString)) Then _ConnectionString = Me.ConnectionString
            If (Not String.IsNullOrEmpty(Filter)) Then
                Filter = String.Format(" WHERE {0}", Filter)
            End If

            ' Filter has already been rewritten to " WHERE ...", so the null test is joined with
            ' "and" after it or opens its own WHERE; with Filter "Cancelado=0" the text becomes
            ' "from T  WHERE Cancelado=0 and [XML] is not null ORDER BY ...".
            Return DataAccess.SqlHelper.ExecuteDatatable(String.Format("select  {5} from {0} {1} {6} [XML] is not null ORDER BY {2} OFFSET {3} ROWS FETCH NEXT {4} ROWS ONLY ", TableName, Filter, ColumnOrder, Offset, Top, Columns, If(String.IsNullOrEmpty(Filter), "WHERE", "and")), _ConnectionString)

        Catch ex As Exception
            Throw New Exception(String.Format("GetCFDIByRange: {0}", ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' Sets ColumnUpdate to ValueUpdate for every row whose ColumnKey is in List, a comma-separated
    ''' list inserted into IN(...) as given, so string keys must arrive already quoted.
    ''' </summary>
    Function UpdateStatuImport(ByVal TableName As String, ByVal List As String, ByVal ColumnUpdate As String, ByVal ColumnKey As String, ByVal ValueUpdate As String, Optional _ConnectionString As String = "") As String
        Try
            If (String.IsNullOrEmpty(_ConnectionString)) Then _ConnectionString = Me.ConnectionString
            ' An empty List or TableName skips the statement and returns 0, which the String
            ' return type turns into "0".
            If Not String.IsNullOrEmpty(List) AndAlso Not String.IsNullOrEmpty(TableName) Then
                Dim strSQL As New StringBuilder
                ' Placeholder order is not positional: {4} is the column being set, {1} the
                ' escaped value, {2} the key column and {3} the list.
                strSQL.AppendFormat("UPDATE {0} SET {4} = '{1}' WHERE {2} IN({3})", TableName, sqlEscape(ValueUpdate), ColumnKey, List, ColumnUpdate)

                ' The statement text is written to a file named from the current local time before
                ' it runs, so the file exists even if execution then fails.
                CLS_FileAccess.WriteTextFile(String.Format("{0}.txt", DateTime.Now.ToString("yyyyMMddhhmmss")), strSQL.ToString())
                ' The count from ExecuteNonQuery is converted to the String return type.
                Return DataAccess.SqlHelper.ExecuteNonQuery(strSQL.ToString(), _ConnectionString)
            End If

            Return 0
        Catch ex As Exception
            Throw New Exception(String.Format("UpdateStatuImport: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Creates GConfigVistas only when no object of that name exists, then in the same batch
    ''' returns all its rows, so a fresh table gives an empty DataTable with the six columns.
    ''' </summary>
    Function CeateTableConfigVista() As DataTable


        Try

            Dim strSQL As New StringBuilder

            strSQL.AppendLine("IF object_id(N'GConfigVistas') IS  NULL
                                begin
                                create table [GConfigVistas]
                                (
                                [Id] nvarchar (10) not null,
                                [Server] nvarchar (100) not null,
                                [UserName] nvarchar (100) not null,
                                [Password] nvarchar (100) not null,
                                [DataBaseName] nvarchar (100) not null,
                                [TableName] nvarchar (100) not null,
                                )
                                end")
            ' AppendLine separates the creation block from the SELECT, and SqlHelper runs both as
            ' a single batch.
            strSQL.AppendLine("select * from [GConfigVistas]")
            Return SqlHelper.ExecuteDatatable(strSQL.ToString(), Me.ConnectionString, 600)
        Catch ex As Exception
            Throw New Exception(String.Format("CeateTableConfigVista: {0}", ex.Message))
        End Try

    End Function


End Class
End Namespace
