Namespace EntityObjects
''' <summary>A master record of Guardata (table gMaestra): one per UUID.</summary>
Public Class CLS_gMaestraInfo
    ''' <summary>
    ''' Generated by Insert as max(ID) + 1 and returned by Save. Every property below is written as
    ''' a gMaestra column of the same name.
    ''' </summary>
    Public Property ID As Integer
    ''' <summary>
    ''' Lookups upper-case both sides, so UUIDs differing only in case find the same master.
    ''' </summary>
    Public Property UUID As String
    Public Property VersionCFDI As String
    Public Property Origen As String
    Public Property TipoComprobante As String
    Public Property Serie As String
    Public Property Folio As String
    ''' <summary>
    ''' A NULL date column leaves Date.MinValue after a read.
    ''' </summary>
    Public Property FechaTimbrado As Date
    Public Property FechaFacturacion As Date
    ''' <summary>
    ''' Matched to a column of the same name, ñ included.
    ''' </summary>
    Public Property Año As Integer
    Public Property Mes As String
    Public Property RazonSocialEmisor As String
    Public Property RazonSocialReceptor As String
    Public Property RFCEmisor As String
    Public Property RFCReceptor As String
    Public Property Moneda As String
    ''' <summary>
    ''' Decimal amounts; NULL columns read as 0.
    ''' </summary>
    Public Property TipoDeCambio As Decimal
    Public Property Subtotal As Decimal
    Public Property Iva As Decimal
    Public Property Total As Decimal
    Public Property Cancelado As String
    Public Property ClaveNomina As String
    Public Property TipoNomina As String
    Public Property FormaDePago As String
    Public Property MetodoDePago As String
    ''' <summary>
    ''' Holds the ID of a gAgrupaciones row, such as the one returned by GetAgrupacionSinClasificar.
    ''' </summary>
    Public Property AgrupacionId As Integer
    Public Property Informacion As String
    ''' <summary>
    ''' Observaciones1 to 10 and ExtraNumerico1 to 10 are all inserted on every save, even when
    ''' empty.
    ''' </summary>
    Public Property Observaciones1 As String
    Public Property Observaciones2 As String
    Public Property Observaciones3 As String
    Public Property Observaciones4 As String
    Public Property Observaciones5 As String
    Public Property Observaciones6 As String
    Public Property Observaciones7 As String
    Public Property Observaciones8 As String
    Public Property Observaciones9 As String
    Public Property Observaciones10 As String
    Public Property ExtraNumerico1 As Decimal
    Public Property ExtraNumerico2 As Decimal
    Public Property ExtraNumerico3 As Decimal
    Public Property ExtraNumerico4 As Decimal
    Public Property ExtraNumerico5 As Decimal
    Public Property ExtraNumerico6 As Decimal
    Public Property ExtraNumerico7 As Decimal
    Public Property ExtraNumerico8 As Decimal
    Public Property ExtraNumerico9 As Decimal
    Public Property ExtraNumerico10 As Decimal
End Class

''' <summary>The observations that go with a master (CLS_InterfazSql_BAL.gMaestraExInfo).</summary>
Public Class CLS_gMaestraObservaciones_Info
End Class
End Namespace
