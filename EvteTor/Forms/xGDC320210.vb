Imports ZalmeRel.BusinessLayer.Multiempresa
Imports ZalmeRel.EntityObjects.Multiempresa

Namespace Forms
''' <summary>
''' The multi-company configuration: each company's RFC and the project that holds its data, which the
''' automatic multi-company import of xGDC450010 goes through.
''' </summary>
Public Class xGDC320210

    ''' <summary>
    ''' The grid's only data source: Load fills it from the database, Add and Remove change it in
    ''' memory only, and Save writes all of its rows back, so nothing reaches the database before
    ''' Save.
    ''' </summary>
    Private dtconf As DataTable = New DataTable("gConfigMultiempresa")
    Private ConfigBAL As CLS_gConfigMultiempresa_BAL = New CLS_gConfigMultiempresa_BAL()

    Private Sub xGDC320210_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            FormNameBarStaticItem.Caption = Me.Name
            dtconf.Columns.Add("RFC")
            ' IdProject is typed Integer, so rows loaded from the database and rows added from
            ' TryParse hold the same type, which Save reads back into the entity.
            dtconf.Columns.Add("IdProject", GetType(Integer))
            For Each info As CLS_gConfigMultiempresa_Info In ConfigBAL.GetAllEntityObject()
                dtconf.Rows.Add(info.RFC, info.IdProject)
            Next
            ConfigGridControl.DataSource = dtconf
        Catch ex As Exception
            ' A failure while reading skips the grid binding, so the grid stays empty and the form
            ' stays open.
            MessageBox.Show(String.Format("xGDC320210_Load: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub AddSimpleButton_Click(sender As Object, e As EventArgs) Handles AddSimpleButton.Click
        Dim IdProject As Integer
        ' The RFC is checked only for being blank, not for format or repeats, so the same RFC can
        ' be added twice.
        If String.IsNullOrWhiteSpace(RFCTextEdit.Text) Then
            MessageBox.Show("Falta definir el RFC de la compañía.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf Not Integer.TryParse(ProjectIdTextEdit.Text, IdProject) OrElse IdProject <= 0 Then
            MessageBox.Show("Falta definir el proyecto.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ' The RFC is trimmed before it is stored. The project text needs no trim because
            ' Integer.TryParse already accepts surrounding spaces.
            dtconf.Rows.Add(RFCTextEdit.Text.Trim, IdProject)
            RFCTextEdit.Text = String.Empty
            ProjectIdTextEdit.Text = String.Empty
        End If
    End Sub

    Private Sub RemoveSimpleButton_Click(sender As Object, e As EventArgs) Handles RemoveSimpleButton.Click
        If ConfigGridView.SelectedRowsCount > 0 Then
            ' Handles are turned into DataRows and copied with ToList before anything is removed,
            ' because each removal shifts the row indexes that later handles point to.
            For Each row As DataRow In ConfigGridView.GetSelectedRows().Select(Function(handle) dtconf.Rows(handle)).ToList()
                dtconf.Rows.Remove(row)
            Next
        Else
            MessageBox.Show("Debe seleccionar un registro.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub SaveBarButtonItem_ItemClick(sender As Object, e As DevExpress.XtraBars.ItemClickEventArgs) Handles SaveBarButtonItem.ItemClick
        Try
            ' The stored configuration is replaced by exactly these rows, so saving an empty grid
            ' clears it.
            ConfigBAL.Save(dtconf.Rows.Cast(Of DataRow).Select(Function(dr) New CLS_gConfigMultiempresa_Info With {.RFC = dr("RFC"), .IdProject = dr("IdProject")}).ToList())
            MessageBox.Show("Configuración guardada correctamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ' The form closes only on success. After an error it stays open with the edits kept.
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(String.Format("SaveBarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

End Class
End Namespace
