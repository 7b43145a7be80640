' Defines a flat record of 44 string properties and a nested FieldName class that holds one string
' constant per property. Each constant's value is spelled exactly like its property. Code that
' needs a field's name as text can use a constant instead of a literal, so renaming a property
' without also renaming its constant breaks that match.
Namespace EntityObjects
''' <summary>
''' Holds no logic: there is no constructor, default or validation, so every property is Nothing
''' until a caller assigns it.
''' </summary>
Public Class CLS_ExternalTableBD_Info

    ''' <summary>
    ''' Every property is typed String, including Subtotal, Iva, Total and TipoDeCambio, so nothing
    ''' here parses or range-checks a value. A value such as "1,234.50" is stored exactly as given,
    ''' and any conversion is left to the code that reads it.
    ''' </summary>
    Public Property Version As String
    Public Property TipoComprobante As String
    Public Property Folio As String
    Public Property Serie As String
    Public Property UUID As String
    Public Property Origen As String
    Public Property FechaTimbrado As String
    Public Property RazonSocialEmisor As String
    Public Property RazonSocialReceptor As String
    Public Property RFCEmisor As String
    Public Property RFCReceptor As String
    Public Property FechaFacturacion As String
    Public Property FormaDePago As String
    Public Property MetodoDePago As String
    Public Property Moneda As String
    Public Property TipoDeCambio As String
    Public Property Subtotal As String
    Public Property Iva As String
    Public Property Total As String
    Public Property Cancelado As String
    Public Property ClaveNomina As String
    Public Property TipoNomina As String
    Public Property PeriodicidadPago As String
    Public Property UsoCFDI As String
    ''' <summary>
    ''' The ten Observaciones slots and the ten ExtraNumerico slots are numbered with two digits, 01
    ''' to 10, and the FieldName constants use the same padding. Building a name as "Observaciones"
    ''' &amp; n.ToString("00") gives "Observaciones03" for n = 3, which matches both the property
    ''' and its constant.
    ''' </summary>
    Public Property Observaciones01 As String
    Public Property Observaciones02 As String
    Public Property Observaciones03 As String
    Public Property Observaciones04 As String
    Public Property Observaciones05 As String
    Public Property Observaciones06 As String
    Public Property Observaciones07 As String
    Public Property Observaciones08 As String
    Public Property Observaciones09 As String
    Public Property Observaciones10 As String
    ''' <summary>
    ''' Like the rest, the ExtraNumerico slots are strings, so nothing stops a non-numeric value
    ''' from being stored in them.
    ''' </summary>
    Public Property ExtraNumerico01 As String
    Public Property ExtraNumerico02 As String
    Public Property ExtraNumerico03 As String
    Public Property ExtraNumerico04 As String
    Public Property ExtraNumerico05 As String
    Public Property ExtraNumerico06 As String
    Public Property ExtraNumerico07 As String
    Public Property ExtraNumerico08 As String
    Public Property ExtraNumerico09 As String
    Public Property ExtraNumerico10 As String

    ''' <summary>
    ''' Serves as a container for constants and has no instance members. Each constant's value
    ''' equals the identifier of the property of the same name, so adding a property needs a
    ''' matching constant here to keep the two lists aligned.
    ''' </summary>
    Public Class FieldName
        Public Const Version As String = "Version"
        Public Const TipoComprobante As String = "TipoComprobante"
        Public Const Folio As String = "Folio"
        Public Const Serie As String = "Serie"
        Public Const UUID As String = "UUID"
        Public Const Origen As String = "Origen"
        Public Const FechaTimbrado As String = "FechaTimbrado"
        Public Const RazonSocialEmisor As String = "RazonSocialEmisor"
        Public Const RazonSocialReceptor As String = "RazonSocialReceptor"
        Public Const RFCEmisor As String = "RFCEmisor"
        Public Const RFCReceptor As String = "RFCReceptor"
        Public Const FechaFacturacion As String = "FechaFacturacion"
        Public Const FormaDePago As String = "FormaDePago"
        Public Const MetodoDePago As String = "MetodoDePago"
        Public Const Moneda As String = "Moneda"
        Public Const TipoDeCambio As String = "TipoDeCambio"
        Public Const Subtotal As String = "Subtotal"
        Public Const Iva As String = "Iva"
        Public Const Total As String = "Total"
        Public Const Cancelado As String = "Cancelado"
        Public Const ClaveNomina As String = "ClaveNomina"
        Public Const TipoNomina As String = "TipoNomina"
        Public Const PeriodicidadPago As String = "PeriodicidadPago"
        Public Const UsoCFDI As String = "UsoCFDI"
        Public Const Observaciones01 As String = "Observaciones01"
        Public Const Observaciones02 As String = "Observaciones02"
        Public Const Observaciones03 As String = "Observaciones03"
        Public Const Observaciones04 As String = "Observaciones04"
        Public Const Observaciones05 As String = "Observaciones05"
        Public Const Observaciones06 As String = "Observaciones06"
        Public Const Observaciones07 As String = "Observaciones07"
        Public Const Observaciones08 As String = "Observaciones08"
        Public Const Observaciones09 As String = "Observaciones09"
        Public Const Observaciones10 As String = "Observaciones10"
        Public Const ExtraNumerico01 As String = "ExtraNumerico01"
        Public Const ExtraNumerico02 As String = "ExtraNumerico02"
        Public Const ExtraNumerico03 As String = "ExtraNumerico03"
        Public Const ExtraNumerico04 As String = "ExtraNumerico04"
        Public Const ExtraNumerico05 As String = "ExtraNumerico05"
        Public Const ExtraNumerico06 As String = "ExtraNumerico06"
        Public Const ExtraNumerico07 As String = "ExtraNumerico07"
        Public Const ExtraNumerico08 As String = "ExtraNumerico08"
        Public Const ExtraNumerico09 As String = "ExtraNumerico09"
        Public Const ExtraNumerico10 As String = "ExtraNumerico10"
    End Class
End Class
End Namespace
