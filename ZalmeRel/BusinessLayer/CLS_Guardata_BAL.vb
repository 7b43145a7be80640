Imports ZalmeRel.DataLayer
Imports ZalmeRel.EntityObjects

Namespace BusinessLayer
''' <summary>
''' The destination of the import from external views: each BAL wraps its DAL on the system database of the
''' current project ([GLOBAL].CONFIG.SystemConnectionString when the BAL is created).
''' </summary>
Public Class CLS_gMaestraBAL
    Private m_DAL As New CLS_gMaestraDAL

    ''' <summary>The master of a UUID, compared without case, or Nothing.</summary>
    Public Function GetEntityObjectsByUUID(ByVal UUID As String) As CLS_gMaestraInfo
        Try
            Return m_DAL.GetEntityObjectsByUUID(UUID)
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityObjectsByUUID: {0}", ex.Message))
        End Try
    End Function

    ''' <summary>Saves a new master and returns its ID; the import passes no user and no observations.</summary>
    Public Function Save(ByVal Info As CLS_gMaestraInfo, ByVal Usuario As String, ByVal Observaciones As CLS_gMaestraObservaciones_Info) As Integer
        Try
            Return m_DAL.Save(Info)
        Catch ex As Exception
            Throw New Exception(String.Format("Save: {0}", ex.Message))
        End Try
    End Function
End Class

Public Class CLS_ComprobanteBAL
    Private m_DAL As New CLS_ComprobanteDAL

    Public Function GetEntityObject(ByVal IdgMaestra As Integer) As CLS_gComprobanteInfo
        Try
            Return m_DAL.GetEntityObject(IdgMaestra)
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityObject: {0}", ex.Message))
        End Try
    End Function

    Public Sub SaveLayout(ByVal Info As CLS_gComprobanteInfo)
        Try
            m_DAL.SaveLayout(Info)
        Catch ex As Exception
            Throw New Exception(String.Format("SaveLayout: {0}", ex.Message))
        End Try
    End Sub
End Class

Public Class CLS_BitacoraBAL
    Private m_DAL As New CLS_BitacoraDAL

    Public Sub Save(ByVal Info As CLS_BitacoraInfo)
        Try
            m_DAL.Save(Info)
        Catch ex As Exception
            Throw New Exception(String.Format("Save: {0}", ex.Message))
        End Try
    End Sub
End Class

Public Class CLS_AgrupacionesBAL
    Private m_DAL As New CLS_AgrupacionesDAL

    Public Function GetAgrupacionSinClasificar(ByVal Origen As String, ByVal TipoComprobante As String) As CLS_AgrupacionesInfo
        Try
            Return m_DAL.GetAgrupacionSinClasificar(Origen, TipoComprobante)
        Catch ex As Exception
            Throw New Exception(String.Format("GetAgrupacionSinClasificar: {0}", ex.Message))
        End Try
    End Function
End Class

''' <summary>The companies whose comprobantes go to their own database.</summary>
Public Class CLS_ComConBAL
    Private m_DAL As New CLS_ComConDAL

    Public Function GetEntityObjects() As List(Of CLS_CompConInfo)
        Try
            Return m_DAL.GetEntityObjects()
        Catch ex As Exception
            Throw New Exception(String.Format("GetEntityObjects: {0}", ex.Message))
        End Try
    End Function
End Class
End Namespace
