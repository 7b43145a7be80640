Imports LORVAVEX.PROCNASA.DataAccess
Imports ZalmeRel.EntityObjects.Multiempresa

Namespace DataLayer.Multiempresa
Public Class CLS_gConfigMultiempresa_DAL
    Inherits CLS_Guardata_DAL

    Function GetAllEntityObject() As List(Of CLS_gConfigMultiempresa_Info)
        Try
            ' The rows come back in whatever order the database gives, since the query has no
            ' order by.
            Return ReadEntities(Of CLS_gConfigMultiempresa_Info)("select RFC, IdProject from gConfigMultiempresa")
        Catch ex As Exception
            Throw New Exception(String.Format("GetAllEntityObject: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>Replaces the whole configuration with List.</summary>
    Sub Save(ByVal List As List(Of CLS_gConfigMultiempresa_Info))
        Try
            ' Everything is deleted first, then each row is inserted with its own command. If an
            ' insert fails, the table keeps only the rows inserted before it, and the error is
            ' rethrown.
            SqlHelper.ExecuteNonQuery("delete from gConfigMultiempresa", ConnectionString)
            For Each Info In List
                ' This entity has no ID property, so nothing is generated, and repeated RFCs are
                ' stored as given.
                Insert("gConfigMultiempresa", Info)
            Next
        Catch ex As Exception
            Throw New Exception(String.Format("Save: {0}", ex.Message))
        End Try
    End Sub
End Class
End Namespace
