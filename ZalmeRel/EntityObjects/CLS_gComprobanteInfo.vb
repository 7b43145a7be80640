Namespace EntityObjects
''' <summary>The comprobante of a master (table gComprobante).</summary>
Public Class CLS_gComprobanteInfo
    ''' <summary>
    ''' Insert writes every property of this class, so each one must exist as a gComprobante column.
    ''' ID is set to max(ID) + 1 on insert.
    ''' </summary>
    Public Property ID As Integer
    ''' <summary>
    ''' This is the gMaestra.ID of the owning master, the key GetEntityObject searches by.
    ''' </summary>
    Public Property IdgMaestra As Integer
    Public Property UUID As String
    Public Property Serie As String
    Public Property Folio As String
    ''' <summary>
    ''' A NULL date column is skipped by ReadEntities, leaving Date.MinValue.
    ''' </summary>
    Public Property InvoiceDate As Date
    Public Property FechaTimbrado As Date
    Public Property FormaDePago As String
    Public Property CondicionesDePago As String
    ''' <summary>
    ''' Amounts are Decimal; a NULL column reads as 0.
    ''' </summary>
    Public Property Subtotal As Decimal
    Public Property Descuento As Decimal
    Public Property Total As Decimal
    Public Property NoCertificadoSAT As String
    Public Property SelloCFD As String
    Public Property SelloSAT As String
    Public Property EmisorRFC As String
    Public Property EmisorRazonSocial As String
    Public Property EmisorCalle As String
    Public Property EmisorNoExterior As String
    Public Property EmisorColonia As String
    Public Property EmisorMunicipio As String
    Public Property EmisorEstado As String
    Public Property EmisorPais As String
    Public Property EmisorCodigoPostal As String
    Public Property ReceptorRFC As String
    Public Property ReceptorRazonSocial As String
    Public Property ReceptorCalle As String
    Public Property ReceptorNoExterior As String
    Public Property ReceptorColonia As String
    Public Property ReceptorMunicipio As String
    Public Property ReceptorEstado As String
    Public Property ReceptorPais As String
    Public Property ReceptorCodigoPostal As String
End Class

''' <summary>A log entry of the import (table gBitacora).</summary>
Public Class CLS_BitacoraInfo
    ''' <summary>
    ''' ID is generated by Insert; all three properties are written to gBitacora.
    ''' </summary>
    Public Property ID As Integer
    Public Property IdgMaestra As Integer
    Public Property Message As String
End Class

''' <summary>A grouping of masters (table gAgrupaciones).</summary>
Public Class CLS_AgrupacionesInfo
    ''' <summary>
    ''' Only ID is filled, because GetAgrupacionSinClasificar selects only that column.
    ''' </summary>
    Public Property ID As Integer
End Class

''' <summary>A company whose comprobantes go to its own database (table gCompCon).</summary>
Public Class CLS_CompConInfo
    ''' <summary>
    ''' Read by "select RFC, Conn from gCompCon"; a NULL cell leaves Nothing.
    ''' </summary>
    Public Property RFC As String
    Public Property Conn As String
End Class
End Namespace
