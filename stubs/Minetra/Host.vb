' Stand-in for the host program (LORVAVEX.MINETRA) that starts this one: its menu options, the project list
' (read from the Projects.sys settings file beside the program), the company book, the books, the subsets,
' the general configuration of its invoicing satellite, and its licence service, which always refuses.
' The host's tables they read are created by stubs/start-database.sh.
Imports System.IO
Imports System.Xml.Serialization
Imports LORVAVEX.PROCNASA
Imports LORVAVEX.PROCNASA.DataAccess

Namespace LORVAVEX.MINETRA.WinForms.Common
    ''' <summary>A menu option of the host: the command line's first word is the option, the rest its parameters.</summary>
    Public MustInherit Class BaseMenuOptions
        Protected m_ParameterList As List(Of String)

        Public Sub New(ByVal MenuOptionKeys As String)
            Dim words As List(Of String) = If(MenuOptionKeys, "").Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries).ToList()
            OptionKeys = If(words.Count > 0, words(0), "")
            m_ParameterList = words.Skip(1).ToList()
        End Sub

        Public ReadOnly Property OptionKeys As String

        Public ReadOnly Property ParameterList As List(Of String)
            Get
                Return m_ParameterList
            End Get
        End Property

        Public MustOverride Sub PerformOption()
    End Class
End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects
    Public Class CLS_ProjectInfo
        Public Property Id As Integer
        Public Property ConfigurationName As String
        Public Property LicenseSerial As String
        Public Property LicenseObjectId As String
        Public Property EbookServer As String
        Public Property EbookUser As String
        Public Property EbookPassword As String
        Public Property EbookDatabase As String
        Public Property EstuderServer As String
        Public Property EstuderUser As String
        Public Property EstuderPassword As String
        Public Property EstuderDatabase As String
        Public Property PasswordServer As String
        Public Property PasswordUser As String
        Public Property PasswordPassword As String
        Public Property PasswordDatabase As String
    End Class
End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.CHK_NET.BusinessLayer
    Public Class CLS_Project
        Public Shared ProjectsFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Projects.sys")

        ''' <summary>The project with this Id in Projects.sys, or Nothing.</summary>
        Public Function GetProjectFromSys(ByVal Id As Integer) As EntityObjects.CLS_ProjectInfo
            Using reader As New StreamReader(ProjectsFile)
                Dim projects = CType(New XmlSerializer(GetType(List(Of EntityObjects.CLS_ProjectInfo))).Deserialize(reader), List(Of EntityObjects.CLS_ProjectInfo))
                Return projects.Find(Function(x) x.Id = Id)
            End Using
        End Function

        Public Function GetConnectionStringsObject(ByVal Project As EntityObjects.CLS_ProjectInfo) As CLS_Configuration
            Return New CLS_Configuration With {
                .ProjectName = Project.ConfigurationName, .ProjectCode = CStr(Project.Id),
                .LicenseSerial = Project.LicenseSerial, .LicenseObjectId = Project.LicenseObjectId,
                .SystemConnectionString = SqlHelper.BuildSQLConnectionString(Project.EbookServer, Project.EbookUser, Project.EbookPassword, Project.EbookDatabase),
                .EstuderConnectionString = SqlHelper.BuildSQLConnectionString(Project.EstuderServer, Project.EstuderUser, Project.EstuderPassword, Project.EstuderDatabase),
                .PassConnectionString = SqlHelper.BuildSQLConnectionString(Project.PasswordServer, Project.PasswordUser, Project.PasswordPassword, Project.PasswordDatabase)}
        End Function
    End Class
