' Business-layer wrapper around CLS_InterfazSql_DAL for reading comprobante and CFDI rows from
' external SQL tables and writing their import status back. Instance members forward to one DAL
' object held by each instance, and most of them rethrow DAL failures with the method name
' prefixed. Shared members work without the DAL: they build the default field-binding lists for
' the layout and XML imports, resolve logical field names to bound column names, read server
' configurations from a config file, and compose a date-range SQL condition. LayoutCheckConfig
' combines these steps: it resolves a server configuration and its binding set, connects with that
' configuration's credentials, and checks that the bindings cover the expected fields and that the
' bound columns exist. UpdateExternalImportationStatus uses FindBindingField to turn logical field
' names into real column names before calling the DAL.
Imports ZalmeRel.DataLayer
Imports ZalmeRel.EntityObjects
Imports LORVAVEX.PROCNASA.DataAccess

Namespace BusinessLayer
    Public Class CLS_InterfazSql_BAL

        ''' <summary>
        ''' One DAL object exists per BAL instance, and ConnectionString and every instance method
        ''' go through it. Setting ConnectionString on one BAL therefore does not affect another.
        ''' The Shared members below never use this field.
        ''' </summary>
        Private m_InterfazSqlDal As New CLS_InterfazSql_DAL

        ''' <summary>
        ''' Pass-through to the DAL's own property with no separate copy here, so reading it back
        ''' returns whatever the DAL currently holds.
        ''' </summary>
        Public Property ConnectionString() As String
            Get
                Return m_InterfazSqlDal.ConnectionString
            End Get
            Set(ByVal Value As String)
                m_InterfazSqlDal.ConnectionString = Value
            End Set
        End Property

        ''' <summary>
        ''' Forwards every argument unchanged, with empty strings as the defaults for the dates and
        ''' the connection string; the DAL decides what those empty values mean. Unlike most methods
        ''' here, DAL exceptions are not wrapped.
        ''' </summary>
        Public Function GetComprobantes(ByVal RFC As String, ByVal Vista As String, ByVal bloque As Integer, Optional ByVal fini As String = "", Optional ByVal ffin As String = "", Optional ByVal _ConnectionString As String = "") As DataTable
            Return m_InterfazSqlDal.GetComprobantes(RFC, Vista, bloque, fini, ffin, _ConnectionString)
        End Function

        ''' <summary>
        ''' Same as GetComprobantes plus the fflt argument; it is routed to the DAL's
        ''' GetComprobantesPorFechaFiltro, and its exceptions are not wrapped either.
        ''' </summary>
        Public Function GetComprobantesPorFiltroFecha(ByVal RFC As String, ByVal Vista As String, ByVal bloque As Integer, Optional ByVal fini As String = "", Optional ByVal ffin As String = "", Optional ByVal fflt As String = "", Optional ByVal _ConnectionString As String = "") As DataTable
            Return m_InterfazSqlDal.GetComprobantesPorFechaFiltro(RFC, Vista, bloque, fini, ffin, fflt, _ConnectionString)
        End Function

