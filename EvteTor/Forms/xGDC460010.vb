' Manages a list of external SQL Server view connections (server, user, password, database, view
' name). The list is held in the dtconf table and shown in the projects grid. On load,
' FillControls pulls the stored rows through CLS_InterfazSql_BAL, makes sure SP_UpdateConfigVistas
' exists, passes each text column through CLS_Encryption.Decrypt and binds the result. Adding a
' row follows Add, then Verify, then picking a database (which lists its tables and views), then
' Ok, which accepts the entry only if it is new and the chosen view has documents for the company
' RFC. Save passes a copy of every row through CLS_Encryption.Encrypt and sends the whole table to
' SP_UpdateConfigVistas in one call, while LoadConfig and LoadFieldsConfig give other code the
' saved rows and the XML field bindings without showing the form.
Option Compare Text

Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports System.Text
Imports ZalmeRel.EntityObjects
Imports ZalmeRel.BusinessLayer
Imports LORVAVEX.PROCNASA.BusinessLayer
Imports LORVAVEX.MINETRA.Satelites
Imports LORVAVEX.PROCNASA.DataAccess

Namespace Forms
Public Class xGDC460010

#Region "Definitions"
    ''' <summary>
    ''' Relative file name, so FileStream and the XML loaders resolve it against the process's
    ''' current directory; used by ReadControls and LoadFieldsConfig.
    ''' </summary>
    Public Const FileConfigName As String = "ExternalServerConfigSelneRex.xml"
    Public Const ConfigKey As String = "GuardataDefaultImport"

    ''' <summary>
    ''' Set only by ReadControls, which loads it from FileConfigName and then writes the edit boxes
    ''' into its first server entry.
    ''' </summary>
    Private ServerConfig As CLS_ExternalTable_Info

    ''' <summary>
    ''' Working copy of the configured views in plain text. Load adds six untyped columns and binds
    ''' them, but FillControls then replaces this reference with the table returned by
    ''' CeateTableConfigVista, so the grid ends up bound to that table.
    ''' </summary>
    Private dtconf As DataTable = New DataTable("ServerConfig")
    ''' <summary>
    ''' Instance shared by FillControls and the RFC count in Ok; GetDataBases and GetTableName
    ''' create their own instance because they set ConnectionString to the typed server.
    ''' </summary>
    Private InterfazSqlBAL As CLS_InterfazSql_BAL = New CLS_InterfazSql_BAL()
#End Region


#Region "Event for Form"

    ''' <summary>
    ''' Runs only while bStart is set. The Finally clears bStart and sets bEnableEvents, which Save
    ''' checks before it does any work, so Save stays inert until load has finished.
    ''' </summary>
    Private Sub xGDC460010_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If bStart Then
            bStart = True
            Me.Cursor = Cursors.WaitCursor

            Try
                FormNameBarStaticItem.Caption = Me.Name

                dtconf.Columns.Add("Id")
                dtconf.Columns.Add("Server")
                dtconf.Columns.Add("UserName")
                dtconf.Columns.Add("Password")
                dtconf.Columns.Add("DataBaseName")
                dtconf.Columns.Add("TableName")
                ProjectsGridControl.DataSource = dtconf

                Dim GridColumn As DevExpress.XtraGrid.Columns.GridColumn

                ' The Password column gets a masked text editor, so the decrypted passwords are
                ' not shown in the grid.
                GridColumn = ProjectsGridView.Columns.ColumnByFieldName("Password")

                Dim RpoItemPassword As New DevExpress.XtraEditors.Repository.RepositoryItemTextEdit

                RpoItemPassword.UseSystemPasswordChar = True

                GridColumn.ColumnEdit = RpoItemPassword

                ' FillControls rebinds the grid to the table read from the database, replacing the
                ' empty one bound above. The input controls then start locked until Add is
                ' pressed.
                FillControls()
                EnableControls(False)

            Catch ex As Exception

                MessageBox.Show(String.Format("xGDC460010_Load: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Finally
                Me.Cursor = Cursors.Default
                bStart = False
                bEnableEvents = True
            End Try

        End If
    End Sub


    ''' <summary>
    ''' FormIsValid runs first, so a database and a view must already be chosen even to verify. The
    ''' login is tested against master, and the database list is refreshed only when that test
    ''' passes.
    ''' </summary>
    Private Sub VerifySimpleButton_Click(sender As Object, e As EventArgs) Handles VerifySimpleButton.Click
        If FormIsValid() Then
            If CheckConnection() Then
                GetDataBases()
                MessageBox.Show(String.Format("La conexión se establecio correctamente."), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
    End Sub

    Private Sub SaveBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        ' bEnableEvents blocks a second save from starting while one is still running; the Finally
        ' always turns it back on.
        If bEnableEvents Then
            bEnableEvents = False
            Me.Cursor = Cursors.WaitCursor

            Try
                RibbonControl.Focus()
                bEnableEvents = False
                SetProgramMessage("Guardando configuración...")

                ' A copy of dtconf is encrypted, so the grid keeps plain values when the call fails.
                ' The whole copy then goes to the stored procedure as the single @VTTGConfigVistas
                ' parameter, and the form closes on success.
                Dim dtEncrypted As DataTable = dtconf.Copy()
                For Each dr As DataRow In dtEncrypted.Rows
                    dr("Server") = CLS_Encryption.Encrypt(dr("Server"))
                    dr("UserName") = CLS_Encryption.Encrypt(dr("UserName"))
                    dr("Password") = CLS_Encryption.Encrypt(dr("Password"))
                    dr("DataBaseName") = CLS_Encryption.Encrypt(dr("DataBaseName"))
                    dr("TableName") = CLS_Encryption.Encrypt(dr("TableName"))
                Next

                Dim htPalabra As Hashtable = New Hashtable()
                htPalabra.Add("@VTTGConfigVistas", dtEncrypted)

                ' The returned table is not used. Any failure raises an exception, which skips the
                ' success message and leaves the form open with dtconf unchanged.
                SqlHelper.GetTableFromStoredProcedure("SP_UpdateConfigVistas", htPalabra, LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString, 999999)

                MessageBox.Show("Configuración guardada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.Close()
            Catch ex As Exception

                MessageBox.Show(String.Format("SaveBarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

            Finally
                SetProgramMessage(String.Empty)
                Me.Cursor = Cursors.Default
                bEnableEvents = True
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Adds the typed entry to dtconf only when it passes FormIsValid, matches no existing row, and
    ''' the chosen view holds at least one document for the company's RFC. Every failure is reported
    ''' by the Catch message box and leaves the typed values in place for correction.
    ''' </summary>
    Private Sub OkSimpleButton_Click(sender As Object, e As EventArgs) Handles OkSimpleButton.Click
        Try

            If FormIsValid() Then
                For Each drow As DataRow In dtconf.Rows
                    ' Option Compare Text makes these = comparisons case-insensitive, so a row
                    ' that differs only in letter case, the password included, counts as a
                    ' duplicate. All five fields must match for a rejection; the Id is not
                    ' compared.
                    If drow("Server") = ServerTextEdit.Text.Trim And drow("UserName") = UserTextEdit.Text.Trim And drow("Password") = PasswordTextEdit.Text.Trim And drow("DataBaseName") = DataBaseComboBoxEdit.Text.Trim And drow("TableName") = TableNameComboBoxEdit.Text.Trim Then
                        Throw New Exception("Ya existe una vista configurada con los mismo valores.")
                    End If
                Next

                Dim CompaniaBAl As LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL = New LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks.CLS_CompaniaBAL()
                Dim CompaniaInfo As LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks.CLS_CompaniaInfo

                CompaniaInfo = CompaniaBAl.GetCompaniaInfo()

                ' Single quotes in the RFC are doubled before it is placed in the filter text, so
                ' an RFC like A'B becomes A''B. The filter matches rows where the company is
                ' either issuer or receiver.
                Dim filtro As String = String.Format("(RFCEmisor ='{0}' or RFCReceptor='{0}') ", Replace(CompaniaInfo.Rfc, "'", "''"))
                ' Server, user and password go into this connection as typed, untrimmed, while the
                ' row stored below keeps trimmed values.
                Dim connection As String = LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(ServerTextEdit.Text, UserTextEdit.Text, PasswordTextEdit.Text, DataBaseComboBoxEdit.Text.Trim)

                ' The count returned for the chosen view and filter decides acceptance: anything
                ' above zero adds the row, and zero or less throws the RFC message.
                Dim Totales As Integer = InterfazSqlBAL.GetTotalCFDI(TableNameComboBoxEdit.Text.Trim, filtro, connection)

                If Totales > 0 Then

                    Dim dr As DataRow
                    dr = dtconf.NewRow

                    ' An empty table starts Ids at 1.
                    If dtconf.Rows.Count = 0 Then
                        dr("Id") = 1
                    Else
                        ' The new Id is the current maximum plus one, the Ids read as numbers, not
                        ' as the column's text. With Ids 1 and 3 present, the new row gets 4. If the
                        ' highest row is removed, its Id can be handed out again.
                        dr("Id") = dtconf.Rows.Cast(Of DataRow).Max(Function(r) CInt(r("Id"))) + 1
                    End If

                    dr("Server") = ServerTextEdit.Text.Trim
                    dr("UserName") = UserTextEdit.Text.Trim
                    dr("Password") = PasswordTextEdit.Text.Trim
                    dr("DataBaseName") = DataBaseComboBoxEdit.Text.Trim
                    dr("TableName") = TableNameComboBoxEdit.Text.Trim
                    dtconf.Rows.Add(dr)

                    ' After a successful add the edit boxes are cleared and locked again, and Save
                    ' is re-enabled after Add had disabled it.
                    ClearControlls()
                    EnableControls(False)
                    SaveBarButtonItem.Enabled = True
                Else
                    Throw New Exception(String.Format("La vista seleccionada no contiene comprobantes con el RFC {0}.", CompaniaInfo.Rfc))
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("OkSimpleButton_Click: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Discards the typed entry without touching dtconf and returns to the locked state with Save
    ''' enabled.
    ''' </summary>
    Private Sub CancelSimpleButton_Click(sender As Object, e As EventArgs) Handles CancelSimpleButton.Click
        Try
            SaveBarButtonItem.Enabled = True
            ClearControlls()
            EnableControls(False)

        Catch ex As Exception
            MessageBox.Show(String.Format("CancelSimpleButton_Click: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub RemoveProjectSimpleButton_Click(sender As Object, e As EventArgs) Handles RemoveProjectSimpleButton.Click

        Try
            If ProjectsGridView.SelectedRowsCount > 0 Then
                Dim selected As List(Of Integer) = New List(Of Integer)()

                ' Ids are read from all selected rows before any row is removed, so the removals
                ' cannot change which rows the remaining grid handles point to.
                For Each row As Integer In ProjectsGridView.GetSelectedRows()
                    selected.Add(Convert.ToInt32((ProjectsGridView.GetRowCellValue(row, "Id")).ToString()))

                Next

                For Each item As Integer In selected

                    ' The filter compares the Id as quoted text, and every row carrying that Id is
                    ' removed, not only the first.
                    Dim dr As DataRow() = dtconf.Select(String.Format("Id='{0}'", item))

                    If dr.Count > 0 Then
                        For Each row As DataRow In dr
                            dtconf.Rows.Remove(row)
                        Next
                    End If

                Next
                ProjectsGridControl.DataSource = dtconf

            Else
                ' Nothing is removed unless at least one grid row is selected.
                MessageBox.Show("Debe seleccionar un registro.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

            End If

        Catch ex As Exception
            MessageBox.Show(String.Format("RemoveProjectSimpleButton_Click: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try
    End Sub


    ''' <summary>
    ''' Choosing a database reloads the view list for it and clears the previous view choice, so a
    ''' view from another database cannot stay selected.
    ''' </summary>
    Private Sub DataBaseComboBoxEdit_SelectedValueChanged(sender As Object, e As EventArgs) Handles DataBaseComboBoxEdit.SelectedValueChanged
        Try
            GetTableName()
            TableNameComboBoxEdit.EditValue = Nothing
        Catch ex As Exception

            MessageBox.Show(String.Format("DataBaseComboBoxEdit_SelectedIndexChanged: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' The database list is reloaded from the server each time the box is entered, so it follows
    ''' any change to server, user or password; GetDataBases does nothing while the server box is
    ''' empty.
    ''' </summary>
    Private Sub DataBaseComboBoxEdit_Enter(sender As Object, e As EventArgs) Handles DataBaseComboBoxEdit.Enter
        Try
            GetDataBases()
        Catch ex As Exception
            MessageBox.Show(String.Format("DataBaseComboBoxEdit_Enter: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try
    End Sub

    Private Sub TableNameComboBoxEdit_SelectedValueChanged(sender As Object, e As EventArgs) Handles TableNameComboBoxEdit.SelectedValueChanged
        Try

        Catch ex As Exception
            MessageBox.Show(String.Format("TableNameComboBoxEdit_SelectedValueChanged: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End Try
    End Sub

    ''' <summary>
    ''' Save stays disabled while an entry is being edited; Ok or Cancel turns it back on.
    ''' </summary>
    Private Sub AddProjectSimpleButton_Click(sender As Object, e As EventArgs) Handles AddProjectSimpleButton.Click
        Try
            SaveBarButtonItem.Enabled = False

            EnableControls(True)


        Catch ex As Exception

            MessageBox.Show(String.Format("AddProjectSimpleButton_Click: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

#End Region

#Region "Methods"
    ''' <summary>
    ''' Checks the fields in screen order and stops at the first gap, focusing that control and
    ''' showing its message. Server, user or password made only of whitespace count as missing; for
    ''' the two combo boxes only an unset or empty EditValue fails.
    ''' </summary>
    Private Function FormIsValid() As Boolean
        Try
            If String.IsNullOrWhiteSpace(ServerTextEdit.Text) Then
                ServerTextEdit.Focus()
                MessageBox.Show("Falta definir el servidor. ", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            If String.IsNullOrWhiteSpace(UserTextEdit.Text) Then
                UserTextEdit.Focus()
                MessageBox.Show("Falta definir el usuario. ", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            If String.IsNullOrWhiteSpace(PasswordTextEdit.Text) Then
                PasswordTextEdit.Focus()
                MessageBox.Show("Falta definir la contraseña. ", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            If String.IsNullOrEmpty(DataBaseComboBoxEdit.EditValue) Then
                DataBaseComboBoxEdit.Focus()
                MessageBox.Show("No se ha seleccionado una base de datos.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            If String.IsNullOrEmpty(TableNameComboBoxEdit.EditValue) Then
                TableNameComboBoxEdit.Focus()
                MessageBox.Show("No se ha seleccionado una Vista.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If


            Return True
        Catch ex As Exception
            ' Unexpected errors are rethrown with the method name in front, so the caller's
            ' message box shows where they came from; the other methods below wrap errors the same
            ' way.
            Throw New Exception(String.Format("FormIsValid: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Tests the credentials against the master database, so the check does not depend on which
    ''' database is chosen. A failed connection attempt is rethrown with the server's message
    ''' included.
    ''' </summary>
    Private Function CheckConnection() As Boolean
        Try

            Dim SystemConn As String = LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(ServerTextEdit.Text, UserTextEdit.Text, PasswordTextEdit.Text, "master")
            Return SqlHelper.VerifyDatabaseConnection(SystemConn)
        Catch ex As Exception
            Throw New Exception(String.Format("CheckConnection: La respuesta del servidor fue la siguiente {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Loads the XML configuration and copies the edit boxes into its first server entry. The file
    ''' must exist, since FileMode.Open throws before LoadOrSaveFromFile is reached. The result
    ''' stays in ServerConfig; this method does not write it back to the file.
    ''' </summary>
    Private Sub ReadControls()
        Try

            Dim Servidor As CLS_ExternalTable_InfoServerConfig = Nothing

            ServerConfig = New CLS_ExternalTable_Info()
            Dim stream As FileStream = Nothing
            Dim xml As StreamReader = Nothing

            stream = New FileStream(FileConfigName, FileMode.Open, FileAccess.Read)

            xml = New StreamReader(stream, System.Text.Encoding.UTF8)

            Dim txt As String = xml.ReadToEnd()

            xml.Close()
            stream.Close()

            Dim xmlserializado = CLS_ExternalTable_Info.Deserialize(txt)

            Dim ds As DataSet = New DataSet()
            ds.ReadXml(FileConfigName)

            ServerConfig = ServerConfig.LoadOrSaveFromFile(FileConfigName)

            ' An empty server list gets a new entry appended; otherwise entry 0 is overwritten, so
            ' the form only ever fills the first entry.
            If ServerConfig Is Nothing OrElse ServerConfig.ServerConfig.Count <= 0 Then
                Servidor = New CLS_ExternalTable_InfoServerConfig()
                ServerConfig.ServerConfig.Add(Servidor)
            Else
                Servidor = ServerConfig.ServerConfig.Item(0)
            End If

            With Servidor
                .Server = ServerTextEdit.Text.Trim
                .UserName = UserTextEdit.Text.Trim
                .Password = PasswordTextEdit.Text.Trim
                .DataBaseName = DataBaseComboBoxEdit.Text.Trim
                .TableName = TableNameComboBoxEdit.Text.Trim
            End With


        Catch ex As Exception
            Throw New Exception(String.Format("ReadControls: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Plain holder pairing an RFC with a project Id.
    ''' </summary>
    Public Class EmpresaProjectConfig
        Public Property RFC As String
        Public Property ProjectId As Integer
    End Class

    ''' <summary>
    ''' Gives other code the saved views without showing the form. It builds a hidden instance of
    ''' this form, whose FillControls reads and decrypts the stored rows, and copies each row into a
    ''' CLS_ExternalTable_InfoServerConfig. FillControls also makes its database set-up calls, so
    ''' the system connection must be reachable. The Using block disposes the hidden form
    ''' afterwards.
    ''' </summary>
    Public Shared Function LoadConfig() As List(Of ZalmeRel.EntityObjects.CLS_ExternalTable_InfoServerConfig)
        Try

            Dim serverConfigs As List(Of ZalmeRel.EntityObjects.CLS_ExternalTable_InfoServerConfig) = New List(Of ZalmeRel.EntityObjects.CLS_ExternalTable_InfoServerConfig)()

            Using servdormodelo As xGDC460010 = New xGDC460010()

            For Each row As DataRow In servdormodelo.FillControls.Rows
                Dim item As ZalmeRel.EntityObjects.CLS_ExternalTable_InfoServerConfig = New ZalmeRel.EntityObjects.CLS_ExternalTable_InfoServerConfig()
                ' Row values are assigned with implicit conversion, so each column's value must
                ' convert to the matching property's type or the loop throws.
                item.Id = row("Id")
                item.Server = row("Server")
                item.UserName = row("UserName")
                item.Password = row("Password")
                item.DataBaseName = row("DataBaseName")
                item.TableName = row("TableName")
                serverConfigs.Add(item)
            Next
            End Using

            Return serverConfigs

        Catch ex As Exception
            Throw New Exception(String.Format("LoadConfig: {0}", ex.Message))
        End Try
    End Function


    ''' <summary>
    ''' Reads the field bindings from the XML file. Only the Field list of the first BindingFields
    ''' entry is returned, and Nothing comes back when the file yields no config or no bindings.
    ''' </summary>
    Public Shared Function LoadFieldsConfig() As List(Of ZalmeRel.EntityObjects.CLS_ExternalTable_InfoBindingFieldsField)
        Try

            Dim config As ZalmeRel.EntityObjects.CLS_ExternalTable_Info = New ZalmeRel.EntityObjects.CLS_ExternalTable_Info()

            config = config.LoadOrSaveFromFile(FileConfigName)

            If Not config Is Nothing AndAlso Not config.BindingFields Is Nothing AndAlso config.BindingFields.Count > 0 Then
                Return config.BindingFields(0).Field
            End If

            Return Nothing

        Catch ex As Exception
            Throw New Exception(String.Format("LoadFieldsConfig: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Returns the stored views with their five text columns passed through CLS_Encryption.Decrypt,
    ''' and makes that same table the form's dtconf and grid source. Before decrypting, it calls
    ''' CreaVariableTipoTabla on the system connection and ValidExistProcedures, so
    ''' SP_UpdateConfigVistas exists before Save can call it.
    ''' </summary>
    Public Function FillControls() As DataTable
        Try
            Dim dtVistas As DataTable = InterfazSqlBAL.CeateTableConfigVista()

            InterfazSqlBAL.CreaVariableTipoTabla(LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
            ValidExistProcedures()

            For Each dr As DataRow In dtVistas.Rows
                dr("Server") = CLS_Encryption.Decrypt(dr("Server"))
                dr("UserName") = CLS_Encryption.Decrypt(dr("UserName"))
                dr("Password") = CLS_Encryption.Decrypt(dr("Password"))
                dr("DataBaseName") = CLS_Encryption.Decrypt(dr("DataBaseName"))
                dr("TableName") = CLS_Encryption.Decrypt(dr("TableName"))
            Next

            dtconf = dtVistas
            ProjectsGridControl.DataSource = dtconf

            Return dtconf

        Catch ex As Exception
            Throw New Exception(String.Format("FillControls: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>
    ''' Lists the server's databases by connecting to master with the typed credentials; the first
    ''' column of each returned row becomes a combo item. The list is cleared before filling, so an
    ''' empty result leaves it empty, while an empty server box leaves the old list untouched.
    ''' </summary>
    Private Sub GetDataBases()
        Try
            If Not String.IsNullOrEmpty(ServerTextEdit.Text) Then


                Dim SystemConn As String = SqlHelper.BuildSQLConnectionString(ServerTextEdit.Text, UserTextEdit.Text, PasswordTextEdit.Text, "master")

                Dim ibal As ZalmeRel.BusinessLayer.CLS_InterfazSql_BAL = New ZalmeRel.BusinessLayer.CLS_InterfazSql_BAL()

                ibal.ConnectionString = SystemConn
                Dim dataBases As DataTable = ibal.GetDatabases

                DataBaseComboBoxEdit.Properties.Items.Clear()

                If Not dataBases Is Nothing AndAlso dataBases.Rows.Count > 0 Then

                    For Each drdb As DataRow In dataBases.Rows
                        DataBaseComboBoxEdit.Properties.Items.Add(drdb(0))
                    Next

                End If
            End If

        Catch ex As Exception
            Throw New Exception(String.Format("GetDataBases: {0}", ex.Message))
        End Try
    End Sub

    Private Sub GetTableName()
        Try

            ' Uses the database box's EditValue rather than its text, so the connection follows
            ' the item actually selected.
            Dim Conn As String = LORVAVEX.PROCNASA.DataAccess.SqlHelper.BuildSQLConnectionString(ServerTextEdit.Text, UserTextEdit.Text, PasswordTextEdit.Text, DataBaseComboBoxEdit.EditValue)

            Dim ibal As ZalmeRel.BusinessLayer.CLS_InterfazSql_BAL = New ZalmeRel.BusinessLayer.CLS_InterfazSql_BAL()

            ibal.ConnectionString = Conn
            Dim dtTables As DataTable = ibal.GetTablesName

            TableNameComboBoxEdit.Properties.Items.Clear()

            If Not dtTables Is Nothing AndAlso dtTables.Rows.Count > 0 Then

                For Each drdb As DataRow In dtTables.Rows

                    ' With two or more result columns each item joins the first two with a dot, so
                    ' values A and B give A.B; with one column the value is used alone.
                    If dtTables.Columns.Count > 1 Then
                        TableNameComboBoxEdit.Properties.Items.Add(String.Format("{0}.{1}", drdb(0), drdb(1)))
                    Else
                        TableNameComboBoxEdit.Properties.Items.Add(String.Format("{0}", drdb(0)))
                    End If

                Next

            End If

        Catch ex As Exception
            Throw New Exception(String.Format("GetTableName: {0}", ex.Message))
        End Try
    End Sub

    ''' <summary>
    ''' Clears both the item lists and the texts of the combo boxes, so the next entry has to load
    ''' databases and views again.
    ''' </summary>
    Private Sub ClearControlls()
        ServerTextEdit.Text = String.Empty
        UserTextEdit.Text = String.Empty
        PasswordTextEdit.Text = String.Empty
        DataBaseComboBoxEdit.Properties.Items.Clear()
        TableNameComboBoxEdit.Properties.Items.Clear()
        DataBaseComboBoxEdit.Text = String.Empty
        TableNameComboBoxEdit.Text = String.Empty

    End Sub

    ''' <summary>
    ''' One flag drives the five layout items that hold the inputs and the Verify, Ok and Cancel
    ''' buttons; Add, Remove and the grid keep their state.
    ''' </summary>
    Private Sub EnableControls(ByVal habilitar As Boolean)
        LayoutControlItem1.Enabled = habilitar
        LayoutControlItem2.Enabled = habilitar
        LayoutControlItem3.Enabled = habilitar
        DataBaseLayoutControlItem.Enabled = habilitar
        LayoutControlItem12.Enabled = habilitar

        VerifySimpleButton.Enabled = habilitar
        OkSimpleButton.Enabled = habilitar
        CancelSimpleButton.Enabled = habilitar
    End Sub

    ''' <summary>
    ''' Creates SP_UpdateConfigVistas from the script stored in the project resources when the
    ''' system database lacks it. An existing procedure is left as it is, so later edits to that
    ''' script do not reach databases that already have it.
    ''' </summary>
    Public Sub ValidExistProcedures()
        Try
            If Not VerifyIfFuncionExist("SP_UpdateConfigVistas") Then
                Dim sp As String = My.Resources.SP_UpdateConfigVistas
                SqlHelper.ExecuteNonQuery(sp, LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString)
            End If

        Catch ex As Exception
            Throw New Exception(String.Format("ValidExistProcedures: {0}", ex.Message))
        End Try
    End Sub

    Private Function VerifyIfFuncionExist(ByVal FunctionName As String) As Boolean

        Try
            Dim query As StringBuilder = New StringBuilder()
            With query
                ' Single quotes in the name are doubled before it is put into the query text. The
                ' sysobjects lookup matches by name alone, so an object of any type with that name
                ' counts as present.
                .AppendLine("IF EXISTS (SELECT * FROM sysobjects WHERE name='" + Replace(FunctionName, "'", "''") + "') BEGIN")
                .AppendLine("SELECT 1")
                .AppendLine("END")
                .AppendLine("ELSE BEGIN")
                .AppendLine("SELECT 0")
                .AppendLine("END")
            End With

            ' The batch returns 1 when the name is found and 0 otherwise, which CBool turns into
            ' True or False.
            Return CBool(SqlHelper.ExecuteScalar(query.ToString, LORVAVEX.PROCNASA.[GLOBAL].CONFIG.SystemConnectionString))

        Catch ex As Exception
            Throw New Exception(String.Format("VerifyIfFuncionExist: {0}", ex.Message))
        End Try
    End Function
#End Region

#Region "Others"
    Private Sub RibbonControl_Click(sender As Object, e As EventArgs) Handles RibbonControl.Click

    End Sub
#End Region

End Class
End Namespace
