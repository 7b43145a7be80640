' Imports invoice records (comprobantes) from external SQL views into the master and document
' stores, either for the current company or for each company in the multi-company configuration. A
' run starts from the search button, or from loading when IsAutomatic is set. Each view's rows
' pass through ValidRows, then ImportComprobante, which may point the shared global system
' connection at the emitter's or receiver's database before Import saves the row. Import writes
' its outcome into the row's ResultMessage and IsValid columns, and the import loop reads these to
' sort rows into imported and error tables. Every row's outcome is appended to per-company text
' logs named by the run's GUID, and the end status goes to a separate result file. Option Compare
' Text makes this file's = comparisons on strings and Objects ignore case.
Option Compare Text

Imports ZalmeRel.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
Imports LORVAVEX.PROCNASA.Controls
Imports LORVAVEX.PROCNASA.BackgroundTask
Imports ZalmeRel.BusinessLayer
Imports ZalmeRel.EntityObjects.Multiempresa
Imports ZalmeRel.BusinessLayer.Multiempresa
Imports DevExpress.XtraGrid.Views.Grid
Imports LORVAVEX.MINETRA.CoreFoundation.ChkNet.DataAccessLayer
Imports System.IO
Imports LORVAVEX.MINETRA.Satelites.Facturak.Entity
Imports DevExpress.Data
Imports LORVAVEX.MINETRA.CoreFoundation.ChkNet.EntityObjects
Imports eFacturasProj.BusinessLayer
Imports eFacturasProj.EntityObjects
Imports LORVAVEX.MINETRA.Satelites.Facturak.Business
Imports DevExpress.Utils.Menu
Imports LORVAVEX.Text
Imports System.Text
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
Imports LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer
Imports DevExpress.XtraBars
Imports System.Data.SqlClient
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors

