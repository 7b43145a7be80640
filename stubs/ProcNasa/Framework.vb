' Stand-in for the maker's framework (LORVAVEX.PROCNASA): the global configuration, the encryption of the
' settings values, file writing, SQL escaping, and the background-task and splash classes the screens create.
Imports System.IO
Imports System.Security.Cryptography
Imports System.Text

Namespace LORVAVEX.PROCNASA
    ''' <summary>The connection strings and settings of the current project.</summary>
    Public Class CLS_Configuration
        Public Property SystemConnectionString As String
        Public Property EstuderConnectionString As String
        Public Property PassConnectionString As String
        Public Property CONN_STRING_SIST As String
        Public Property CONN_STRING_PASS As String
        Public Property CONN_STRING_BOOK As String
        Public Property CLAVE_SISTEMA As String
        Public Property ProjectName As String
        Public Property ProjectCode As String
        Public Property LicenseSerial As String
        Public Property LicenseObjectId As String
        ''' <summary>Folder under which the programs write their work files: the current folder.</summary>
        Public Property PATH_STRING As String = Directory.GetCurrentDirectory()
    End Class

    Public Class [GLOBAL]
        Public Shared Property CONFIG As New CLS_Configuration
    End Class

    Public Module Funciones
        ''' <summary>Doubles single quotes so the value can stand inside a SQL string literal.</summary>
        Public Function sqlEscape(ByVal Value As String) As String
            Return If(Value, "").Replace("'", "''")
        End Function
    End Module
End Namespace

Namespace LORVAVEX.PROCNASA.BusinessLayer
    ''' <summary>Reversible encryption of text: AES with a fixed key, a random IV in front, as Base64.</summary>
    Public Class CLS_Encryption
        Private Shared ReadOnly Key As Byte() = New Rfc2898DeriveBytes("LORVAVEX.PROCNASA", Encoding.UTF8.GetBytes("CLS_Encryption"), 1000).GetBytes(32)

        Public Shared Function Encrypt(ByVal Text As String) As String
            If String.IsNullOrEmpty(Text) Then Return String.Empty
            Using aes As Aes = Aes.Create()
                aes.Key = Key
                aes.GenerateIV()
                Dim plain As Byte() = Encoding.UTF8.GetBytes(Text)
                Dim cipher As Byte() = aes.CreateEncryptor().TransformFinalBlock(plain, 0, plain.Length)
                Return Convert.ToBase64String(aes.IV.Concat(cipher).ToArray())
            End Using
        End Function

        Public Shared Function Decrypt(ByVal Text As String) As String
            If String.IsNullOrEmpty(Text) Then Return String.Empty
            Dim data As Byte() = Convert.FromBase64String(Text)
            Using aes As Aes = Aes.Create()
                aes.Key = Key
                aes.IV = data.Take(16).ToArray()
                Return Encoding.UTF8.GetString(aes.CreateDecryptor().TransformFinalBlock(data, 16, data.Length - 16))
            End Using
        End Function
    End Class

    Public Class CLS_FileAccess
        ''' <summary>Writes the text as the file's first line, replacing the file.</summary>
        Public Shared Sub WriteTextFile(ByVal FileName As String, ByVal Text As String)
            File.WriteAllText(FileName, Text & Environment.NewLine)
        End Sub
    End Class
End Namespace

Namespace LORVAVEX.PROCNASA.BackgroundTask
    Public Class CLS_BackgroundCallBack
    End Class
End Namespace

Namespace LORVAVEX.PROCNASA.Controls
    ''' <summary>The framework's loading splash; the screens only create it.</summary>
    Public Class CTRL_LoadingSplash
        Public Enum eLoadingType
            Window
        End Enum

        Public Sub New(ByVal Owner As Form, ByVal LoadingType As eLoadingType, ByVal Alignment As DevExpress.Utils.HorzAlignment)
        End Sub
    End Class
End Namespace
