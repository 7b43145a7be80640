Imports EvteTor.Forms
Imports ZalmeRel.BusinessLayer.Multiempresa

''' <summary>GCM, the multi-company configuration (xGDC320210), and GJM 1 1, the automatic multi-company import.</summary>
Public Class MultiempresaTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts from emptied project tables
    ''' and the default company RFC.
    ''' </summary>
    Public Sub New()
        Db.ResetGuardata()
    End Sub

    <Fact>
    Public Sub GCM_AddsAndRemovesCompanies_AndSavesThem()
        UI.Start("GCM [ProjectId=2]", Sub(f)
                                          Dim gcm = DirectCast(f, xGDC320210)
                                          ' Each entry is "RFC project" split on the space. " 3"
                                          ' has an empty RFC and "XAXX010101000 x" has a
                                          ' non-numeric project, so only three rows are added:
                                          ' EKU9003173C9 1, AAA010101AAA 2 and XAXX010101000 4.
                                          For Each company In {"EKU9003173C9 1", "AAA010101AAA 2", " 3", "XAXX010101000 x", "XAXX010101000 4"}
                                              gcm.RFCTextEdit.Text = company.Split(" "c)(0)
                                              gcm.ProjectIdTextEdit.Text = company.Split(" "c)(1)
                                              gcm.AddSimpleButton.PerformClick()
                                          Next
                                          ' The selection is cleared first so that only the row
                                          ' picked next is removed.
                                          gcm.ConfigGridView.ClearSelection()
                                          ' The index is zero-based, so this selects the third
                                          ' row, XAXX010101000 4. The two saved rows checked below
                                          ' show this.
                                          gcm.ConfigGridView.SelectRow(2)
                                          gcm.RemoveSimpleButton.PerformClick()
                                          gcm.SaveBarButtonItem.PerformClick()
                                      End Sub)
        ' Messages keep the order in which the boxes appeared: the two rejected entries in loop
        ' order, then the save.
        Assert.Equal({"Falta definir el RFC de la compañía.", "Falta definir el proyecto.", "Configuración guardada correctamente."}, UI.Messages)
        ' The saved rows are read back through the business layer, not from the grid.
        Assert.Equal({"EKU9003173C9 1", "AAA010101AAA 2"}, New CLS_gConfigMultiempresa_BAL().GetAllEntityObject().Select(Function(c) c.RFC & " " & c.IdProject))

        Dim shown As String = Nothing
        ' The option is reopened to check that the grid loads what was saved. Column 0 holds the
        ' RFC. The script closes the form itself so the run ends.
        UI.Start("GCM [ProjectId=2]", Sub(f)
                                          shown = String.Join(",", DirectCast(f, xGDC320210).ConfigGridControl.Grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value))
                                          f.Close()
                                      End Sub)
        Assert.Equal("EKU9003173C9,AAA010101AAA", shown)
    End Sub

    <Fact>
    Public Sub GJM11_ImportsNothingUnderACompanyWhoseProjectItCannotOpen_WithNoPrompt_AndCloses()
        ' Opening a company's project asks the licence service first, and its stand-in always refuses.
        Db.Exec("pruebas", "insert into gConfigMultiempresa values ('EKU9003173C9', 2), ('AAA010101AAA', 1)")
        ' The project gets a single external view, t_multi.
        Db.ConfigureViews("t_multi")
        ' The dates are taken from today, so the rows keep the same age whenever the test runs.
        Dim fourDaysBack = Date.Today.AddDays(-4)
        Db.ExternalTable("t_multi", GJMTests.Columns,
            GJMTests.Row("M1", "I", "Clientes", "EKU9003173C9", "XAXX010101000", fourDaysBack),
            GJMTests.Row("M2", "I", "Clientes", "AAA010101AAA", "XAXX010101000", fourDaysBack))
        ' The log folder is deleted before the run, so the file checks below see only this run's
        ' files. Single() also requires exactly one Result_ file.
        Dim folder = Db.LogFolder()
        UI.Start("GJM 1 1 [ProjectId=2]")

        Assert.Empty(UI.Messages)
        ' No open forms means the option closed itself without user input.
        Assert.Empty(Application.OpenForms)
        Assert.Empty(Db.Rows("pruebas", "select UUID from gMaestra"))
        Assert.Empty(Directory.GetFiles(folder, "Log_RFC_*"))
        Assert.Equal("Proceso Finalizado.", File.ReadAllText(Directory.GetFiles(folder, "Result_*").Single()).Trim())
    End Sub
End Class