Namespace Forms
''' <summary>
''' Keeps per-run state in fields: the process GUID, the current external connection string and the
''' chosen date column. The import helpers read these fields instead of taking them as parameters,
''' so each run must assign them before calling those helpers.
''' </summary>
Public Class xGDC450010
#Region " Variables "


#End Region

#Region " Constructor "

    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

#Region " Properties "
    Private CallBack As CLS_BackgroundCallBack
    Private LoadingSplash As CTRL_LoadingSplash

    Private ResultImport As System.Data.DataTable
    ''' <summary>
    ''' Connection string of the external view being read. The run rebuilds it for each configured
    ''' view just before the import call, and the import passes it to the view query.
    ''' </summary>
    Private ExternalConnectionString As String
    Private ExternalConnectionesString As List(Of String)
    Private bitacoraExterna As CLS_BitacoraMultiempresa_BAL
    ''' <summary>
    ''' Set by ChangeConfig99Connection to the system connection of the project it last switched to.
    ''' </summary>
    Private SelectedConnectionString As String
    ''' <summary>
    ''' Filled on load to check that the company is configured. The search handler reads the company
    ''' again through its own local instances.
    ''' </summary>
    Private CompanyBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
    Private CompanyInfo As New LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo

    Private InterfazSqlBAL As New CLS_InterfazSql_BAL

    ''' <summary>
    ''' A new GUID for each run. It ties together every file the run writes, e.g.
    ''' Log_RFC_{RFC}_{GUID}.txt for each company and Result_{GUID}.txt for the end status.
    ''' </summary>
    Private GuidProceso As String
    ''' <summary>
    ''' Date column names passed to the view query as the filter column. Index 0 of the filter combo
    ''' picks FEmision and index 1 picks FAlta; multi-company runs always use FAlta. The names also
    ''' appear in the prompt when no criterion is chosen.
    ''' </summary>
    Private FEmision As String = "FechaEmision"
    Private FAlta As String = "FechaAlta"
    ''' <summary>
    ''' Column chosen by the single-company run. As a field it keeps its value from one run to the
    ''' next.
    ''' </summary>
    Private TBFecha As String = String.Empty
    ''' <summary>
    ''' When True, message boxes are suppressed, loading starts the import at once and the form
    ''' closes when the run ends.
    ''' </summary>
    Public Property IsAutomatic As Boolean = False
    ''' <summary>
    ''' Chooses between importing every company in the multi-company configuration without dates and
    ''' importing only the current company with the dates on the form.
    ''' </summary>
    Public Property EsMultiEmpresa As Boolean = False

#End Region

#Region " Control Events "

    ''' <summary>
    ''' Loads CompanyInfo. Without it, an interactive user is offered the company settings book and
    ''' the form closes. In automatic mode that check is skipped and the import starts at once.
    ''' </summary>
    Private Sub xGDC450010_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        FormNameBarStaticItem.Caption = Me.Name

        CallBack = New LORVAVEX.PROCNASA.BackgroundTask.CLS_BackgroundCallBack
        LoadingSplash = New LORVAVEX.PROCNASA.Controls.CTRL_LoadingSplash(Me, LORVAVEX.PROCNASA.Controls.CTRL_LoadingSplash.eLoadingType.Window, DevExpress.Utils.HorzAlignment.Default)

        Try
            CompanyInfo = CompanyBAL.GetCompaniaInfo

            'Si la configuración de la compañía no existe
            If CompanyInfo Is Nothing And IsAutomatic = False Then
                Dim result As DialogResult

                result = MessageBox.Show(String.Format("Configure los datos de la compañia antes de continuar.{0}¿Abrir configuración?", vbNewLine), "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)

                'Abrimos la configuración de la compañía
                If result = DialogResult.Yes Then
                    Dim BookInfo As CLS_BookInfo
                    Dim BookBAL As New LORVAVEX.MINETRA.CoreFoundation.eBOOK.BusinessLayer.CLS_Book
                    ' Looks the settings book up by its key to get the Id the settings form needs.
                    BookInfo = BookBAL.GetBook("eFact_CompanyInfo")
                    Using frm As New LORVAVEX.MINETRA.WinForms.eBook.xEBC110014
                        With frm
                            .BookId = BookInfo.Id
                            .ShowDialog()
                        End With
                    End Using
                End If

                ' Closes whether or not the user opened the settings, so importing is only
                ' possible once the form is reopened with the company configured.
                Me.Close()
                Me.Dispose()
            End If

        Catch ex As Exception
            ' Errors are only shown, and not in automatic mode. Loading continues and the automatic
            ' import still starts.
            If Not IsAutomatic Then MessageBox.Show(String.Format("xGDC450010_Load: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try

        If IsAutomatic Then
            ' PerformClick raises ItemClick synchronously, so the whole import runs inside Load.
            ' The handler's Finally then closes the form because IsAutomatic is set.
            SearchBarButtonItem.PerformClick()
        End If


    End Sub

#End Region

#Region " Control Methods "
    ''' <summary>
    ''' Runs one import. A failed date or filter check ends it early, and the Finally block
    ''' re-enables the button on every path and closes the form in automatic mode. Only a run that
    ''' gets past validation writes an end status to the result file, either finished or finished
    ''' with errors.
    ''' </summary>
    Private Sub SearchBarButtonItem_ItemClick(sender As System.Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SearchBarButtonItem.ItemClick
        Dim ConfigExternal As CLS_ExternalTable_Info
        Dim bitacora As CLS_BitacoraInfo
        Dim ConfigLoadFrom As List(Of CLS_ExternalTable_InfoServerConfig)

        Try
                ' Pressed again while this run pumps messages, the button must not start a nested run.
                SearchBarButtonItem.Enabled = False
                ConfigExternal = New CLS_ExternalTable_Info
                GuidProceso = Guid.NewGuid.ToString

                If (ConfigExternal Is Nothing) Then

                    If Not IsAutomatic Then MessageBox.Show("No se encontró la configuración de conexión", "Informacion", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                ' No log entry object is carried into the imports; ImportComprobante creates its
                ' own entry for each row.
                bitacora = Nothing

            If EsMultiEmpresa Then

                Dim DAL As New CLS_gConfigMultiempresa_BAL
                ' Each entry gives a project Id and an RFC. The RFC goes to the view query, to
                ' Import's check that a comprobante belongs to the company, and into the log file
                ' name.
                Dim gConfigMultiempresa As List(Of CLS_gConfigMultiempresa_Info) = DAL.GetAllEntityObject

                For Each configuracion As CLS_gConfigMultiempresa_Info In gConfigMultiempresa

                    ' Must precede LoadConfig, because switching the project changes the global
                    ' connection strings LoadConfig reads. A company whose project cannot be opened
                    ' is skipped.
                    If Not Me.ChangeConfig99Connection(configuracion.IdProject) Then Continue For
                    ' Returns the view list of the project now selected. Each entry gives the
                    ' server, credentials, database and view name used below.
                    ConfigLoadFrom = xGDC460010.LoadConfig

                    For Each config In ConfigLoadFrom
                        ExternalConnectionString = LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(config.Server, config.UserName, config.Password, config.DataBaseName)
                        CreateLogTXT(String.Format("Inicia Importacion de Vista {0}.{1}", config.TableName, vbLf), configuracion.RFC, GuidProceso)
                        ' Multi-company runs pass no dates and filter on the FechaAlta column. An
                        ' exception here leaves both loops for the outer Catch, so the remaining
                        ' views and companies are not imported. The global configuration stays
                        ' pointed at the last project switched to.
                        ImportarPorFiltroFecha(configuracion.RFC, config.TableName, bitacora, GuidProceso, , , FAlta)
                        CreateLogTXT(String.Format("Termina Importacion de Vista {0}.{1}", config.TableName, vbLf), configuracion.RFC, GuidProceso)
                    Next

                Next
            Else
                Dim CompanyBAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL
                Dim CurrentCompanyInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo
                ' Read again on each run, so a company configured after the form loaded is still
                ' found.
                CurrentCompanyInfo = CompanyBAL.GetCompaniaInfo

                ConfigLoadFrom = xGDC460010.LoadConfig

                ' The editors' Text is passed as displayed, while the order check below compares
                ' their DateTime values.
                Dim FechaIni As String = FechaIniDateEdit.Text
                Dim FechaFin As String = FechaFinDateEdit.Text
                ' SelectedIndex is -1 when nothing is chosen in the combo, which the last check
                ' catches.
                Dim Rslt As Integer = FltFhaComboBoxEdit.SelectedIndex

                If String.IsNullOrWhiteSpace(FechaIni) Then
                    If Not IsAutomatic Then MessageBox.Show("seleccione una fecha inicial.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                ElseIf String.IsNullOrWhiteSpace(FechaFin) Then
                    If Not IsAutomatic Then MessageBox.Show("seleccione una fecha final.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                ElseIf FechaIniDateEdit.DateTime > FechaFinDateEdit.DateTime Then
                    If Not IsAutomatic Then MessageBox.Show("La fecha inicial no debe ser mayor que la fecha final.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                ElseIf Rslt < 0 Then
                    If Not IsAutomatic Then MessageBox.Show(String.Format("seleccione un criterio de busqueda ([{0}], [{1}]).", FEmision, FAlta), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
                ' Any index other than the two handled here leaves TBFecha as a previous run set
                ' it, which is empty on the first run.
                Select Case FltFhaComboBoxEdit.SelectedIndex
                    Case 0
                        TBFecha = FEmision
                    Case 1
                        TBFecha = FAlta
                End Select
            End If

                For Each config In ConfigLoadFrom
                    ' Must be assigned before the import call, because ImportarPorFiltroFecha
                    ' reads this field rather than taking the string as a parameter.
                    ExternalConnectionString = LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(config.Server, config.UserName, config.Password, config.DataBaseName)
                ' Se deja un mensaje en el log
                CreateLogTXT(String.Format("Inicia Importación de Vista {0}.{1}", config.TableName, vbLf), CurrentCompanyInfo.Rfc, GuidProceso)

                ' As in the multi-company loop, a view that throws stops the remaining views and
                ' sends control to the Catch below.
                ImportarPorFiltroFecha(CurrentCompanyInfo.Rfc, config.TableName, bitacora, GuidProceso, FechaIni, FechaFin, TBFecha)
                ' Se deja un mensaje en el log
                CreateLogTXT(String.Format("Termina Importación de Vista {0}.{1}", config.TableName, vbLf), CurrentCompanyInfo.Rfc, GuidProceso)
                Next

                ' Only the single-company branch shows this message, and not in automatic mode.
                If Not IsAutomatic Then MessageBox.Show("Proceso Finalizado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            ' Se deja un mensaje en el log
            CreateLogTXT("Proceso Finalizado.", "", GuidProceso)
        Catch ex As Exception
            ' Se deja un mensaje en el log
            CreateLogTXT("Proceso Finalizado Con Errores.", "", GuidProceso)
            ' The status written just above goes to Result_{GUID}.txt, not to a company log,
            ' because CreateLogTXT recognizes its exact text. That is why the RFC argument is
            ' empty.
            If Not IsAutomatic Then MessageBox.Show(String.Format("SearchBarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Finally
            ' Runs on every exit, including the early Exit Sub returns after a failed check and
            ' runs that threw.
            SearchBarButtonItem.Enabled = True
            If IsAutomatic Then
                Me.Close()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Imports all comprobantes into guardata
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Importar(RFC As String, Vista As String, BitacoraInfo As CLS_BitacoraInfo, GuidProceso As String, Optional fini As String = "", Optional ffin As String = "")
        ' Follows the same flow as ImportarPorFiltroFecha, except that the view query takes only a
        ' date range and no filter column. Rows that fail validation reach the log through the
        ' error table that ValidRows fills.
        Try
            ' Both tables share one four-column schema, so the error table can be merged into the
            ' imported one for logging. The columns are untyped, so the values 1 and 2 are stored
            ' as strings.
            Dim dtComprobantesError As New DataTable("ComprobantesError")
            dtComprobantesError.Columns.Add("uuid")
            dtComprobantesError.Columns.Add("EstImport")
            dtComprobantesError.Columns.Add("Procesado")
            dtComprobantesError.Columns.Add("Message")

            Dim dtComprobantesImportados As New DataTable("ComprobantesImportados")
            dtComprobantesImportados.Columns.Add("uuid")
            dtComprobantesImportados.Columns.Add("EstImport")
            dtComprobantesImportados.Columns.Add("Procesado")
            dtComprobantesImportados.Columns.Add("Message")

            Dim Response As Integer = 0
            ' ValidRows returns only rows whose required fields have values. The rejected rows are
            ' already in dtComprobantesError, each with its empty-field message.
            Dim dtComprobantes = ValidRows(InterfazSqlBAL.GetComprobantes(RFC, Vista, Response, fini, ffin, ExternalConnectionString), dtComprobantesError)

            ' An empty result is only logged. The merge and log loop below still run and write any
            ' rows rejected by validation.
            If dtComprobantes.Rows.Count <= 0 Then
                CreateLogTXT(String.Format("No se encontraron Comprobantes Validos.{0}", vbLf), RFC, GuidProceso)
            End If

            For Each Row As DataRow In dtComprobantes.Rows
                Try
                    ' Comprobante a guardata
                    ImportComprobante(Row, RFC, BitacoraInfo)
                    ' Import writes ResultMessage into the row. Only the text "Importado ok"
                    ' counts as success, matched without regard to case under Option Compare Text;
                    ' any other text makes an error entry with EstImport 2.
                    If Row("ResultMessage") = "Importado ok" Then
                        Dim Comprobante = dtComprobantesImportados.NewRow
                        Comprobante("uuid") = Row("UUID")
                        Comprobante("EstImport") = 1
                        Comprobante("Procesado") = 1
                        Comprobante("Message") = Row("ResultMessage")
                        dtComprobantesImportados.Rows.Add(Comprobante)
                    Else
                        Dim Comprobante = dtComprobantesError.NewRow
                        Comprobante("uuid") = Row("UUID")
                        Comprobante("EstImport") = 2
                        Comprobante("Procesado") = 1
                        Comprobante("Message") = Row("ResultMessage")
                        dtComprobantesError.Rows.Add(Comprobante)
                    End If
                Catch ex As Exception
                    ' Import sets ResultMessage before rethrowing, so this entry carries its
                    ' message. An exception raised before Import runs, such as in the company
                    ' lookup, leaves the message the row came with from the view.
                    Dim Comprobante = dtComprobantesError.NewRow
                    Comprobante("uuid") = Row("UUID")
                    Comprobante("EstImport") = 2
                    Comprobante("Procesado") = 1
                    Comprobante("Message") = Row("ResultMessage")
                    dtComprobantesError.Rows.Add(Comprobante)
                    Continue For
                End Try
            Next

            'Merge Tables
            dtComprobantesImportados.Merge(dtComprobantesError)
            ' Merge appends the error rows after the imported ones, since neither table has a
            ' primary key. Each log line reads |uuid|EstImport|Procesado|Message| followed by a
            ' line feed, e.g. |<uuid>|2|1|Ya existe el comprobante A-15|.
            For Each Comprobante As DataRow In dtComprobantesImportados.Rows
                Dim Msg = String.Format("|{0}|{1}|{2}|{3}|{4}", Comprobante("uuid"), Comprobante("EstImport"), Comprobante("Procesado"), Comprobante("Message"), vbLf)
                CreateLogTXT(Msg, RFC, GuidProceso)
            Next

            dtComprobantesError.Clear()
            dtComprobantesImportados.Clear()
        Catch ex As Exception
            ' The failure is written to the company log first, then rethrown wrapped, which stops
            ' the caller's loop over views.
            CreateLogTXT(String.Format("{0}.{1}", ex.Message, vbLf), RFC, GuidProceso)
            Throw New Exception(String.Format("Importar: {0}", ex.Message))
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Points the shared global configuration at a project's databases and reports whether it did.
    ''' The project is looked up in the sys database first and, when absent there, through the
    ''' license service. An Id of zero or less, a project not found or one whose Id is not positive
    ''' returns False with the configuration untouched. Any exception also returns False, but leaves
    ''' whatever assignments were made before it.
    ''' </summary>
    Function ChangeConfig99Connection(ProjectId As Integer) As Boolean
        'Cambiar a el projecto Id
        Try
            If ProjectId > 0 Then
                Dim DAL As New CLS_LicenseServiceProxy
                ' Activated before either lookup. If it throws, the empty Catch turns that into a
                ' False result and the company is skipped.
                DAL.LicenseServiceActive()
                Dim objProject As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
                Dim ProjectBAL As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project

                'Search in the sys database
                objProject = ProjectBAL.GetProjectFromSys(ProjectId)

                'If the project is not found in the sys database
                If objProject Is Nothing Then
                    objProject = DAL.GetProject(ProjectId)
                End If

                If Not objProject Is Nothing Then
                    If objProject.Id > 0 Then
                        'Cargar la configuracion de la empresa
                        With LORVAVEX.PROCNASA.GLOBAL.CONFIG
                            .ProjectName = objProject.ConfigurationName
                            .LicenseSerial = objProject.LicenseSerial
                            .LicenseObjectId = objProject.LicenseObjectId
                            .ProjectCode = CType(objProject.Id, String)
                            ' SystemConnectionString is built from the project's Ebook fields,
                            ' EstuderConnectionString from the Estuder fields and
                            ' PassConnectionString from the Password fields. The CONN_STRING_
                            ' names below copy these same values, so both sets of names agree.
                            .SystemConnectionString = LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(objProject.EbookServer, objProject.EbookUser, objProject.EbookPassword, objProject.EbookDatabase)
                            .EstuderConnectionString = LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(objProject.EstuderServer, objProject.EstuderUser, objProject.EstuderPassword, objProject.EstuderDatabase)
                            .PassConnectionString = LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(objProject.PasswordServer, objProject.PasswordUser, objProject.PasswordPassword, objProject.PasswordDatabase)
                            .CONN_STRING_SIST = .EstuderConnectionString
                            .CONN_STRING_PASS = .PassConnectionString
                            .CONN_STRING_BOOK = .SystemConnectionString
                        End With

                        SelectedConnectionString = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString

                        Return True
                    End If
                End If
            End If

        Catch
        End Try

        ' Reached on every failure path, including exceptions swallowed by the empty Catch.
        Return False
    End Function
    'Funcion para crear los procedimientos requeridos si no existen
    Public Sub ValidExistProcedures()

        Try
            ' Creates SP_UpdateConfigVistas from the script stored in the project resources only
            ' when no object of that name exists in the system database, so repeated calls do not
            ' run the script again.
            If Not (VerifyIfFuncionExist("SP_UpdateConfigVistas")) Then
                Dim sp As String
                sp = My.Resources.SP_UpdateConfigVistas
                LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteNonQuery(sp, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString)
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("ValidExistProcedures: {0}", ex.Message))
        End Try

    End Sub

    ''' <summary>
    ''' Asks the system database whether any object of any type with the given name exists in
    ''' sysobjects. Single quotes in the name are doubled before it is embedded in the literal, so
    ''' a'b becomes 'a''b'. The batch returns 1 or 0, which converts to True or False.
    ''' </summary>
    Private Function VerifyIfFuncionExist(ByVal FunctionName As String) As Boolean
        Try
            Dim sBuilder As New System.Text.StringBuilder

            With sBuilder
                .AppendLine("IF EXISTS (SELECT * FROM sysobjects WHERE name='" & Replace(FunctionName, "'", "''") & "') BEGIN")
                .AppendLine("SELECT 1")
                .AppendLine("END")
                .AppendLine("ELSE BEGIN")
                .AppendLine("SELECT 0")
                .AppendLine("END")
            End With

            Return CType(LORVAVEX.PROCNASA.DataAccess.SqlHelper.ExecuteScalar(sBuilder.ToString, LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString), Boolean)
        Catch ex As Exception
            Throw New Exception(String.Format("VerifyIfFuncionExist: {0}", ex.Message))
        End Try
    End Function
    ''' <summary>
    ''' validate if all the require information is given
    ''' </summary>
    ''' <param name="dtComprobantes"></param>
    ''' <remarks></remarks>
    Private Function ValidRows(dtComprobantes As DataTable, ByRef dtComprobantesError As DataTable) As DataTable
        Try
            ' Clone copies the schema only, so the result starts empty and receives just the rows
            ' that pass every check.
            Dim dtComprobantesNew As DataTable = dtComprobantes.Clone

            ' The first failing field rejects a row, and the fields after it are not checked.
            ' Valid writes type defaults into the source row itself, so ImportRow copies the row
            ' with those defaults in place.
            For Each Comprobante As DataRow In dtComprobantes.Rows
                Try


                    ' Check  mandatory fields and set not mandatory value to default value
                    Valid(Comprobante, "version", True)
                    Valid(Comprobante, "tipoComprobante", True)
                    Valid(Comprobante, "folio", True)
                    Valid(Comprobante, "serie", False)
                    ' Lookups by name fall back to a case-insensitive match, so "uuid" here and
                    ' "UUID" elsewhere reach the same column. A column missing from the view makes
                    ' the lookup throw, which rejects the row.
                    Valid(Comprobante, "uuid", True)
                    Valid(Comprobante, "origen", True)
                    ' A DBNull date gets no default in Valid and stays empty, so a row without
                    ' FechaTimbrado is rejected. A DBNull Subtotal in a Decimal column becomes 0
                    ' and passes.
                    Valid(Comprobante, "FechaTimbrado", True)
                    Valid(Comprobante, "RazonSocialEmisor", True)
                    Valid(Comprobante, "RazonSocialReceptor", True)
                    Valid(Comprobante, "RFCEmisor", True)
                    Valid(Comprobante, "RFCReceptor", True)
                    Valid(Comprobante, "FechaFacturacion", True)
                    Valid(Comprobante, "FormaDePago", False)
                    Valid(Comprobante, "MetodoDePago", False)
                    Valid(Comprobante, "Moneda", True)
                    Valid(Comprobante, "TipoDeCambio", True)
                    Valid(Comprobante, "Subtotal", True)
                    Valid(Comprobante, "Iva", True)
                    Valid(Comprobante, "Total", True)
                    Valid(Comprobante, "Cancelado", False)

                    Valid(Comprobante, "ClaveNomina", False)
                    Valid(Comprobante, "TipoNomina", False)
                    Valid(Comprobante, "PeriodicidadPago", False)
                    Valid(Comprobante, "UsoCFDI", True)

                    Valid(Comprobante, "Observaciones01", False)
                    Valid(Comprobante, "Observaciones02", False)
                    Valid(Comprobante, "Observaciones03", False)
                    Valid(Comprobante, "Observaciones04", False)
                    Valid(Comprobante, "Observaciones05", False)
                    Valid(Comprobante, "Observaciones06", False)
                    Valid(Comprobante, "Observaciones07", False)
                    Valid(Comprobante, "Observaciones08", False)
                    Valid(Comprobante, "Observaciones09", False)
                    Valid(Comprobante, "Observaciones10", False)

                    Valid(Comprobante, "ExtraNumerico01", False)
                    Valid(Comprobante, "ExtraNumerico02", False)
                    Valid(Comprobante, "ExtraNumerico03", False)
                    Valid(Comprobante, "ExtraNumerico04", False)
                    Valid(Comprobante, "ExtraNumerico05", False)
                    Valid(Comprobante, "ExtraNumerico06", False)
                    Valid(Comprobante, "ExtraNumerico07", False)
                    Valid(Comprobante, "ExtraNumerico08", False)
                    Valid(Comprobante, "ExtraNumerico09", False)
                    Valid(Comprobante, "ExtraNumerico10", False)
                    'End of fields Valid

                    dtComprobantesNew.ImportRow(Comprobante)

                Catch ex As Exception
                    ' MADATORY FIELD ERROR
                    Dim Message As String = String.Format("El campo {0} se encuentra vacio.", ex.Message)
                    ' ex.Message arrives wrapped by Valid, so the logged text reads, e.g., "El
                    ' campo Valid: folio se encuentra vacio."
                    Dim ErrorRow = dtComprobantesError.NewRow
                    ErrorRow("uuid") = Comprobante("UUID")
                    ErrorRow("EstImport") = 2
                    ErrorRow("Procesado") = 1
                    ErrorRow("Message") = Message
                    dtComprobantesError.Rows.Add(ErrorRow)

                    Continue For
                End Try
            Next


            Return dtComprobantesNew
        Catch ex As Exception
            Throw New Exception(String.Format("ValidRows: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Imports one row into each database it belongs to. Companies that have their own connection
    ''' are matched by emitter and receiver RFC. A row matching neither is imported once under the
    ''' default system connection. A row matching the emitter is imported under that company's
    ''' connection, and a row matching the receiver is imported again under the receiver's, so a row
    ''' between two such companies is imported twice. The ResultMessage left in the row comes from
    ''' the last import, and the Finally restores the default connection even when an import throws.
    ''' </summary>
    Private Sub ImportComprobante(ByVal Row As DataRow, RFC As String, BitacoraInfo As CLS_BitacoraInfo)
        ' Configuracion como Defecto
        Dim DefaultConStr As String = LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString

        ' Verificar Existencias de Empresa Emisora (RFC) y Receptora (RFC) en Configuración
        BitacoraInfo = New CLS_BitacoraInfo
        ' The BitacoraInfo argument was replaced just above by a new entry for this row. It is
        ' passed ByVal, so the caller's value is untouched, and Import fills and saves the new
        ' entry.
        Dim CompConBAL As New CLS_ComConBAL
        Dim CompConInfo As List(Of CLS_CompConInfo)

        ' Objetos de Conexión Si son de Estudio
        Dim ConStrEmis As String = ""
        Dim ConStrRecep As String = ""

        Try
            CompConInfo = CompConBAL.GetEntityObjects

            ' Compares each configured RFC with the row's field as an Object, so Option Compare
            ' Text makes the match ignore case. When several entries share an RFC, the last one
            ' wins.
            For Each Empresa As CLS_CompConInfo In CompConInfo

                ' Si RFC de Empresa Emisora se encuentra para Conexión
                If Empresa.RFC = Row("RFCEmisor") Then : ConStrEmis = Empresa.Conn : End If
                ' Si RFC de Empresa Receptora se encuentra para Conexión
                If Empresa.RFC = Row("RFCReceptor") Then : ConStrRecep = Empresa.Conn : End If

            Next

        Catch ex As Exception
            Throw New Exception(String.Format("ImportComprobante: {0}", ex.Message))
        End Try

        Try
        ' Si el Comprobante No es Para una Empresa de Estudio
        If ConStrEmis = "" AndAlso ConStrRecep = "" Then
            Import(Row, BitacoraInfo, RFC)
        End If

        ' Cambiar Conexión Si Emisor se encuentra en Estudios
        If ConStrEmis <> "" Then
            ' CAMBIA CONEXIÓN SI EMISOR EN ESTUDIOS
            LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString = ConStrEmis
            ' When both RFCs match, the same BitacoraInfo object is passed to both imports in
            ' turn.
            Import(Row, BitacoraInfo, RFC)
        End If

        ' Cambiar Conexión Si Receptor se encuentra en Estudios
        If ConStrRecep <> "" Then
            ' CAMBIA CONEXIÓN SI RECEPTOR EN ESTUDIOS
            LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString = ConStrRecep
            Import(Row, BitacoraInfo, RFC)
        End If

        Finally
        ' Regresamos la Conexión a su Valor por Defecto o Inicial
        LORVAVEX.PROCNASA.GLOBAL.CONFIG.SystemConnectionString = DefaultConStr
        End Try
    End Sub

    ''' <summary>
    ''' Saves one row as a master record plus a document record, unless the document already exists.
    ''' A UUID without a master gets a new master built from the row, and one with a master but no
    ''' document reuses that master's Id. The row must name the run's company as emitter or
    ''' receiver. ResultMessage is rewritten for every outcome and IsValid is set to 2 on each
    ''' failure. The log entry is saved in the Finally whether or not an exception occurred.
    ''' </summary>
    Private Sub Import(ByVal Row As DataRow, BitacoraInfo As CLS_BitacoraInfo, RFC As String)
        Dim gMaestraBAL As New CLS_gMaestraBAL
        Dim gComprobanteInfo As CLS_gComprobanteInfo = Nothing
        Dim gComprobanteBAL As New CLS_ComprobanteBAL
        Dim bitacoraBAL As New CLS_BitacoraBAL
        Dim IdgMaestra As Integer = 0

        Try
            ' do events to update ui
            Application.DoEvents()

            ' Get Master Object by UUID
            Dim Master = gMaestraBAL.GetEntityObjectsByUUID(Row("UUID").ToString.Trim)

            ' If Master is Null or
            If Master Is Nothing Then
                ' Create a new Master
                Master = CreategMaestraObject(Row, New DefaultBooks.CLS_CompaniaInfo With {.Rfc = RFC})
            Else
                ' Resolver identificador de registro existente
                IdgMaestra = Master.ID

                ' Get information of the document
                gComprobanteInfo = gComprobanteBAL.GetEntityObject(IdgMaestra)
            End If

            ' If gComprobante is Null then Save information in Guardata
            If gComprobanteInfo Is Nothing Then

                ' Validar que el comprobante sea para esta empresa

                If RFC = Row("RFCEmisor") OrElse RFC = Row("RFCReceptor") Then

                    ' The master Id is resolved inside this block, so a master created above is
                    ' saved only when the company check passes. Otherwise it is dropped and
                    ' IdgMaestra stays 0.
                    gComprobanteInfo = New CLS_gComprobanteInfo
                    With gComprobanteInfo
                        .CondicionesDePago = ""
                        .Descuento = 0
                        .EmisorCalle = ""
                        .EmisorCodigoPostal = ""
                        .EmisorColonia = ""
                        .EmisorEstado = ""
                        .EmisorMunicipio = ""
                        .EmisorNoExterior = ""
                        .EmisorPais = ""
                        .EmisorRazonSocial = Row("RazonSocialEmisor")
                        .EmisorRFC = Row("RFCEmisor")
                        .InvoiceDate = Row("FechaFacturacion")
                        .FechaTimbrado = Row("FechaTimbrado")
                        .Folio = Row("Folio")
                        .FormaDePago = Row("FormaDePago")
                        ' When no master was found, the value returned by Save becomes the
                        ' document's master Id.
                        .IdgMaestra = If(IdgMaestra > 0, IdgMaestra, gMaestraBAL.Save(Master, "", Nothing))
                        .NoCertificadoSAT = ""
                        .ReceptorCalle = ""
                        .ReceptorCodigoPostal = ""
                        .ReceptorColonia = ""
                        .ReceptorEstado = ""
                        .ReceptorMunicipio = ""
                        .ReceptorNoExterior = ""
                        .ReceptorPais = ""
                        .ReceptorRazonSocial = Row("RazonSocialReceptor")
                        .ReceptorRFC = Row("RFCReceptor")
                        .SelloCFD = ""
                        .SelloSAT = ""
                        .Serie = Row("Serie")
                        .Subtotal = Row("Subtotal")
                        .Total = Row("Total")
                        .UUID = Row("UUID").ToString.ToUpper
                    End With

                    ' Save information in Guardata
                    gComprobanteBAL.SaveLayout(gComprobanteInfo)

                    ' Set correct message
                    Row("ResultMessage") = "Importado ok"

                    ' Update BI
                    BitacoraInfo.IdgMaestra = gComprobanteInfo.IdgMaestra
                    BitacoraInfo.Message = Row("ResultMessage")
                Else

                    ' El comprobante no es de esta empresa
                    ' Do not import it

                    ' Set Message
                    Row("ResultMessage") = "El comprobante no fue emitido por ni para esta empresa"
                    ' The row needs an IsValid column from the view. Without one, this assignment
                    ' throws and the Catch below records that error instead.
                    Row("IsValid") = 2

                    ' Update BI
                    BitacoraInfo.IdgMaestra = IdgMaestra
                    BitacoraInfo.Message = Row("ResultMessage")
                End If
            Else
                ' Set ERROR message
                Row("ResultMessage") = String.Format("Ya existe el comprobante {0}-{1}", Row("Serie"), Row("Folio"))
                Row("IsValid") = 2

                ' Update BI
                BitacoraInfo.IdgMaestra = IdgMaestra
                BitacoraInfo.Message = Row("ResultMessage")
            End If

        Catch ex As Exception
            ' Set ERROR message
            Row("ResultMessage") = ex.Message
            ' After recording, the exception is rethrown so ImportComprobante stops and the caller
            ' files the row as an error. The Finally still saves the log entry before the
            ' exception leaves.
            Row("IsValid") = 2

            ' Update BI
            BitacoraInfo.Message = Row("ResultMessage")

            ' Continue
            Throw New Exception(String.Format("Import: {0}", ex.Message))
        Finally
            ' do events to update ui
            Application.DoEvents()

            ' Save Bitacora
            bitacoraBAL.Save(BitacoraInfo)
        End Try
    End Sub

    ''' <summary>
    ''' Maps a source row to a new master object without saving it; a Nothing row gives Nothing. Of
    ''' CompanyInfo only Rfc is read, to decide the origin of payments. A missing column or a failed
    ''' conversion surfaces as an exception prefixed with the method name.
    ''' </summary>
    Public Shared Function CreategMaestraObject(ByVal Row As DataRow, ByVal CompanyInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo) As ZalmeRel.EntityObjects.CLS_gMaestraInfo
        Dim Año As Integer
        Try
            Dim Mes As String = ""
            Dim GeneralConfigInfo As CLS_GeneralConfigInfo
            Dim GeneralConfigDal As New LORVAVEX.MINETRA.Satelites.Facturak.Data.CLS_GeneralConfigDAL
            If Not Row Is Nothing Then
                Dim gMaestraInfo As New ZalmeRel.EntityObjects.CLS_gMaestraInfo
                Dim agrupacionesBAL As New CLS_AgrupacionesBAL
                'Crea objeto guardata
                With gMaestraInfo
                    .FechaTimbrado = Row("FechaTimbrado")
                    .Folio = If(Row("Folio") IsNot DBNull.Value, Row("Folio").ToString.Trim, "")

                    .FechaFacturacion = Row("FechaFacturacion")

                    .Iva = Row("Iva")

                    ' The origin text is lowercased before matching, so "Clientes" and "CLIENTE"
                    ' both map to "Clientes". A value that matches no case leaves Origen
                    ' unassigned here.
                    Select Case Row("Origen").ToString.ToLower
                        Case "cliente", "clientes"
                            .Origen = "Clientes"
                        Case "proveedor", "proveedores"
                            .Origen = "Proveedores"
                        Case "pagos"
                            .Origen = "Pagos"
                        Case "recibonomina", "recibos de nómina", "recibos de nomina"
                            .Origen = "Recibos de Nómina"
                    End Select

                    .RazonSocialEmisor = Row("RazonSocialEmisor").ToString.Trim
                    .RazonSocialReceptor = Row("RazonSocialReceptor").ToString.Trim
                    .RFCEmisor = Row("RFCEmisor").ToString.Trim
                    .RFCReceptor = Row("RFCReceptor").ToString.Trim
                    .Serie = If(Row("Serie") IsNot DBNull.Value, Row("Serie").ToString, "")
                    .Subtotal = Row("Subtotal")
                    .Total = Row("Total")
                    .uuid = Row("uuid").ToString.ToUpper
                    .VersionCFDI = Row("Version").ToString
                    .ClaveNomina = Row("ClaveNomina")
                    .TipoNomina = Row("TipoNomina")

                    ' Trim of an Object and = under Option Compare Text make the letter match
                    ' ignore case and surrounding spaces, so " n " maps to "nomina". Other codes
                    ' are kept, lowercased.
                    If Trim(Row("TipoComprobante")) = "I" Then
                        .TipoComprobante = "ingreso"
                    ElseIf Trim(Row("TipoComprobante")) = "E" Then
                        .TipoComprobante = "egreso"
                    ElseIf Trim(Row("TipoComprobante")) = "T" Then
                        .TipoComprobante = "traslado"
                    ElseIf Trim(Row("TipoComprobante")) = "N" Then
                        .TipoComprobante = "nomina"
                    ElseIf Trim(Row("TipoComprobante")) = "P" Then
                        .TipoComprobante = "pago"
                    Else
                        .TipoComprobante = Row("TipoComprobante").ToString.ToLower
                    End If


                    ' The general configuration decides whether year and month come from the stamp
                    ' date or the invoice date. Without it, Año stays 0 and Mes empty. With "Fecha
                    ' de Timbrado", a stamp date in March gives Mes "Marzo".
                    GeneralConfigInfo = GeneralConfigDal.GetEntityObjects

                    If GeneralConfigInfo IsNot Nothing Then
                        If GeneralConfigInfo.TipoFecha = "Fecha de Timbrado" Then
                            Año = Year(Row("FechaTimbrado"))
                            ' MesEsp is an instance method called from Shared code, so it is
                            ' reached through the My.Forms default instance of this form, which is
                            ' created on first access.
                            Mes = My.Forms.xGDC450010.MesEsp(Month(Row("FechaTimbrado")))
                        Else
                            Año = Year(Row("FechaFacturacion"))
                            Mes = My.Forms.xGDC450010.MesEsp(Month(Row("FechaFacturacion")))
                        End If
                    End If

                    .Año = Año
                    .Mes = Mes
                    .Moneda = Row("Moneda").ToString.Trim
                    ' Set only when the value is numeric; otherwise the property keeps its
                    ' default.
                    If IsNumeric(Row("TipoDeCambio")) Then .TipoDeCambio = IIf(IsDBNull(Row("TipoDeCambio")), 0, Row("TipoDeCambio"))
                    .Informacion = "No se ha validado este documento."
                    ' Order matters: the type is decided while Origen still reads "Pagos", before
                    ' ValidarOrigen may change it to Clientes or Proveedores. For example, a
                    ' payment emitted by the company ends as type "pago" with origin "Clientes".
                    .TipoComprobante = ValidarTipoComprobante(.Origen, .TipoComprobante)
                    .Origen = ValidarOrigen(.Origen, CompanyInfo.Rfc, .RFCEmisor, .RFCReceptor)
                    .Cancelado = Row("Cancelado")

                    'OBTENER AGRUPACION
                    Dim agrupacionInfo As CLS_AgrupacionesInfo
                    ' Looks for the unclassified group of this origin and type first. For payroll
                    ' (N) it then tries the egreso group, and for any type it finally tries the
                    ' ingreso group; if all lookups miss, AgrupacionId is not set.
                    agrupacionInfo = agrupacionesBAL.GetAgrupacionSinClasificar(.Origen, .TipoComprobante)

                    If Trim(Row("TipoComprobante")) = "N" Then
                        If agrupacionInfo Is Nothing Then agrupacionInfo = agrupacionesBAL.GetAgrupacionSinClasificar(.Origen, "egreso")
                    End If

                    If agrupacionInfo Is Nothing Then agrupacionInfo = agrupacionesBAL.GetAgrupacionSinClasificar(.Origen, "ingreso")

                    If Not agrupacionInfo Is Nothing Then
                        .AgrupacionId = agrupacionInfo.Id
                    End If

                    .FormaDePago = Row("FormaDePago")
                    .MetodoDePago = Row("MetodoDePago")
                    .Observaciones1 = If(IsDBNull(Row("Observaciones01")), "", Row("Observaciones01"))
                    .Observaciones2 = If(IsDBNull(Row("Observaciones02")), "", Row("Observaciones02"))
                    .Observaciones3 = If(IsDBNull(Row("Observaciones03")), "", Row("Observaciones03"))
                    .Observaciones4 = If(IsDBNull(Row("Observaciones04")), "", Row("Observaciones04"))
                    .Observaciones5 = If(IsDBNull(Row("Observaciones05")), "", Row("Observaciones05"))
                    .Observaciones6 = If(IsDBNull(Row("Observaciones06")), "", Row("Observaciones06"))
                    .Observaciones7 = If(IsDBNull(Row("Observaciones07")), "", Row("Observaciones07"))
                    .Observaciones8 = If(IsDBNull(Row("Observaciones08")), "", Row("Observaciones08"))
                    .Observaciones9 = If(IsDBNull(Row("Observaciones09")), "", Row("Observaciones09"))
                    .Observaciones10 = If(IsDBNull(Row("Observaciones10")), "", Row("Observaciones10"))

                    .ExtraNumerico1 = If(IsDBNull(Row("ExtraNumerico01")), 0, Row("ExtraNumerico01"))
                    .ExtraNumerico2 = If(IsDBNull(Row("ExtraNumerico02")), 0, Row("ExtraNumerico02"))
                    .ExtraNumerico3 = If(IsDBNull(Row("ExtraNumerico03")), 0, Row("ExtraNumerico03"))
                    .ExtraNumerico4 = If(IsDBNull(Row("ExtraNumerico04")), 0, Row("ExtraNumerico04"))
                    .ExtraNumerico5 = If(IsDBNull(Row("ExtraNumerico05")), 0, Row("ExtraNumerico05"))
                    .ExtraNumerico6 = If(IsDBNull(Row("ExtraNumerico06")), 0, Row("ExtraNumerico06"))
                    .ExtraNumerico7 = If(IsDBNull(Row("ExtraNumerico07")), 0, Row("ExtraNumerico07"))
                    .ExtraNumerico8 = If(IsDBNull(Row("ExtraNumerico08")), 0, Row("ExtraNumerico08"))
                    .ExtraNumerico9 = If(IsDBNull(Row("ExtraNumerico09")), 0, Row("ExtraNumerico09"))
                    .ExtraNumerico10 = If(IsDBNull(Row("ExtraNumerico10")), 0, Row("ExtraNumerico10"))
                End With

                Return gMaestraInfo
            End If
        Catch ex As Exception
            Throw New Exception(String.Format("CreategMaestraObject: {0}", ex.Message))
        End Try

        Return Nothing
    End Function
    'Valita el tipo de comprobante
    Public Shared Function ValidarTipoComprobante(Origen As String, TipoComprobante As String) As String
        ' Payments always get type "pago", whatever the row said. The upper-cased comparison also
        ' matches "pagos".
        If Origen.ToUpper.Equals("PAGOS") Then
            Return "pago"
        End If

        Return TipoComprobante
    End Function
    'Valida el orgen del documento y segun la comparacion hace la conversion 
    Public Shared Function ValidarOrigen(Origen As String, RfcEmpresa As String, RfcEmisor As String, RfcReceptor As String) As String
        ' Payments are filed by direction: the company RFC as emitter gives "Clientes", as
        ' receiver "Proveedores". RfcEmpresa is the RFC of the run's company, in a multi-company
        ' run that of the current pass. String.Equals compares ordinally and case-sensitively, so
        ' Option Compare Text does not apply. With no match the origin stays "Pagos".
        If Origen.ToUpper.Equals("PAGOS") Then
            If RfcEmpresa.Equals(RfcEmisor) Then
                Return "Clientes"
            ElseIf RfcEmpresa.Equals(RfcReceptor) Then
                Return "Proveedores"
            End If
        End If

        Return Origen
    End Function

    Public Sub UpdateComprobantes(dt As DataTable, ConnectionString As String)
        Try
            Dim ht As New Hashtable
            ht.Add("@TablaVal", dt)
            SqlHelper.GetTableFromStoredProcedure("SP_UpdateComprobantes", ht, ConnectionString, 999999)
        Catch ex As Exception
            Throw New Exception(String.Format("UpdateComprobantes.{0}{1}", vbLf, ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Maps 1 to 12 to Spanish month names, e.g. 3 gives "Marzo". Any other number gives an empty
    ''' string.
    ''' </summary>
    Public Function MesEsp(ByVal Op As Integer) As String
        Dim strMes As String = ""
        Select Case Op
            Case 1
                strMes = "Enero"
            Case 2
                strMes = "Febrero"
            Case 3
                strMes = "Marzo"
            Case 4
                strMes = "Abril"
            Case 5
                strMes = "Mayo"
            Case 6
                strMes = "Junio"
            Case 7
                strMes = "Julio"
            Case 8
                strMes = "Agosto"
            Case 9
                strMes = "Septiembre"
            Case 10
                strMes = "Octubre"
            Case 11
                strMes = "Noviembre"
            Case 12
                strMes = "Diciembre"
        End Select

        Return strMes
    End Function

    ''' <summary>
    ''' Appends a message to the run's text logs under
    ''' PATH_STRING\GuardataTMP\ImportacionBDaGuardata. Company messages go to
    ''' Log_RFC_{RFC}_{GUID}.txt. The two end-of-run messages go instead to Result_{GUID}.txt,
    ''' chosen by their exact text compared without regard to case. Any file error is rethrown with
    ''' the method name.
    ''' </summary>
    Public Sub CreateLogTXT(str As String, EmpresaRFC As String, GuidProceso As String)
        Try
            Dim directoryPath As String = String.Format("{0}\GuardataTMP\ImportacionBDaGuardata", LORVAVEX.PROCNASA.GLOBAL.CONFIG.PATH_STRING)
            Dim filePath As String = IO.Path.Combine(directoryPath, String.Format("Log_RFC_{0}_{1}.txt", EmpresaRFC, GuidProceso))

            If str = "Proceso Finalizado." Or str = "Proceso Finalizado Con Errores." Then
                filePath = IO.Path.Combine(directoryPath, String.Format("Result_{0}.txt", GuidProceso))
            End If

            ' The first write creates the directory if needed and writes the file with
            ' WriteTextFile. Later writes append with WriteLine, which adds a line break after
            ' each message, including messages that already end in vbLf.
            If Not IO.File.Exists(filePath) Then
                IO.Directory.CreateDirectory(directoryPath)
                LORVAVEX.PROCNASA.BusinessLayer.CLS_FileAccess.WriteTextFile(filePath, str)
            Else
                Using sw As StreamWriter = IO.File.AppendText(filePath)
                    sw.WriteLine(str)
                End Using
            End If

        Catch ex As Exception
            Throw New Exception(String.Format("CreateLogTXT: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Replaces DBNull with an empty string, 0 or False for String, Integer, Double, Decimal and
    ''' Boolean columns. It then throws the field name if a required field still prints as blank.
    ''' Columns of other types, such as dates, stay DBNull and fail when required; a required string
    ''' of only spaces fails too, while a numeric 0 passes.
    ''' </summary>
    Private Sub Valid(ByRef dr As DataRow, ByVal campo As String, ByVal esObligatorio As Boolean)
        Try

            If IsDBNull(dr(campo)) Then
                ' Asignar valor por defecto según tipo de dato
                Dim TypeCol As DataColumn = dr.Table.Columns(campo)
                Dim col_type = TypeCol.DataType

                ' Set default value to not require fields
                If col_type = GetType(String) Then
                    dr(campo) = ""
                ElseIf col_type = GetType(Integer) OrElse col_type = GetType(Double) OrElse col_type = GetType(Decimal) Then
                    dr(campo) = 0
                ElseIf col_type = GetType(Boolean) Then
                    dr(campo) = False
                End If
            End If

            If String.IsNullOrWhiteSpace(dr(campo).ToString) And esObligatorio Then
                ' Campo obligatorio sin valor, lanzar excepción
                Throw New Exception(campo)
            End If

        Catch ex As Exception
            Throw New Exception(String.Format("Valid: {0}", ex.Message))
        End Try
    End Sub


    ''' <summary>
    ''' Imports one view for one company. It fetches rows from the external connection filtered by
    ''' the given date column and range, validates them, imports each valid row and logs one
    ''' pipe-delimited line per row, with imported rows first. An exception outside the per-row
    ''' handling is logged to the company log and rethrown, which ends the caller's loop.
    ''' </summary>
    Private Sub ImportarPorFiltroFecha(RFC As String, Vista As String, BitacoraInfo As CLS_BitacoraInfo, GuidProceso As String, Optional fini As String = "", Optional ffin As String = "", Optional fflt As String = "")
        Try

            Dim dtComprobantesError As New DataTable("ComprobantesError")
            dtComprobantesError.Columns.Add("uuid")
            dtComprobantesError.Columns.Add("EstImport")
            dtComprobantesError.Columns.Add("Procesado")
            dtComprobantesError.Columns.Add("Message")

            Dim dtComprobantesImportados As New DataTable("ComprobantesImportados")
            dtComprobantesImportados.Columns.Add("uuid")
            dtComprobantesImportados.Columns.Add("EstImport")
            dtComprobantesImportados.Columns.Add("Procesado")
            dtComprobantesImportados.Columns.Add("Message")

            Dim Response As Integer = 0
            Dim dtComprobantes = ValidRows(InterfazSqlBAL.GetComprobantesPorFiltroFecha(RFC, Vista, Response, fini, ffin, fflt, ExternalConnectionString), dtComprobantesError)

            If dtComprobantes.Rows.Count <= 0 Then
                CreateLogTXT(String.Format("No se encontraron Comprobantes Validos.{0}", vbLf), RFC, GuidProceso)
            End If

            ' Rows are imported one at a time in the order the view returns them. A row that fails
            ' is filed as an error and does not stop the rows after it.
            For Each Row As DataRow In dtComprobantes.Rows
                Try
                    ' Comprobante a guardata
                    ImportComprobante(Row, RFC, BitacoraInfo)
                    If Row("ResultMessage") = "Importado ok" Then
                        Dim Comprobante = dtComprobantesImportados.NewRow
                        Comprobante("uuid") = Row("UUID")
                        Comprobante("EstImport") = 1
                        Comprobante("Procesado") = 1
                        Comprobante("Message") = Row("ResultMessage")
                        dtComprobantesImportados.Rows.Add(Comprobante)
                    Else
                        Dim Comprobante = dtComprobantesError.NewRow
                        Comprobante("uuid") = Row("UUID")
                        Comprobante("EstImport") = 2
                        Comprobante("Procesado") = 1
                        Comprobante("Message") = Row("ResultMessage")
                        dtComprobantesError.Rows.Add(Comprobante)
                    End If
                Catch ex As Exception
                    Dim Comprobante = dtComprobantesError.NewRow
                    Comprobante("uuid") = Row("UUID")
                    Comprobante("EstImport") = 2
                    Comprobante("Procesado") = 1
                    Comprobante("Message") = Row("ResultMessage")
                    dtComprobantesError.Rows.Add(Comprobante)
                    Continue For
                End Try
            Next

            'Merge Tables
            dtComprobantesImportados.Merge(dtComprobantesError)
            ' Rows rejected by ValidRows also appear here, with EstImport 2 and the empty-field
            ' message, because they went into the error table before this loop.
            For Each Comprobante As DataRow In dtComprobantesImportados.Rows
                Dim Msg = String.Format("|{0}|{1}|{2}|{3}|{4}", Comprobante("uuid"), Comprobante("EstImport"), Comprobante("Procesado"), Comprobante("Message"), vbLf)
                CreateLogTXT(Msg, RFC, GuidProceso)
            Next

            dtComprobantesError.Clear()
            dtComprobantesImportados.Clear()
        Catch ex As Exception
            CreateLogTXT(String.Format("{0}.{1}", ex.Message, vbLf), RFC, GuidProceso)
            Throw New Exception(String.Format("Importar: {0}", ex.Message))
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Opens the multi-company log report. It fetches or creates the generic subset for that log
    ''' and runs it with an empty parameter table. It acts only while bEnableEvents is set, and the
    ''' Finally sets that flag back to True and restores the cursor on every path.
    ''' </summary>
    Private Sub ReporteBitacoraBarButtonItem_ItemClick(ByVal sender As Object, ByVal e As DevExpress.XtraBars.ItemClickEventArgs)
        Try
            If Me.bEnableEvents Then
                Dim BitacoraBAL As New CLS_BitacoraMultiempresa_BAL
                Dim subSetInfo = BitacoraBAL.GetOrCreateSubsetGenericBitacoraMultiempresa
                Dim SubSetDAL As New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks.CLS_SubSet
                Dim cls_subset As New LORVAVEX.MINETRA.WinForms.eBOOK.CLS_Subset

                cls_subset.PerformSubSet(subSetInfo.Id, New Hashtable, True)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message + vbNewLine + ex.StackTrace, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.bEnableEvents = True
            Me.Cursor = Cursors.Default
        End Try

    End Sub

#End Region

End Class
End Namespace
