Imports System.Reflection
Imports LORVAVEX.PROCNASA.DataAccess
Imports LORVAVEX.PROCNASA.BusinessLayer.CLS_Encryption

''' <summary>The database stand-in of stubs/start-database.sh, as the tests reach it.</summary>
Public Module Db
    Public Function Cs(ByVal Database As String) As String
        Return SqlHelper.BuildSQLConnectionString("localhost", "guardata", "guardata", Database)
    End Function

    Public Sub Exec(ByVal Database As String, ByVal Sql As String)
        SqlHelper.ExecuteNonQuery(Sql, Cs(Database))
    End Sub

    Public Function Rows(ByVal Database As String, ByVal Sql As String) As DataRowCollection
        Return SqlHelper.ExecuteDatatable(Sql, Cs(Database)).Rows
    End Function

    Public Function Scalar(ByVal Database As String, ByVal Sql As String) As Object
        Return SqlHelper.ExecuteScalar(Sql, Cs(Database))
    End Function

    ''' <summary>An external table of the database externa shaped like its sample comprobantes plus an XML column, with one row per value list of Columns.</summary>
    Public Sub ExternalTable(ByVal Name As String, ByVal Columns As String, ParamArray ByVal Values As String())
        Exec("externa", String.Format("drop table if exists {0} cascade; create table {0} (like comprobantes); alter table {0} add XML varchar(100);", Name))
        For Each v In Values
            Exec("externa", String.Format("insert into {0} ({1}) values ({2})", Name, Columns, v))
        Next
    End Sub

    ''' <summary>The external views that GJL would save: the project's GConfigVistas with encrypted values.</summary>
    Public Sub ConfigureViews(ParamArray ByVal Views As String())
        Call New ZalmeRel.BusinessLayer.CLS_InterfazSql_BAL With {.ConnectionString = Cs("pruebas")}.CeateTableConfigVista()
        For i = 0 To Views.Length - 1
            Exec("pruebas", String.Format("insert into GConfigVistas values ('{0}', '{1}', '{2}', '{2}', '{3}', '{4}')", i + 1, Encrypt("localhost"), Encrypt("guardata"), Encrypt("externa"), Encrypt(Views(i))))
        Next
    End Sub

    ''' <summary>The folder of the import's logs, emptied.</summary>
    Public Function LogFolder() As String
        Dim folder = Path.Combine(Directory.GetCurrentDirectory(), "GuardataTMP", "ImportacionBDaGuardata")
        If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Return folder
    End Function

    ''' <summary>Empties Guardata's tables in the project database and sets the company's RFC.</summary>
    Public Sub ResetGuardata(Optional ByVal CompanyRfc As String = "EKU9003173C9")
        Exec("pruebas", "delete from gMaestra; delete from gComprobante; delete from gBitacora; delete from gAgrupaciones; delete from gCompCon; delete from gConfigMultiempresa; delete from eFact_CompanyInfo; drop table if exists GConfigVistas cascade")
        If CompanyRfc IsNot Nothing Then Exec("pruebas", String.Format("insert into eFact_CompanyInfo values ('{0}')", CompanyRfc))
    End Sub
End Module

''' <summary>
''' Drives the screens as a user does: message boxes are answered and what they said is kept in Messages;
''' each form that opens is handed once to the test's script.
''' </summary>
Public Class UI
    Public Shared ReadOnly Messages As New List(Of String)
    Private Shared ReadOnly MessageBoxType As Type = GetType(Form).Assembly.GetType("System.Windows.Forms.MessageBox+MessageBoxForm")

    Public Shared Sub Run(ByVal Action As Action, Optional ByVal OnForm As Action(Of Form) = Nothing, Optional ByVal Answer As DialogResult = DialogResult.OK)
        Messages.Clear()
        Dim seen As New HashSet(Of Form)
        Dim failure As Exception = Nothing
        Dim boxes As New Timer With {.Interval = 30}, forms As New Timer With {.Interval = 60}
        AddHandler boxes.Tick, Sub()
                                   For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.GetType() Is MessageBoxType).ToList()
                                       If seen.Add(f) Then Messages.Add(CStr(MessageBoxType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                                       f.DialogResult = Answer
                                   Next
                               End Sub
        AddHandler forms.Tick, Sub()
                                   For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.GetType() IsNot MessageBoxType AndAlso x.Visible).ToList()
                                       If OnForm Is Nothing OrElse Not seen.Add(f) Then Continue For
                                       Try
                                           OnForm(f)
                                       Catch ex As Exception
                                           failure = If(failure, ex)
                                           f.Close()
                                       End Try
                                   Next
                               End Sub
        boxes.Start() : forms.Start()
        Try
            Action()
        Finally
            boxes.Dispose() : forms.Dispose()
        End Try
        If failure IsNot Nothing Then Throw New Exception(String.Join(" | ", Messages), failure)
    End Sub

    ''' <summary>Starts the program's menu option as the host does (EvteTor.exe CommandLine), in this process.</summary>
    Public Shared Sub Start(ByVal CommandLine As String, Optional ByVal OnForm As Action(Of Form) = Nothing, Optional ByVal Answer As DialogResult = DialogResult.OK)
        Run(Sub() Call New EvteTor.Classes.CLS_MenuOption(CommandLine).PerformOption(), OnForm, Answer)
    End Sub
End Class
