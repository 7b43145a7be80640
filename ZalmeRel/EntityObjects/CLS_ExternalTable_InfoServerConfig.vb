Imports System.Xml.Serialization

Namespace EntityObjects
''' <summary>
''' One external server entry of the settings file. SaveToFile encrypts Server, UserName, Password,
''' DataBaseName and TableName; Id and Key find the entry, CustomField1 = "VARIADO" marks a multi-origin view.
''' </summary>
<Serializable(), XmlType(AnonymousType:=True)>
Public Class CLS_ExternalTable_InfoServerConfig
    Public Property Id As Integer
    Public Property Key As String
    Public Property Server As String
    Public Property UserName As String
    Public Property Password As String
    Public Property DataBaseName As String
    Public Property TableName As String
    Public Property CustomField1 As String
End Class

''' <summary>
''' The field bindings of one server entry (matched by ConfigId and ConfigKey); each Field is written as
''' its own sibling element.
''' </summary>
<Serializable(), XmlType(AnonymousType:=True)>
Public Class CLS_ExternalTable_InfoBindingFields
    Public Property ConfigId As Integer
    Public Property ConfigKey As String
    <XmlElement("Field")>
    Public Property Field As List(Of CLS_ExternalTable_InfoBindingFieldsField)
End Class

''' <summary>Binds a layout field (FieldName) to a column of the external table (BindingFieldName).</summary>
<Serializable(), XmlType(AnonymousType:=True)>
Public Class CLS_ExternalTable_InfoBindingFieldsField
    Public Property FieldName As String
    Public Property BindingFieldName As String
End Class
End Namespace
