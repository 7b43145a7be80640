' Persists a configuration object holding two lists, ServerConfig entries and BindingFields
' entries, as XML. Serialize and Deserialize convert between the object and an XML string through
' one shared XmlSerializer. SaveToFile and LoadFromFile wrap those calls with file I/O, and they
' pass five connection fields of each ServerConfig item through CLS_Encryption, so the file and
' the in-memory object hold different forms of those values. Overloads taking a ByRef exception
' catch any failure and return False instead of throwing. LoadOrSaveFromFile writes the current
' instance when the file is missing, then reads the file back.
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text
Imports System.Xml


Namespace EntityObjects
''' <summary>
''' XmlRoot gives no element name and an empty namespace, so the root element must be named
''' CLS_ExternalTable_Info with no namespace, or Deserialize fails.
''' </summary>
<Serializable(), _
 System.CodeDom.Compiler.GeneratedCode("xsd", "4.0.30319.33440"), _
 DebuggerStepThrough(), _
 System.ComponentModel.DesignerCategory("code"), _
 XmlType(AnonymousType:=True), _
 XmlRoot([Namespace]:="", IsNullable:=False)> _
Public Class CLS_ExternalTable_Info
    Private serverConfigField As List(Of CLS_ExternalTable_InfoServerConfig)

    Private bindingFieldsField As List(Of CLS_ExternalTable_InfoBindingFields)

    ''' <summary>
    ''' With XmlElement on a list, each item is written as a repeated sibling &lt;ServerConfig&gt;
    ''' element with no wrapping element. An absent list stays Nothing rather than becoming empty.
    ''' </summary>
    <XmlElement("ServerConfig")> _
    Public Property ServerConfig() As List(Of CLS_ExternalTable_InfoServerConfig)
        Get
            Return Me.serverConfigField
        End Get
        Set(ByVal value As List(Of CLS_ExternalTable_InfoServerConfig))
            Me.serverConfigField = value
        End Set
    End Property

    <XmlElement("BindingFields")> _
    Public Property BindingFields() As List(Of CLS_ExternalTable_InfoBindingFields)
        Get
            Return Me.bindingFieldsField
        End Get
        Set(ByVal value As List(Of CLS_ExternalTable_InfoBindingFields))
            Me.bindingFieldsField = value
        End Set
    End Property

    ''' <summary>
    ''' Built on first access and reused by every later call, because constructing an XmlSerializer
    ''' is expensive.
    ''' </summary>
    Private Shared sSerializer As XmlSerializer
    Private Shared ReadOnly Property Serializer As XmlSerializer
        Get
            If sSerializer Is Nothing Then
                sSerializer = New XmlSerializer(GetType(CLS_ExternalTable_Info))
            End If
            Return sSerializer
        End Get
    End Property

    ''' <summary>
    ''' Writes into a MemoryStream through an XmlWriter using the given encoding, rewinds the stream
    ''' and reads it back as text. The StreamReader detects a byte-order mark, so a preamble emitted
    ''' for UTF8 does not appear in the returned string.
    ''' </summary>
    Public Overridable Function Serialize(encoding As Encoding) As String
        Dim reader As StreamReader = Nothing
        Dim memStream As MemoryStream = Nothing
        Try
            memStream = New MemoryStream()
            Dim settings As New XmlWriterSettings
            settings.Encoding = encoding
            Dim xmlOut As XmlWriter = XmlWriter.Create(memStream, settings)
            Serializer.Serialize(xmlOut, Me)
            ' After serializing, the stream position is at the end, so without this seek ReadToEnd
            ' would return an empty string.
            memStream.Seek(0, SeekOrigin.Begin)
            reader = New StreamReader(memStream)
            Return reader.ReadToEnd()
        Finally
            If reader IsNot Nothing Then
                reader.Dispose()
            End If
            If memStream IsNot Nothing Then
                memStream.Dispose()
            End If
        End Try
    End Function

    Public Overridable Function Serialize() As String
        Return Serialize(Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Turns any failure into a False result. On failure obj is left as Nothing and exception holds
    ''' the cause.
    ''' </summary>
    Public Shared Function Deserialize(xml As String, ByRef obj As CLS_ExternalTable_Info, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = DirectCast(Deserialize(xml), CLS_ExternalTable_Info)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function Deserialize(xml As String, ByRef obj As CLS_ExternalTable_Info) As Boolean
        Dim deserializeException As Exception = Nothing
        Return Deserialize(xml, obj, deserializeException)
    End Function

    ''' <summary>
    ''' Throws on malformed XML or on a root element that does not match. It returns Object, so
    ''' callers must cast the result.
    ''' </summary>
    Public Shared Function Deserialize(xml As String) As Object
        Dim xmlStringReader As StringReader = Nothing
        Try
            xmlStringReader = New StringReader(xml)
            Return Serializer.Deserialize(XmlReader.Create(xmlStringReader))
        Finally
            If xmlStringReader IsNot Nothing Then
                xmlStringReader.Dispose()
            End If
        End Try
    End Function

    Public Overridable Function SaveToFile(fileName As String, encoding As Encoding, ByRef exception As Exception) As Boolean
        exception = Nothing
        Try
            SaveToFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Overridable Function SaveToFile(fileName As String, ByRef exception As Exception) As Boolean
        Return SaveToFile(fileName, Encoding.UTF8, exception)
    End Function

    Public Overridable Sub SaveToFile(fileName As String)
        SaveToFile(fileName, Encoding.UTF8)
    End Sub

    ''' <summary>
    ''' The five connection values are encrypted in place, written out, then decrypted again, so the
    ''' caller's object holds plain values before and after a save, whether or not the write succeeds.
    ''' </summary>
    Public Overridable Sub SaveToFile(fileName As String, encoding As Encoding)
        Dim writer As StreamWriter = Nothing
        Try

            ' Runs before Serialize so that the XML carries the transformed values. A Nothing list
            ' is skipped, and so is each Nothing item in it.
            If Me.ServerConfig IsNot Nothing Then
                For Each item In Me.ServerConfig
                    If item IsNot Nothing Then
                        With item
                            .Server = LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(.Server)
                            .UserName = LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(.UserName)
                            .Password = LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(.Password)
                            .DataBaseName = LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(.DataBaseName)
                            .TableName = LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.Encrypt(.TableName)
                        End With
                    End If
                Next
            End If

            Try
            Dim xml As String = Serialize(encoding)
            ' Passing False for append replaces any existing file rather than adding to it.
            writer = New StreamWriter(fileName, False, Encoding.UTF8)
            writer.WriteLine(xml)
            writer.Close()

            Finally
            ' Each field reversed here must mirror a field transformed above. A new connection
            ' field therefore has to be added to both loops and to the loop in LoadFromFile.
            If Me.ServerConfig IsNot Nothing Then
                For Each item In Me.ServerConfig
                    If item IsNot Nothing Then
                        With item
                            .Server = LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(.Server)
                            .UserName = LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(.UserName)
                            .Password = LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(.Password)
                            .DataBaseName = LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(.DataBaseName)
                            .TableName = LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(.TableName)
                        End With
                    End If
                Next
            End If
            End Try

        Finally
            ' Covers the case where WriteLine throws before Close is reached. Disposing a writer
            ' that is already closed does no harm.
            If writer IsNot Nothing Then
                writer.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Catches any read, parse or Decrypt failure. On failure obj is Nothing and exception holds
    ''' the cause.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, encoding As Encoding, ByRef obj As CLS_ExternalTable_Info, ByRef exception As Exception) As Boolean
        exception = Nothing
        obj = Nothing
        Try
            obj = LoadFromFile(fileName, encoding)
            Return True
        Catch ex As Exception
            exception = ex
            Return False
        End Try
    End Function

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As CLS_ExternalTable_Info, ByRef exception As Exception) As Boolean
        Return LoadFromFile(fileName, Encoding.UTF8, obj, exception)
    End Function

    Public Shared Function LoadFromFile(fileName As String, ByRef obj As CLS_ExternalTable_Info) As Boolean
        Dim loadException As Exception = Nothing
        Return LoadFromFile(fileName, obj, loadException)
    End Function

    Public Shared Function LoadFromFile(fileName As String) As CLS_ExternalTable_Info
        Return LoadFromFile(fileName, Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Returns a new instance read from disk, not Me. On a first run with no file, Me is written
    ''' and then read back. When the file already exists, Me's values are ignored and the file's
    ''' contents are returned.
    ''' </summary>
    Public Function LoadOrSaveFromFile(fileName As String) As CLS_ExternalTable_Info

        If Not System.IO.File.Exists(fileName) Then Me.SaveToFile(fileName)

        Return LoadFromFile(fileName)

    End Function

    ''' <summary>
    ''' FileMode.Open throws if the file is missing. The whole file is read as text before
    ''' deserializing, and the streams closed early are disposed again harmlessly in Finally.
    ''' </summary>
    Public Shared Function LoadFromFile(fileName As String, encoding As Encoding) As CLS_ExternalTable_Info
        Dim inputStream As FileStream = Nothing
        Dim sr As StreamReader = Nothing
        Try
            inputStream = New FileStream(fileName, FileMode.Open, FileAccess.Read)
            sr = New StreamReader(inputStream, encoding)
            Dim xml As String = sr.ReadToEnd()
            sr.Close()
            inputStream.Close()

            Dim CLS_ExternalTable_Info_response As CLS_ExternalTable_Info = DirectCast(Deserialize(xml), CLS_ExternalTable_Info)

            If CLS_ExternalTable_Info_response IsNot Nothing AndAlso CLS_ExternalTable_Info_response.ServerConfig IsNot Nothing Then
                ' serverConfigField is the same list that ServerConfig returns. Decrypting in
                ' place means the caller receives plain connection values.
                For Each item In CLS_ExternalTable_Info_response.serverConfigField
                    If item IsNot Nothing Then
                        With item
                            .Server = LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(.Server)
                            .UserName = LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(.UserName)
                            .Password = LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(.Password)
                            .DataBaseName = LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(.DataBaseName)
                            .TableName = LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption.Decrypt(.TableName)
                        End With
                    End If
                Next
            End If

            Return CLS_ExternalTable_Info_response

        Finally
            If inputStream IsNot Nothing Then
                inputStream.Dispose()
            End If
            If sr IsNot Nothing Then
                sr.Dispose()
            End If
        End Try
    End Function

End Class
End Namespace
