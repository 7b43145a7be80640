Imports System.Reflection
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess
Imports ZalmeRel.EntityObjects

Namespace DataLayer
''' <summary>
''' Base of Guardata's DALs: the system database of the current project, entities read from rows by
''' column name and written by property name, new ids as max + 1.
''' </summary>
Public MustInherit Class CLS_Guardata_DAL
    ''' <summary>
    ''' Set once in the constructor, so a DAL keeps the connection string it was created with, even
    ''' if [GLOBAL].CONFIG.SystemConnectionString changes later.
    ''' </summary>
    Public Property ConnectionString As String

    Public Sub New()
        Me.ConnectionString = [GLOBAL].CONFIG.SystemConnectionString
    End Sub

    ''' <summary>
    ''' Runs the query and builds one new T per row, setting each property whose name matches a
    ''' column. Columns with no matching property are ignored, and so are NULL cells, which keep the
    ''' property's default (0, Nothing, Date.MinValue). For example, "select ID from gAgrupaciones"
    ''' fills only ID.
    ''' </summary>
    Protected Function ReadEntities(Of T As New)(ByVal strSQL As String, Optional ByVal Parameters As Hashtable = Nothing) As List(Of T)
        Dim list As New List(Of T)
        For Each dr As DataRow In SqlHelper.ExecuteDatatable(strSQL, ConnectionString, Parameters).Rows
            Dim info As New T
            For Each dc As DataColumn In dr.Table.Columns
                ' The match ignores case, so a column named "idproject" fills the property
                ' IdProject.
                Dim pi As PropertyInfo = GetType(T).GetProperty(dc.ColumnName, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                ' ChangeType converts the cell to the property's type, for example a decimal
                ' column into an Integer property. A value that cannot be converted throws and
                ' ends the whole read.
                If pi IsNot Nothing AndAlso Not IsDBNull(dr(dc)) Then pi.SetValue(info, Convert.ChangeType(dr(dc), pi.PropertyType))
            Next
            list.Add(info)
        Next
        Return list
    End Function

    ''' <summary>Inserts every property of Info as the column of the same name; an ID property gets max(ID) + 1, which is returned.</summary>
    Protected Function Insert(ByVal TableName As String, ByVal Info As Object) As Integer
        Dim ht As New Hashtable
        Dim props As PropertyInfo() = Info.GetType().GetProperties()
        Dim id As Integer = 0
        ' Only a property named exactly "ID" gets a generated key. Types without one, such as
        ' CLS_gConfigMultiempresa_Info, get nothing generated and the method returns 0.
        Dim idProperty As PropertyInfo = props.FirstOrDefault(Function(p) p.Name = "ID")
        If idProperty IsNot Nothing Then
            ' For example, a table with IDs 3 and 7 gives 8; an empty table gives coalesce(null,
            ' 0) + 1 = 1. The new key is written back into Info before the values are collected.
            id = CInt(SqlHelper.ExecuteScalar(String.Format("select coalesce(max(ID), 0) + 1 from {0}", TableName), ConnectionString))
            idProperty.SetValue(Info, id)
        End If
        ' Every public property becomes a column and a parameter, so each one needs a column of
        ' the same name in TableName.
        For Each pi As PropertyInfo In props
            ht.Add("@" & pi.Name, pi.GetValue(Info))
        Next
        ' The column list and the parameter list are built from the same props array, so they line
        ' up. For CLS_BitacoraInfo this gives "insert into gBitacora (ID, IdgMaestra, Message)
        ' values (@ID, @IdgMaestra, @Message)".
        SqlHelper.ExecuteNonQuery(String.Format("insert into {0} ({1}) values ({2})", TableName, String.Join(", ", props.Select(Function(p) p.Name)), String.Join(", ", props.Select(Function(p) "@" & p.Name))), ConnectionString, ht)
        Return id
    End Function
End Class

Public Class CLS_gMaestraDAL
    Inherits CLS_Guardata_DAL

    Function GetEntityObjectsByUUID(ByVal UUID As String) As CLS_gMaestraInfo
        Try
            ' Both sides are upper-cased, so the match ignores case. No match gives Nothing, and
            ' several matches give the first row.
            Return ReadEntities(Of CLS_gMaestraInfo)("select * from gMaestra where upper(UUID) = upper(@UUID)", New Hashtable From {{"@UUID", UUID}}).FirstOrDefault()
        Catch ex As Exception
            ' The original exception survives only as text in the new message, prefixed with the
            ' method name.
            Throw New Exception(String.Format("GetEntityObjectsByUUID: {0}", ex.Message))
        End Try
    End Function

    Function Save(ByVal Info As CLS_gMaestraInfo) As Integer
        Try
            Return Insert("gMaestra", Info)
        Catch ex As Exception
            Throw New Exception(String.Format("Save: {0}", ex.Message))
        End Try
    End Function
End Class

Public Class CLS_ComprobanteDAL
    Inherits CLS_Guardata_DAL

    Function GetEntityObject(ByVal IdgMaestra As Integer) As CLS_gComprobanteInfo
        Try
            ' Returns the first comprobante of the master, or Nothing when it has none.
            Return ReadEntities(Of CLS_gComprobanteInfo)("select * from gComprobante where IdgMaestra = @IdgMaestra", New Hashtable From {{"@IdgMaestra", IdgMaestra}}).FirstOrDefault()
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
        End Try
    End Function

    Function SaveLayout(ByVal Info As CLS_gComprobanteInfo) As Integer
        Try
            ' ID is generated by Insert; IdgMaestra must already be set by the caller.
            Return Insert("gComprobante", Info)
        Catch ex As Exception
            Throw New Exception(String.Format("SaveLayout: {0}", ex.Message))
        End Try
    End Function
End Class

Public Class CLS_BitacoraDAL
    Inherits CLS_Guardata_DAL

    Function Save(ByVal Info As CLS_BitacoraInfo) As Integer
        Try
            Return Insert("gBitacora", Info)
        Catch ex As Exception
            Throw New Exception(String.Format("Save: {0}", ex.Message))
        End Try
    End Function
End Class

Public Class CLS_AgrupacionesDAL
    Inherits CLS_Guardata_DAL

    ''' <summary>The "Sin Clasificar" grouping of an origin and a type, compared without case.</summary>
    Function GetAgrupacionSinClasificar(ByVal Origen As String, ByVal TipoComprobante As String) As CLS_AgrupacionesInfo
        Try
            ' Only ID is selected, so the result has only ID filled, or is Nothing when no such
            ' grouping exists.
            Return ReadEntities(Of CLS_AgrupacionesInfo)("select ID from gAgrupaciones where upper(Nombre) = 'SIN CLASIFICAR' and upper(Origen) = upper(@Origen) and upper(TipoComprobante) = upper(@TipoComprobante)",
                                                          New Hashtable From {{"@Origen", Origen}, {"@TipoComprobante", TipoComprobante}}).FirstOrDefault()
        Catch ex As Exception
            Throw New Exception(String.Format("GetAgrupacionSinClasificar: {0}", ex.Message))
        End Try
    End Function
End Class

Public Class CLS_ComConDAL
    Inherits CLS_Guardata_DAL

    Function GetEntityObjects() As List(Of CLS_CompConInfo)
        Try
            Return ReadEntities(Of CLS_CompConInfo)("select RFC, Conn from gCompCon")
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityObjects: {0}", ex.Message))
        End Try
    End Function
End Class
End Namespace