End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.ChkNet.DataAccessLayer
    ''' <summary>The host's licence service: this stand-in always refuses.</summary>
    Public Class CLS_LicenseServiceProxy
        Public Function LicenseServiceActive() As Boolean
            Throw New Exception("El servicio de licencias no está disponible.")
        End Function

        Public Function GetProject(ByVal Id As Integer) As CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo
            Throw New Exception("El servicio de licencias no está disponible.")
        End Function
    End Class
End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects
    Public Class CLS_BookInfo
        Public Property Id As Integer
        Public Property Name As String
    End Class
End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.DefaultBooks
    Public Class CLS_CompaniaInfo
        Public Property Rfc As String
    End Class
End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.EntityObjects.InternalBooks
    Public Class CLS_SubSetInfo
        Public Property Id As Integer
        Public Property Name As String
    End Class
End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer
    Public Class CLS_Book
        Public Function GetBook(ByVal Name As String) As EntityObjects.CLS_BookInfo
            Dim dt = SqlHelper.ExecuteDatatable("select Id, Name from Books where Name = @Name", [GLOBAL].CONFIG.SystemConnectionString, New Hashtable From {{"@Name", Name}})
            If dt.Rows.Count = 0 Then Return Nothing
            Return New EntityObjects.CLS_BookInfo With {.Id = CInt(dt.Rows(0)("Id")), .Name = CStr(dt.Rows(0)("Name"))}
        End Function
    End Class
End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.DefaultBooks
    Public Class CLS_CompaniaBAL
        ''' <summary>The company of the current project (the company book), or Nothing when it has none.</summary>
        Public Function GetCompaniaInfo() As EntityObjects.DefaultBooks.CLS_CompaniaInfo
            Dim dt = SqlHelper.ExecuteDatatable("select Rfc from eFact_CompanyInfo", [GLOBAL].CONFIG.SystemConnectionString)
            If dt.Rows.Count = 0 Then Return Nothing
            Return New EntityObjects.DefaultBooks.CLS_CompaniaInfo With {.Rfc = CStr(dt.Rows(0)("Rfc"))}
        End Function
    End Class
End Namespace

Namespace LORVAVEX.MINETRA.CoreFoundation.eBook.BusinessLayer.InternalBooks
    Public Class CLS_SubSet
        Public Function GetEntityObjectByName(ByVal Name As String) As EntityObjects.InternalBooks.CLS_SubSetInfo
            Dim dt = SqlHelper.ExecuteDatatable("select Id, Name from SubSets where Name = @Name", [GLOBAL].CONFIG.SystemConnectionString, New Hashtable From {{"@Name", Name}})
            If dt.Rows.Count = 0 Then Return Nothing
            Return New EntityObjects.InternalBooks.CLS_SubSetInfo With {.Id = CInt(dt.Rows(0)("Id")), .Name = CStr(dt.Rows(0)("Name"))}
        End Function

        Public Function Save(ByVal Info As EntityObjects.InternalBooks.CLS_SubSetInfo) As Integer
            Dim id As Integer = CInt(SqlHelper.ExecuteScalar("select coalesce(max(Id), 0) + 1 from SubSets", [GLOBAL].CONFIG.SystemConnectionString))
            SqlHelper.ExecuteNonQuery("insert into SubSets (Id, Name) values (@Id, @Name)", [GLOBAL].CONFIG.SystemConnectionString, New Hashtable From {{"@Id", id}, {"@Name", Info.Name}})
            Return id
        End Function
    End Class
End Namespace

Namespace LORVAVEX.MINETRA.WinForms.eBOOK
    ''' <summary>The host's subset viewer; this stand-in shows nothing.</summary>
    Public Class CLS_Subset
        Public Sub PerformSubSet(ByVal SubSetId As Integer, ByVal Parameters As Hashtable, ByVal Modal As Boolean)
        End Sub
    End Class

    ''' <summary>The host's book editor; this stand-in only names the book it was opened on.</summary>
    Public Class xEBC110014
        Inherits Form
        Public Property BookId As Integer

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            Text = String.Format("Book {0}", BookId)
            MyBase.OnLoad(e)
        End Sub
    End Class
End Namespace

Namespace LORVAVEX.MINETRA.Satelites.Facturak.Entity
    Public Class CLS_GeneralConfigInfo
        Public Property TipoFecha As String
    End Class
End Namespace

Namespace LORVAVEX.MINETRA.Satelites.Facturak.Data
    ''' <summary>The general configuration of the invoicing satellite, or Nothing when it has none.</summary>
    Public Class CLS_GeneralConfigDAL
        Public Function GetEntityObjects() As Entity.CLS_GeneralConfigInfo
            Dim dt = SqlHelper.ExecuteDatatable("select TipoFecha from GeneralConfig", [GLOBAL].CONFIG.SystemConnectionString)
            If dt.Rows.Count = 0 Then Return Nothing
            Return New Entity.CLS_GeneralConfigInfo With {.TipoFecha = CStr(dt.Rows(0)("TipoFecha"))}
        End Function
    End Class
End Namespace
