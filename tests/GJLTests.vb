Imports EvteTor.Forms
Imports LORVAVEX.PROCNASA.BusinessLayer

''' <summary>GJL: the external views (xGDC460010), driven through its own controls.</summary>
Public Class GJLTests
    ''' <summary>
    ''' xUnit creates a new instance for every test, so Db.ResetGuardata runs before each one; the
    ''' expected ids in each test start again at 1.
    ''' </summary>
    Public Sub New()
        Db.ResetGuardata()
    End Sub

    ''' <summary>Opens GJL through the program's start and hands the screen to Script.</summary>
    Friend Shared Sub OpenGJL(ByVal Script As Action(Of xGDC460010))
        ' The callback's form is cast to xGDC460010 for the script and then closed, so a later
        ' OpenGJL in the same test opens a fresh screen.
        UI.Start("GJL [ProjectId=2]", Sub(f)
                                          Script(DirectCast(f, xGDC460010))
                                          f.Close()
                                      End Sub)
    End Sub

    ''' <summary>Agregar, then the editors as a user fills them; Database and View are picked from the lists.</summary>
    Friend Shared Sub Capture(ByVal gjl As xGDC460010, ByVal Server As String, ByVal User As String, ByVal Password As String, Optional ByVal Database As String = Nothing, Optional ByVal View As String = Nothing)
        ' Agregar comes first, because the first test expects the editors to be disabled until it
        ' is pressed.
        gjl.AddProjectSimpleButton.PerformClick()
        gjl.ServerTextEdit.Text = Server
        gjl.UserTextEdit.Text = User
        gjl.PasswordTextEdit.Text = Password
        ' Without a database, only server, user and password are filled, which is how the
        ' validation tests leave the rest empty.
        If Database Is Nothing Then Return
        ' The combo gets focus before its value, as it would from a user; the first test reads the
        ' database list only after this focus.
        gjl.DataBaseComboBoxEdit.Focus()
        gjl.DataBaseComboBoxEdit.EditValue = Database
        If View IsNot Nothing Then gjl.TableNameComboBoxEdit.EditValue = View
    End Sub

    Private Shared Function Cells(ByVal gjl As xGDC460010, ByVal Field As String) As String
        Dim grid = gjl.ProjectsGridControl.Grid
        ' Field must be lower case, since it is compared with the lowered DataPropertyName. First
        ' throws if a row lacks that column. Two rows with ids 1 and 2 give "1,2".
        Return String.Join(",", grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells.Cast(Of DataGridViewCell).First(Function(c) grid.Columns(c.ColumnIndex).DataPropertyName.ToLower = Field).FormattedValue))
    End Function

    <Fact>
    Public Sub AddedViewsAreSavedEncrypted_AndShownPlainWhenOpenedAgain()
        OpenGJL(Sub(gjl)
                    Assert.False(gjl.ServerTextEdit.Enabled)
                    ' Only server, user and password are filled here; the lists must then offer
                    ' externa and vw_proveedores.
                    Capture(gjl, "localhost", "guardata", "guardata")
                    Assert.True(gjl.ServerTextEdit.Enabled)
                    gjl.DataBaseComboBoxEdit.Focus()
                    Assert.Contains("externa", gjl.DataBaseComboBoxEdit.Properties.Items.Cast(Of String).ToList())
                    gjl.DataBaseComboBoxEdit.EditValue = "externa"
                    Assert.Contains("vw_proveedores", gjl.TableNameComboBoxEdit.Properties.Items.Cast(Of String).ToList())
                    gjl.TableNameComboBoxEdit.EditValue = "vw_clientes"
                    ' Verify gives the first expected message, and Ok then adds the entry as id 1.
                    gjl.VerifySimpleButton.PerformClick()
                    gjl.OkSimpleButton.PerformClick()
                    Capture(gjl, "localhost", "guardata", "guardata", "externa", "vw_proveedores")
                    gjl.OkSimpleButton.PerformClick()
                    Assert.Equal("1,2", Cells(gjl, "id"))
                    gjl.SaveBarButtonItem.PerformClick()
                End Sub)
        ' UI.Messages is expected to hold only the verify message and the save message; the two Ok
        ' clicks add none.
        Assert.Equal({"La conexión se establecio correctamente.", "Configuración guardada correctamente."}, UI.Messages)

        Dim saved = Db.Rows("pruebas", "select * from GConfigVistas order by Id")
        Assert.Equal(2, saved.Count)
        ' Every column after Id in the second saved row must differ from the plain values, while
        ' CLS_Encryption.Decrypt of TableName gives vw_proveedores back.
        Assert.DoesNotContain(saved(1).ItemArray.Skip(1), Function(v) {"localhost", "guardata", "externa", "vw_proveedores"}.Contains(v))
        Assert.Equal("vw_proveedores", CLS_Encryption.Decrypt(saved(1)("TableName")))

        OpenGJL(Sub(gjl)
                    ' Reopened, the grid shows the table names decrypted and each password as
                    ' asterisks, and UI.Messages is expected to be empty for this start.
                    Assert.Equal("vw_clientes,vw_proveedores", Cells(gjl, "tablename"))
                    Assert.Equal("********,********", Cells(gjl, "password"))
                End Sub)
        Assert.Empty(UI.Messages)
        Dim views = xGDC460010.LoadConfig()
        ' LoadConfig is expected to return every field decrypted, with ids 1 and 2 in order.
        Assert.Equal({"1 localhost guardata guardata externa vw_clientes", "2 localhost guardata guardata externa vw_proveedores"}, views.Select(Function(v) String.Join(" ", v.Id, v.Server, v.UserName, v.Password, v.DataBaseName, v.TableName)))
    End Sub

    <Fact>
    Public Sub Aceptar_RefusesIncompleteCaptures_ViewsWithoutTheCompanysComprobantes_AndDuplicates()
        ' The one row of t_otra has AAA010101AAA and XAXX010101000 as its RFCs, neither of them
        ' the EKU9003173C9 named in the refusal below.
        Db.ExternalTable("t_otra", "UUID, RFCEmisor, RFCReceptor", "'X1', 'AAA010101AAA', 'XAXX010101000'")
        OpenGJL(Sub(gjl)
                    ' Eight presses yield seven messages, in order: empty server, empty user,
                    ' empty password (the last one through Verify), no database, no view, and
                    ' t_otra without the RFC. The accepted vw_clientes then gives none, and its
                    ' duplicate is refused.
                    Capture(gjl, "", "guardata", "guardata", "externa", "vw_clientes")
                    gjl.OkSimpleButton.PerformClick()
                    Capture(gjl, "localhost", "", "guardata")
                    gjl.OkSimpleButton.PerformClick()
                    Capture(gjl, "localhost", "guardata", "")
                    gjl.VerifySimpleButton.PerformClick()
                    gjl.CancelSimpleButton.PerformClick()
                    Capture(gjl, "localhost", "guardata", "guardata")
                    gjl.OkSimpleButton.PerformClick()
                    Capture(gjl, "localhost", "guardata", "guardata", "externa")
                    gjl.OkSimpleButton.PerformClick()
                    Capture(gjl, "localhost", "guardata", "guardata", "externa", "t_otra")
                    gjl.OkSimpleButton.PerformClick()
                    Capture(gjl, "localhost", "guardata", "guardata", "externa", "vw_clientes")
                    gjl.OkSimpleButton.PerformClick()
                    Capture(gjl, "localhost", "guardata", "guardata", "externa", "vw_clientes")
                    gjl.OkSimpleButton.PerformClick()
                    Assert.Equal("1", Cells(gjl, "id"))
                    ' Cancel is expected to clear the editors and disable them and Ok, leaving
                    ' only the one accepted row.
                    gjl.CancelSimpleButton.PerformClick()
                    Assert.Equal("", gjl.ServerTextEdit.Text)
                    Assert.False(gjl.ServerTextEdit.Enabled)
                    Assert.False(gjl.OkSimpleButton.Enabled)
                End Sub)
        ' The first three messages end in a space and the last two carry the handler name as a
        ' prefix; all of them are compared exactly.
        Assert.Equal({"Falta definir el servidor. ", "Falta definir el usuario. ", "Falta definir la contraseña. ",
                      "No se ha seleccionado una base de datos.", "No se ha seleccionado una Vista.",
                      "OkSimpleButton_Click: La vista seleccionada no contiene comprobantes con el RFC EKU9003173C9.",
                      "OkSimpleButton_Click: Ya existe una vista configurada con los mismo valores."}, UI.Messages)
    End Sub

    <Fact>
    Public Sub Guardar_WhenTheProcedureFails_KeepsTheViewsPlainForTheRetry()
        OpenGJL(Sub(gjl)
                    Capture(gjl, "localhost", "guardata", "guardata", "externa", "vw_clientes")
                    gjl.OkSimpleButton.PerformClick()
                    ' Renaming the procedure makes the save fail.
                    ' SqlHelper.GetTableFromStoredProcedure throws exactly this "Could not find
                    ' stored procedure" text when pg_proc has no procedure of that name.
                    Db.Exec("pruebas", "alter procedure SP_UpdateConfigVistas rename to SP_Apagado")
                    gjl.SaveBarButtonItem.PerformClick()
                    Db.Exec("pruebas", "alter procedure SP_Apagado rename to SP_UpdateConfigVistas")
                    ' After the failed save, the grid still holds the plain server, so the second
                    ' save, with the name restored, stores the entry encrypted once.
                    Assert.Equal("localhost", Cells(gjl, "server"))
                    gjl.SaveBarButtonItem.PerformClick()
                End Sub)
        Assert.Equal({"SaveBarButtonItem_ItemClick: Could not find stored procedure 'SP_UpdateConfigVistas'.", "Configuración guardada correctamente."}, UI.Messages)
        Assert.Equal("vw_clientes", CLS_Encryption.Decrypt(Db.Rows("pruebas", "select TableName from GConfigVistas").Cast(Of DataRow).Single()(0)))
    End Sub

    <Fact>
    Public Sub RemovingSelectedRows_DropsThemFromTheSavedViews()
        OpenGJL(Sub(gjl)
                    For Each view In {"vw_clientes", "vw_proveedores", "comprobantes"}
                        Capture(gjl, "localhost", "guardata", "guardata", "externa", view)
                        gjl.OkSimpleButton.PerformClick()
                    Next
                    gjl.ProjectsGridView.ClearSelection()
                    ' Nothing is selected, so this press gives "Debe seleccionar un registro." and
                    ' removes nothing.
                    gjl.RemoveProjectSimpleButton.PerformClick()
                    ' Rows 0 and 2 (vw_clientes and comprobantes) are removed, leaving id 2,
                    ' vw_proveedores, as the only row saved.
                    gjl.ProjectsGridView.SelectRow(0)
                    gjl.ProjectsGridView.SelectRow(2)
                    gjl.RemoveProjectSimpleButton.PerformClick()
                    Assert.Equal("2", Cells(gjl, "id"))
                    gjl.SaveBarButtonItem.PerformClick()
                End Sub)
        Assert.Equal({"Debe seleccionar un registro.", "Configuración guardada correctamente."}, UI.Messages)
        Assert.Equal("vw_proveedores", CLS_Encryption.Decrypt(Db.Rows("pruebas", "select TableName from GConfigVistas").Cast(Of DataRow).Single()(0)))
    End Sub

    <Fact>
    Public Sub Aceptar_AfterTenViews_NumbersTheNewOneEleven_SoRemovingTheTenthKeepsIt()
        ' Ten configured views take ids 1 to 10, and the capture below gets 11. Grid row 9 is id
        ' 10, so removing it leaves 11 in place.
        Db.ConfigureViews(Enumerable.Range(1, 10).Select(Function(i) "vw_" & i).ToArray())
        OpenGJL(Sub(gjl)
                    Capture(gjl, "localhost", "guardata", "guardata", "externa", "vw_clientes")
                    gjl.OkSimpleButton.PerformClick()
                    gjl.ProjectsGridView.ClearSelection()
                    gjl.ProjectsGridView.SelectRow(9)
                    gjl.RemoveProjectSimpleButton.PerformClick()
                    Assert.Equal("1,2,3,4,5,6,7,8,9,11", Cells(gjl, "id"))
                End Sub)
        Assert.Empty(UI.Messages)
    End Sub

    <Fact>
    Public Sub LoadFieldsConfig_GivesTheFirstBindingFieldsOfTheSettingsFile_WritingTheDefaultWhereThereIsNone()
        ' With no settings file, LoadFieldsConfig is expected to return Nothing and write a
        ' default file.
        File.Delete(xGDC460010.FileConfigName)
        Assert.Null(xGDC460010.LoadFieldsConfig())
        Assert.True(File.Exists(xGDC460010.FileConfigName))
        Dim info As New ZalmeRel.EntityObjects.CLS_ExternalTable_Info With {.BindingFields = New List(Of ZalmeRel.EntityObjects.CLS_ExternalTable_InfoBindingFields) From {
            New ZalmeRel.EntityObjects.CLS_ExternalTable_InfoBindingFields With {.Field = New List(Of ZalmeRel.EntityObjects.CLS_ExternalTable_InfoBindingFieldsField) From {New ZalmeRel.EntityObjects.CLS_ExternalTable_InfoBindingFieldsField With {.FieldName = "UUID", .BindingFieldName = "Folio_Fiscal"}}}}}
        ' The file gets one BindingFields entry holding one field, UUID bound to Folio_Fiscal, and
        ' LoadFieldsConfig is expected to return exactly that field.
        info.SaveToFile(xGDC460010.FileConfigName)
        Assert.Equal("Folio_Fiscal", xGDC460010.LoadFieldsConfig().Single().BindingFieldName)
        File.Delete(xGDC460010.FileConfigName)
    End Sub
End Class
