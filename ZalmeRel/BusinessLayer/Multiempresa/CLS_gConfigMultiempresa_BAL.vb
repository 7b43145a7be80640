Imports ZalmeRel.DataLayer.Multiempresa
Imports ZalmeRel.EntityObjects.Multiempresa
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
Imports LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks

Namespace BusinessLayer.Multiempresa
''' <summary>The companies (RFC and project) that the multi-company import goes through.</summary>
Public Class CLS_gConfigMultiempresa_BAL
    Private m_DAL As New CLS_gConfigMultiempresa_DAL

    Public Function GetAllEntityObject() As List(Of CLS_gConfigMultiempresa_Info)
        Try
            Return m_DAL.GetAllEntityObject()
        Catch ex As Exception
            Throw New Exception(String.Format("GetAllEntityObject: {0}", ex.Message))
        End Try
    End Function

    Public Sub Save(ByVal List As List(Of CLS_gConfigMultiempresa_Info))
        Try
            m_DAL.Save(List)
        Catch ex As Exception
            Throw New Exception(String.Format("Save: {0}", ex.Message))
        End Try
    End Sub
End Class

''' <summary>The log of the multi-company import, as a subset of the host program.</summary>
Public Class CLS_BitacoraMultiempresa_BAL
    Public Const SubSetName As String = "Bitácora Multiempresa"

    ''' <summary>The host's subset of that log, found by its name or created.</summary>
    Public Function GetOrCreateSubsetGenericBitacoraMultiempresa() As CLS_SubSetInfo
        Try
            Dim SubSetDAL As New CLS_SubSet
            Dim Info As CLS_SubSetInfo = SubSetDAL.GetEntityObjectByName(SubSetName)
            If Info Is Nothing Then
                Info = New CLS_SubSetInfo With {.Name = SubSetName}
                Info.Id = SubSetDAL.Save(Info)
            End If
            Return Info
        Catch ex As Exception
            Throw New Exception(String.Format("GetOrCreateSubsetGenericBitacoraMultiempresa: {0}", ex.Message))
        End Try
    End Function
End Class
End Namespace
