Namespace EntityObjects.Multiempresa
''' <summary>A company of the multi-company import (table gConfigMultiempresa) and the project holding its data.</summary>
Public Class CLS_gConfigMultiempresa_Info
    Public Property RFC As String
    Public Property IdProject As Integer
End Class
End Namespace