#Region "INTERFAZ SQL"

        ''' <summary>
        ''' Obtiene la configuración de campos para un layout de importación.
        ''' </summary>
        Public Shared Function GetLayoutBindingFields() As CLS_ExternalTable_InfoBindingFields
            ' A new object is built on every call, so a caller that edits the returned list does
            ' not change what the next call returns.
            Dim info As New CLS_ExternalTable_InfoBindingFields
            info.Field = New List(Of CLS_ExternalTable_InfoBindingFieldsField)

            ' The variable is reused, but each block assigns a fresh instance before Add. Dropping
            ' one of the New lines would add the same object twice, and the next assignments would
            ' overwrite the earlier entry.
            Dim infoField As CLS_ExternalTable_InfoBindingFieldsField = Nothing

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            ' Every entry binds a field to a column of the same name, so FindBindingField on this
            ' default list with "UUID" returns "UUID". LayoutCheckConfig uses these 31 FieldName
            ' values as the set a ZalrevikLayoutImport configuration must contain.
            infoField.FieldName = "Version"
            infoField.BindingFieldName = "Version"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "Origen"
            infoField.BindingFieldName = "Origen"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "TipoComprobante"
            infoField.BindingFieldName = "TipoComprobante"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "Folio"
            infoField.BindingFieldName = "Folio"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "Serie"
            infoField.BindingFieldName = "Serie"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "UUID"
            infoField.BindingFieldName = "UUID"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "FechaTimbrado"
            infoField.BindingFieldName = "FechaTimbrado"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "FechaFacturacion"
            infoField.BindingFieldName = "FechaFacturacion"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "FechaPago"
            infoField.BindingFieldName = "FechaPago"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "RazonSocialEmisor"
            infoField.BindingFieldName = "RazonSocialEmisor"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "RazonSocialReceptor"
            infoField.BindingFieldName = "RazonSocialReceptor"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "RFCEmisor"
            infoField.BindingFieldName = "RFCEmisor"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "RFCReceptor"
            infoField.BindingFieldName = "RFCReceptor"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "FormaDePago"
            infoField.BindingFieldName = "FormaDePago"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "MetodoDePago"
            infoField.BindingFieldName = "MetodoDePago"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "Moneda"
            infoField.BindingFieldName = "Moneda"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "TipoCambio"
            infoField.BindingFieldName = "TipoCambio"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "Subtotal"
            infoField.BindingFieldName = "Subtotal"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "Iva"
            infoField.BindingFieldName = "Iva"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "Total"
            infoField.BindingFieldName = "Total"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "Cancelado"
            infoField.BindingFieldName = "Cancelado"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "ClaveNomina"
            infoField.BindingFieldName = "ClaveNomina"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "TipoNomina"
            infoField.BindingFieldName = "TipoNomina"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "PeriodicidadPago"
            infoField.BindingFieldName = "PeriodicidadPago"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "PolizaGenerada"
            infoField.BindingFieldName = "PolizaGenerada"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "FechaGeneracionPoliza"
            infoField.BindingFieldName = "FechaGeneracionPoliza"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "Observaciones1"
            infoField.BindingFieldName = "Observaciones1"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "Observaciones2"
            infoField.BindingFieldName = "Observaciones2"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            ' Observaciones3 is the field whose bound column UpdateExternalImportationStatus
            ' writes the import status into.
            infoField.FieldName = "Observaciones3"
            infoField.BindingFieldName = "Observaciones3"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "Observaciones4"
            infoField.BindingFieldName = "Observaciones4"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "Observaciones5"
            infoField.BindingFieldName = "Observaciones5"
            info.Field.Add(infoField)

            Return info
        End Function

        ''' <summary>
        ''' Busca el campo de enlace para el campo especificado.
        ''' </summary>
        Public Shared Function FindBindingField(ByVal BindingFieldsInfo As CLS_ExternalTable_InfoBindingFields, ByVal FieldName As String)
            ' No return type is declared, so the column name comes back as Object and callers
            ' convert it with CStr. Find returns the first entry whose FieldName matches, so later
            ' duplicates are ignored. BindingFieldsInfo and its Field list are dereferenced
            ' directly and must be set.
            Dim infoField As CLS_ExternalTable_InfoBindingFieldsField = BindingFieldsInfo.Field.Find(Function(x) x.FieldName = FieldName)

            ' There are two distinct failures: the field is not configured at all, or it is
            ' configured with a blank column name, where whitespace alone counts as blank.
            If (infoField Is Nothing) Then
                Throw New Exception(String.Format("No se encontró el campo <{0}>", FieldName))
            End If

            If (String.IsNullOrWhiteSpace(infoField.BindingFieldName)) Then
                Throw New Exception(String.Format("No se encontró el vínculo del campo <{0}>", FieldName))
            End If

            Return infoField.BindingFieldName
        End Function

        ''' <summary>
        ''' Obtiene la configuración de campos para la importación de documentos con estructura XML.
        ''' </summary>
        Public Shared Function GetXmlBindingFields() As CLS_ExternalTable_InfoBindingFields
            ' Built the same way as the layout list, but with the 8 fields LayoutCheckConfig
            ' requires for ZalrevikDefaultImport, including the Xml column.
            Dim info As New CLS_ExternalTable_InfoBindingFields
            info.Field = New List(Of CLS_ExternalTable_InfoBindingFieldsField)

            Dim infoField As CLS_ExternalTable_InfoBindingFieldsField = Nothing

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "Fecha"
            infoField.BindingFieldName = "Fecha"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "RFC"
            infoField.BindingFieldName = "RFC"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "Origen"
            infoField.BindingFieldName = "Origen"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "TipoComprobante"
            infoField.BindingFieldName = "TipoComprobante"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "Serie"
            infoField.BindingFieldName = "Serie"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "Folio"
            infoField.BindingFieldName = "Folio"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "UUID"
            infoField.BindingFieldName = "UUID"
            info.Field.Add(infoField)

            infoField = New CLS_ExternalTable_InfoBindingFieldsField
            infoField.FieldName = "Xml"
            infoField.BindingFieldName = "Xml"
            info.Field.Add(infoField)

            Return info
        End Function

        Public Shared Function FindFirstConfigIdByKey(ByVal FileConfigName As String, ByVal ConfigKey As String) As Integer
            Dim info As New CLS_ExternalTable_Info
            ' The instance created above only serves to call LoadOrSaveFromFile. Its return value
            ' replaces it, so the lookups below use what that call produced from the named file.
            info = info.LoadOrSaveFromFile(FileConfigName)

            Dim infoServerConfig As CLS_ExternalTable_InfoServerConfig = Nothing
            ' A missing or empty ServerConfig list leaves infoServerConfig as Nothing, which ends
            ' in the 0 result below rather than an exception.
            If (info.ServerConfig IsNot Nothing AndAlso info.ServerConfig.Count > 0) Then
                ' Matches on Key only and takes the first hit. If several configurations share a
                ' key, the Id of the earliest one in the list is returned.
                infoServerConfig = info.ServerConfig.Find(Function(x) x.Key = ConfigKey)
            End If

            ' 0 signals that no configuration with that key was found.
            If (infoServerConfig Is Nothing) Then Return 0
            Return infoServerConfig.Id
        End Function

        Public Shared Function GetFilterByDateRange(ByVal FieldDate As String, ByVal MinDate As Date, ByVal Maxdate As Date) As String
            ' Dates earlier than this base date, such as Date.MinValue, are treated as "no bound",
            ' so passing Date.MinValue leaves that side of the range open.
            Dim DateBase As Date = #1/1/1753#

            Dim isMinDateGreaterThanDateBase = Date.Compare(MinDate, DateBase) >= 0
            Dim isMaxDateGreaterThanDateBase = Date.Compare(Maxdate, DateBase) >= 0

            Dim FilterMin As String = String.Empty
            If (isMinDateGreaterThanDateBase) Then
                ' In T-SQL the dateadd/datediff wrapper drops the time of day from the column, and
                ' the bound is written as yyyy-MM-dd. Both ends therefore compare whole days and
                ' are inclusive: a row stamped late on the MaxDate day still passes the <= test.
                ' FieldDate is inserted verbatim as a column expression.
                FilterMin = String.Format("dateadd(DD,datediff(DD,0,cast({0} as date)),0) >= '{1}'", FieldDate, MinDate.ToString("yyyy-MM-dd"))
            End If


            Dim FilterMax As String = String.Empty
            If (isMaxDateGreaterThanDateBase) Then
                FilterMax = String.Format("dateadd(DD,datediff(DD,0,cast({0} as date)),0) <= '{1}'", FieldDate, Maxdate.ToString("yyyy-MM-dd"))
            End If

            Dim Filter As String = FilterMin
            ' " and " is inserted only when both clauses exist. With one valid date the single
            ' clause is returned alone. With neither, the result is an empty string, meaning no
            ' date condition.
            If (Not String.IsNullOrEmpty(Filter) AndAlso Not String.IsNullOrEmpty(FilterMax)) Then
                Filter &= " and "
            End If
            Filter &= FilterMax

            Return Filter
        End Function

        ''' <summary>
        ''' Container pairing a CLS_gMaestraInfo with its CLS_gMaestraObservaciones_Info. Both
        ''' properties start as Nothing, and nothing in this class sets them.
        ''' </summary>
        Public Class gMaestraExInfo

            Sub New()

            End Sub

            Public Property gMaestraInfo() As CLS_gMaestraInfo

            Public Property gMaestraObservacionesInfo() As CLS_gMaestraObservaciones_Info

        End Class


        Public Function CeateTableConfigVista() As DataTable
            ' Like the other wrappers here, a DAL failure is rethrown as a new plain Exception
            ' whose message is the method name plus the original message. The original exception
            ' is not attached as InnerException.
            Try
                Return m_InterfazSqlDal.CeateTableConfigVista()
            Catch ex As Exception
                Throw New Exception(String.Format("CeateTableConfigVista: {0}", ex.Message))
            End Try
        End Function

        Public Function GetDatabases() As DataTable
            Try
                Return m_InterfazSqlDal.GetDatabases()
            Catch ex As Exception
                Throw New Exception(String.Format("GetDatabases: {0}", ex.Message))
            End Try
        End Function

        Public Function GetTablesName() As DataTable
            Try
                Return m_InterfazSqlDal.GetTablesName()
            Catch ex As Exception
                Throw New Exception(String.Format("GetTablesName: {0}", ex.Message))
            End Try
        End Function

        Public Function GetColumnsNameByExternalTable(ByVal TableName As String) As DataTable
            Try
                Return m_InterfazSqlDal.GetColumnsNameByExternalTable(TableName)
            Catch ex As Exception
                Throw New Exception(String.Format("GetColumnsNameByExternalTable: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' A condition string such as the one GetFilterByDateRange builds can be passed as Filter;
        ''' it reaches the DAL unchanged, and the DAL's Integer count is returned as is.
        ''' </summary>
        Public Function GetTotalCFDI(ByVal Vista As String, ByVal Filter As String, Optional ByVal _ConnectionString As String = "") As Integer
            Try
                Return m_InterfazSqlDal.GetTotalCFDI(Vista, Filter, _ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("GetCFDIByRange: {0}", ex.Message))
            End Try
        End Function


        ''' <summary>
        ''' No return type is declared, so whatever the DAL returns comes back as Object.
        ''' </summary>
        Public Function CreaVariableTipoTabla(Optional ByVal _ConnectionString As String = "")
            Try
                Return m_InterfazSqlDal.CreaVariableTipoTabla(_ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("CreaVariableTipoTabla: {0}", ex.Message))
            End Try
        End Function
        ''' <summary>
        ''' Obtiene un rango de CFDI desde una tabla de importación.
        ''' </summary>
        ''' <param name="TableName">Nombre de la tabla de importación.</param>
        ''' <param name="Offset">Número del renglón a partir del cual se obtendrán todos los renglones.</param>
        ''' <param name="Top">Número de renglones que se extraerán a partir del Offset.</param>
        ''' <param name="Filter">Filtro para la tabla de importación.</param>
        ''' <param name="ColumnOrder">Nombre de la columna por la cual se ordenará el resultado.</param>
        Public Function GetCFDIByRange(ByVal TableName As String, ByVal Offset As Integer, ByVal Top As Integer, ByVal Filter As String, ByVal ColumnOrder As String, Optional ByVal _ConnectionString As String = "") As DataTable
            ' Paging example: Offset 0 with Top 100, then Offset 100 with Top 100, reads two
            ' consecutive blocks of rows. The blocks stay consistent only if ColumnOrder gives a
            ' stable order between calls.
            Try
                Return m_InterfazSqlDal.GetCFDIByRange(TableName, Offset, Top, Filter, ColumnOrder, _ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("GetCFDIByRange: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Takes the same paging arguments as GetCFDIByRange plus a Columns string, and forwards
        ''' all of them unchanged to the DAL's XML variant.
        ''' </summary>
        Public Function GetXMLCFDIByRange(ByVal TableName As String, ByVal Offset As Integer, ByVal Top As Integer, ByVal Columns As String, ByVal Filter As String, ByVal ColumnOrder As String, Optional ByVal _ConnectionString As String = "") As DataTable
            Try
                Return m_InterfazSqlDal.GetXMLCFDIByRange(TableName, Offset, Top, Columns, Filter, ColumnOrder, _ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("GetCFDIByRange: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Actualiza en BD el campo de status de los documentos que ya fueron importados.
        ''' </summary>
        Public Sub UpdateStatuImport(ByVal TableName As String, ByVal List As List(Of String), ByVal ColumnUpdate As String, ByVal ColumnKey As String, ByVal ValueUpdate As String, Optional ByVal _ConnectionString As String = "")
            Try

                ' An empty or missing list returns before any SQL text is built, so the DAL is
                ' never called with an empty key list.
                If (List Is Nothing OrElse List.Count = 0) Then Exit Sub

                Dim ListKeys As String = String.Empty
                ' Each key is wrapped in single quotes, with embedded quotes doubled as T-SQL
                ' string literals require. For example, keys A and O'B become 'A','O''B', once the
                ' trailing comma is removed below.
                For Each itemKey In List
                    ListKeys &= String.Format("'{0}',", Replace(itemKey, "'", "''"))
                Next

                ' The status is forced to a flag: "0" stays "0", and any other value, including an
                ' empty string or "2", becomes "1".
                If (ValueUpdate <> "0") Then
                    ValueUpdate = "1"
                End If

                ' The early exit guarantees at least one key, so the string always ends with the
                ' comma being removed here.
                ListKeys = ListKeys.Remove(ListKeys.Length - 1, 1)


                ' ListKeys is now a comma-separated list of quoted literals. The table and column
                ' names are passed through exactly as given.
                m_InterfazSqlDal.UpdateStatuImport(TableName, ListKeys, ColumnUpdate, ColumnKey, ValueUpdate, _ConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("UpdateStatuImport: {0}", ex.Message))
            End Try
        End Sub

#End Region

#Region "CHECK CONFIG"

        Public Shared Function ConfigExists(FileConfigName As String, ConfigId As Integer, ConfigKey As String) As Boolean
            ' Reads the configuration file the same way as FindFirstConfigIdByKey, but both Id and
            ' Key must match. An absent or empty ServerConfig list yields False rather than an
            ' error.
            Dim info As New CLS_ExternalTable_Info
            info = info.LoadOrSaveFromFile(FileConfigName)

            Dim infoServerConfig As CLS_ExternalTable_InfoServerConfig = Nothing
            If (info.ServerConfig IsNot Nothing AndAlso info.ServerConfig.Count > 0) Then
                infoServerConfig = info.ServerConfig.Find(Function(x) x.Id = ConfigId AndAlso x.Key = ConfigKey)
            End If

            Return (infoServerConfig IsNot Nothing)
        End Function

        ''' <summary>
        ''' vConnectionString defaults to empty and goes straight to the DAL. CheckColumns relies on
        ''' that default, while LayoutCheckConfig supplies an explicit connection string.
        ''' </summary>
        Public Function GetTableColumns(TableName As String, Optional vConnectionString As String = "") As List(Of String)
            Try
                Return m_InterfazSqlDal.GetTableColumns(TableName, vConnectionString)
            Catch ex As Exception
                Throw New Exception(String.Format("GetTableColumns: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Either returns True or throws; it never returns False.
        ''' </summary>
        Public Function CheckColumns(TableName As String, BindingFields As CLS_ExternalTable_InfoBindingFields) As Boolean
            Try
                ' No connection string is passed, so the column list comes from the DAL's default
                ' connection rather than from any server configuration.
                Dim ColumnNames = GetTableColumns(TableName)
                ' An empty column list is treated as a failure because nothing could be verified.
                ' The Catch below rewraps the message, so it reads "CheckColumns: No fue
                ' posible...".
                If (ColumnNames Is Nothing OrElse ColumnNames.Count <= 0) Then Throw New Exception(String.Format("No fue posible verificar las columnas de la tabla <{0}>", TableName))

                ' Every missing column is collected before throwing, so one exception lists them
                ' all, for example "Folio, Serie".
                Dim list As String = String.Empty
                For Each infoField As CLS_ExternalTable_InfoBindingFieldsField In BindingFields.Field
                    ' Binding names are trimmed before the lookup, but List.Contains compares
                    ' exactly, so a column named uuid does not satisfy a binding of UUID.
                    If (Not ColumnNames.Contains(infoField.BindingFieldName.Trim)) Then
                        If (Not String.IsNullOrWhiteSpace(list)) Then list &= ", "
                        list &= infoField.BindingFieldName.Trim
                    End If
                Next

                If (Not String.IsNullOrWhiteSpace(list)) Then
                    Throw New Exception(String.Format("La tabla {0} no contiene las siguientes columnas: {1}.", TableName, list))
                End If

                'Todas las columnas existen.
                Return True
            Catch ex As Exception
                Throw New Exception(String.Format("CheckColumns: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Checks run in a fixed order and stop at the first problem: inputs, server config,
        ''' binding set, table columns, required layout fields, then bound columns. The outer Catch
        ''' prefixes the ConfigId, so for ConfigId 3 a missing column reads "LayoutCheckConfig(3):
        ''' La tabla ...". It returns True or throws.
        ''' </summary>
        Public Function LayoutCheckConfig(ExternalTableInfo As CLS_ExternalTable_Info, ConfigId As Integer, ConfigKey As String) As Boolean
            Try
                If (ExternalTableInfo Is Nothing) Then Throw New Exception("No se recibió el parámetro <ExternalTableInfo>.")
                If (ExternalTableInfo.ServerConfig Is Nothing OrElse ExternalTableInfo.ServerConfig.Count <= 0) Then Throw New Exception("No existe ninguna configuración de servidor.")
                If (ExternalTableInfo.BindingFields Is Nothing OrElse ExternalTableInfo.BindingFields.Count <= 0) Then Throw New Exception("No existe ninguna configuración de campos.")

                ' The server configuration and the binding set must each match the same
                ' Id/ConfigId and Key/ConfigKey pair. A binding set stored under another key with
                ' the same id is not accepted.
                Dim infoServerConfig As CLS_ExternalTable_InfoServerConfig = ExternalTableInfo.ServerConfig.Find(Function(x) x.Id = ConfigId AndAlso x.Key = ConfigKey)
                If (infoServerConfig Is Nothing) Then Throw New Exception("No existe la configuración del server.")

                Dim BindingFields = ExternalTableInfo.BindingFields.Find(Function(x) x.ConfigId = ConfigId AndAlso x.ConfigKey = ConfigKey)
                If (BindingFields Is Nothing) Then Throw New Exception("No existe la configuración de campos del layout.")

                ' The connection string is assembled from the server configuration, so the column
                ' check runs against that configuration's server and database, not against the
                ' DAL's ConnectionString.
                Dim connectionString As String = SqlHelper.BuildSQLConnectionString(infoServerConfig.Server, infoServerConfig.UserName, infoServerConfig.Password, infoServerConfig.DataBaseName)

                'Verifica que la tabla de enlace tenga todas las columnas que se enlazaron en la configuración.
                Dim ColumnNames = GetTableColumns(infoServerConfig.TableName, connectionString)
                If (ColumnNames Is Nothing OrElse ColumnNames.Count <= 0) Then Throw New Exception(String.Format("No fue posible verificar las columnas de la tabla <{0}>.", infoServerConfig.TableName))


                Dim infoLayoutBindingFields As CLS_ExternalTable_InfoBindingFields = Nothing
                ' The key selects which default field list the configuration must cover. Any other
                ' key gets an empty list, so the layout-field check passes trivially and only the
                ' column check remains.
                Select Case ConfigKey
                    Case "ZalrevikLayoutImport"
                        infoLayoutBindingFields = GetLayoutBindingFields()
                    Case "ZalrevikDefaultImport"
                        infoLayoutBindingFields = GetXmlBindingFields()
                    Case Else
                        infoLayoutBindingFields = New CLS_ExternalTable_InfoBindingFields
                        infoLayoutBindingFields.Field = New List(Of CLS_ExternalTable_InfoBindingFieldsField)
                End Select

                'Verifica que la configuración tenga todos los campos del Layout.
                Dim list As String = String.Empty
                ' Compares by FieldName only. A configured BindingFieldName may differ from the
                ' default, which lets a configuration map a field onto a differently named column.
                For Each infoField As CLS_ExternalTable_InfoBindingFieldsField In infoLayoutBindingFields.Field
                    If (BindingFields.Field.Find(Function(x) x.FieldName = infoField.FieldName) Is Nothing) Then
                        If (Not String.IsNullOrWhiteSpace(list)) Then list &= ", "
                        list &= infoField.FieldName
                    End If
                Next

                If (Not String.IsNullOrWhiteSpace(list)) Then
                    Throw New Exception(String.Format("La configuración no contiene todos los campos de layout: {1}.", infoServerConfig.Id, list))
                End If


                'Verifica que existan todos los campos enlazados en la configuración.
                list = String.Empty
                ' This loop checks the configuration's own bindings against the table's actual
                ' columns, including any extra fields beyond the layout.
                For Each infoField As CLS_ExternalTable_InfoBindingFieldsField In BindingFields.Field

                    'Si es multiorigen y el origen está fijo, no se verifica que la columna exista en la tabla de enlace.
                    If (infoField.FieldName = "Origen" AndAlso (String.IsNullOrWhiteSpace(infoServerConfig.CustomField1) OrElse infoServerConfig.CustomField1.Trim.ToUpper <> "VARIADO")) Then
                        Continue For
                    End If

                    ' Uses the same trimmed, exact matching as CheckColumns, and gathers missing
                    ' names into one message.
                    If (Not ColumnNames.Contains(infoField.BindingFieldName.Trim)) Then
                        If (Not String.IsNullOrWhiteSpace(list)) Then list &= ", "
                        list &= infoField.BindingFieldName.Trim
                    End If
                Next

                If (Not String.IsNullOrWhiteSpace(list)) Then
                    Throw New Exception(String.Format("La tabla <{0}> no contiene las siguientes columnas: {1}.", infoServerConfig.TableName, list))
                End If

                'Todas las configuraciones para el layout son correctas.
                Return True
            Catch ex As Exception
                Throw New Exception(String.Format("LayoutCheckConfig({0}): {1}", ConfigId, ex.Message))
            End Try
        End Function

#End Region

#Region "ACTUALIZACION ISG"

        ''' <summary>
        ''' Actualiza el estado de la importación de los CFDIs en <c>TableName</c>. Para localizar el registro en la tabla de importación, lo hace con el valor del <c>UUID</c>.
        ''' <para><c>Status</c> puede contener cualquiera de los siguientes valores: "OK", "EL CFDI YA EXISTE EN EL SISTEMA", "FOLIO DUPLICADO", "NO SE PUDO IMPORTAR EL CFDI".</para> 
        ''' </summary>
        ''' <param name="TableName">Tabla donde se localizará el registro por actualizar.</param>
        ''' <param name="UUID">Valor único que sirve para identificar el CFDI y poder localizar el registro en la tabla externa.</param>
        ''' <param name="Status">Estado de la importación.</param>
        Public Function UpdateExternalImportationStatus(ByVal TableName As String, ByVal BindingFields As CLS_ExternalTable_InfoBindingFields, ByVal UUID As String, ByVal Status As String) As Integer
            Try
                If (String.IsNullOrWhiteSpace(TableName)) Then Throw New Exception("No se recibió el parámetro <TableName>")

                ' Logical names are translated through the binding configuration: the record is
                ' located by the column bound to UUID, and the status goes to the column bound to
                ' Observaciones3. If either binding is absent or blank, FindBindingField throws,
                ' and the error is prefixed with this method's name.
                Dim FieldUUID As String = CStr(FindBindingField(BindingFields, "UUID"))
                Dim FieldStatus As String = CStr(FindBindingField(BindingFields, "Observaciones3"))

                Return m_InterfazSqlDal.UpdateExternalImportationStatus(TableName, FieldUUID, UUID, FieldStatus, Status)
            Catch ex As Exception
                Throw New Exception(String.Format("UpdateExternalImportationStatus: {0}", ex.Message))
            End Try
        End Function

        ''' <summary>
        ''' Unlike UpdateExternalImportationStatus, FieldStatus arrives as a column name and is not
        ''' resolved through a binding list. Both arguments go to the DAL unchanged.
        ''' </summary>
        Public Function DeleteProcessed(ByVal TableName As String, ByVal FieldStatus As String) As Integer
            Try
                Return m_InterfazSqlDal.DeleteProcessed(TableName, FieldStatus)
            Catch ex As Exception
                Throw New Exception(String.Format("DeleteProcessed: {0}", ex.Message))
            End Try
        End Function

#End Region

    End Class
End Namespace
