' Stand-in for the maker's framework (LORVAVEX.PROCNASA.DataAccess.SqlHelper) and for SQL Server: every
' statement runs on PostgreSQL through Npgsql, after the short ordered list of rewrites below, each one for
' T-SQL that the project really sends. Connection strings keep SQL Server's form (Data Source, Initial
' Catalog, User ID, Password); "server,port" names a port. A table parameter of a stored procedure reaches
' it as an array of the procedure's row type, row by row in column order.
Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports Npgsql

Namespace LORVAVEX.PROCNASA.DataAccess
    Public Class SqlHelper

        Private Const Opts As RegexOptions = RegexOptions.IgnoreCase Or RegexOptions.Singleline
        Private Const SysObjects As String = "(select relname::text as name from pg_class union all select proname::text from pg_proc) sysobjects"

        ''' <summary>T-SQL to PostgreSQL, in order: pattern and replacement.</summary>
        Private Shared ReadOnly Rewrites As String()() = {
            New String() {"\[(\w+)\]", "$1"},
            New String() {"\bdbo\.", ""},
            New String() {"\bnvarchar\b", "varchar"},
            New String() {"\bisnull\(", "coalesce("},
            New String() {"dateadd\(\s*dd\s*,\s*datediff\(\s*dd\s*,\s*0\s*,\s*(?:convert\(\s*varchar\(\d+\)\s*,\s*(?<x>[^()]+?)\s*,\s*120\s*\)|cast\(\s*(?<x>[^()]+?)\s+as\s+date\s*\))\s*\)\s*,\s*0\s*\)", "cast(${x} as date)"},
            New String() {"\bsys\.databases\b", "(select datname as name from pg_database where not datistemplate) databases"},
            New String() {"\binformation_schema\.tables\b", "(select * from information_schema.tables where table_schema not in ('pg_catalog', 'information_schema')) tables"},
            New String() {"\bobject_id\(\s*N?('[^']*')\s*\)", "to_regclass(lower($1))"},
            New String() {"\btype_id\(\s*N?('[^']*')\s*\)", "to_regtype(lower($1))"},
            New String() {"\bsysobjects\s+where\s+name\s*=\s*('(?:[^']|'')*')", SysObjects & " where name = lower($1)"},
            New String() {"^\s*IF\s+EXISTS\s*(\(.*\))\s*BEGIN\s+SELECT\s+1\s+END\s+ELSE\s+BEGIN\s+SELECT\s+0\s+END\s*$", "select case when exists $1 then 1 else 0 end"},
            New String() {"^\s*IF\s+(.+?)\s+begin\s+(.*?)\s+end\b", "do $do$ begin if $1 then $2; end if; end $do$;"},
            New String() {"\bcreate\s+type\s+(\w+)\s+as\s+table\b", "create type $1 as"},
            New String() {",(\s*)\)", "$1)"}
        }

        Public Shared Function Rewrite(ByVal strSQL As String) As String
            For Each rule In Rewrites
                strSQL = Regex.Replace(strSQL, rule(0), rule(1), Opts)
            Next
            Dim proc = Regex.Match(strSQL, "^\s*create\s+proc(?:edure)?\s+(\w+)\s*\(?(.*?)\)?\s+as\s+begin\b(.*)\bend\s*;?\s*$", Opts)
            If Not proc.Success Then Return strSQL

            ' CREATE PROCEDURE name @p type [READONLY], ... AS BEGIN body END: a READONLY (table) parameter
            ' becomes an array of its row type, read in the body through unnest.
            Dim args As New List(Of String)
            Dim body As String = proc.Groups(3).Value
            For Each p As Match In Regex.Matches(proc.Groups(2).Value, "@(\w+)\s+(\w+(?:\s*\([^)]*\))?)(\s+readonly)?", Opts)
                Dim isTable As Boolean = p.Groups(3).Success
                args.Add(p.Groups(1).Value & " " & p.Groups(2).Value & If(isTable, "[]", ""))
                body = Regex.Replace(body, "@" & p.Groups(1).Value & "\b", If(isTable, "unnest(" & p.Groups(1).Value & ")", p.Groups(1).Value), Opts)
            Next
            Return String.Format("create procedure {0}({1}) language plpgsql as $proc$ begin {2} end $proc$", proc.Groups(1).Value, String.Join(", ", args), body)
        End Function

        Public Shared Function BuildSQLConnectionString(ByVal Server As String, ByVal User As String, ByVal Password As String, ByVal DataBase As String) As String
            Dim builder As New DbConnectionStringBuilder()
            builder("Data Source") = Server
            builder("Initial Catalog") = DataBase
            builder("User ID") = User
            builder("Password") = Password
            Return builder.ConnectionString
        End Function

        Private Shared Function OpenConnection(ByVal ConnectionString As String) As NpgsqlConnection
            If String.IsNullOrWhiteSpace(ConnectionString) Then Throw New InvalidOperationException("The ConnectionString property has not been initialized.")
            Dim sql As New DbConnectionStringBuilder() With {.ConnectionString = ConnectionString}
            Dim value = Function(key As String) If(sql.ContainsKey(key), CStr(sql(key)), "")
            Dim server() As String = value("Data Source").Split(","c)
            Dim pg As New NpgsqlConnectionStringBuilder() With {.Host = server(0).Trim, .Database = value("Initial Catalog"), .Username = value("User ID"), .Password = value("Password"), .Timeout = 5}
            If server.Length > 1 Then pg.Port = CInt(server(1))
            Dim connection As New NpgsqlConnection(pg.ConnectionString)
            connection.Open()
            Return connection
        End Function

        Private Shared Function CreateCommand(ByVal connection As NpgsqlConnection, ByVal strSQL As String, ByVal Parameters As Hashtable, ByVal Timeout As Integer) As NpgsqlCommand
            Dim command As New NpgsqlCommand(Rewrite(strSQL), connection) With {.CommandTimeout = Timeout}
            If Parameters IsNot Nothing Then
                For Each item As DictionaryEntry In Parameters
                    command.Parameters.AddWithValue(CStr(item.Key).TrimStart("@"c), If(item.Value, DBNull.Value))
                Next
            End If
            Return command
        End Function

        Public Shared Function ExecuteDatatable(ByVal strSQL As String, ByVal ConnectionString As String) As DataTable
            Return ExecuteDatatable(strSQL, ConnectionString, Nothing, 30)
        End Function

        Public Shared Function ExecuteDatatable(ByVal strSQL As String, ByVal ConnectionString As String, ByVal Timeout As Integer) As DataTable
            Return ExecuteDatatable(strSQL, ConnectionString, Nothing, Timeout)
        End Function

        ''' <summary>Returns the first result set; statements before it that return none still run.</summary>
        Public Shared Function ExecuteDatatable(ByVal strSQL As String, ByVal ConnectionString As String, ByVal Parameters As Hashtable, Optional ByVal Timeout As Integer = 30) As DataTable
            Using connection = OpenConnection(ConnectionString), command = CreateCommand(connection, strSQL, Parameters, Timeout), reader = command.ExecuteReader()
                Do While reader.FieldCount = 0 AndAlso reader.NextResult()
                Loop
                Dim dt As New DataTable()
                If reader.FieldCount > 0 Then dt.Load(reader)
                Return dt
            End Using
        End Function

        Public Shared Function ExecuteNonQuery(ByVal strSQL As String, ByVal ConnectionString As String, Optional ByVal Parameters As Hashtable = Nothing) As Integer
            Using connection = OpenConnection(ConnectionString), command = CreateCommand(connection, strSQL, Parameters, 30)
                Return command.ExecuteNonQuery()
            End Using
        End Function

        Public Shared Function ExecuteScalar(ByVal strSQL As String, ByVal ConnectionString As String, Optional ByVal Parameters As Hashtable = Nothing) As Object
            Using connection = OpenConnection(ConnectionString), command = CreateCommand(connection, strSQL, Parameters, 30)
                Return command.ExecuteScalar()
            End Using
        End Function

        ''' <summary>
        ''' Calls the procedure with the values of Parameters ("@name" to value) matched to its arguments by
        ''' name. A DataTable value goes as an array of the argument's row type.
        ''' </summary>
        Public Shared Function GetTableFromStoredProcedure(ByVal ProcedureName As String, ByVal Parameters As Hashtable, ByVal ConnectionString As String, ByVal Timeout As Integer) As DataTable
            Using connection = OpenConnection(ConnectionString)
                Dim signature As New NpgsqlCommand("select a.n, format_type(a.t, null) from pg_proc p, unnest(p.proargnames, p.proargtypes::oid[]) as a(n, t) where p.proname = lower(@name)", connection)
                signature.Parameters.AddWithValue("name", ProcedureName)
                Dim args As New List(Of String())
                Using reader = signature.ExecuteReader()
                    Do While reader.Read()
                        args.Add(New String() {reader.GetString(0), reader.GetString(1)})
                    Loop
                End Using
                If args.Count = 0 Then Throw New Exception(String.Format("Could not find stored procedure '{0}'.", ProcedureName))

                Dim command As New NpgsqlCommand() With {.Connection = connection, .CommandTimeout = Timeout}
                Dim values As New List(Of String)
                For Each arg In args
                    Dim value As Object = Nothing
                    For Each item As DictionaryEntry In Parameters
                        If String.Equals(CStr(item.Key).TrimStart("@"c), arg(0), StringComparison.OrdinalIgnoreCase) Then value = item.Value
                    Next
                    Dim table = TryCast(value, DataTable)
                    If table Is Nothing Then
                        values.Add(AddParameter(command, value))
                        Continue For
                    End If
                    Dim rowType As String = arg(1).Replace("[]", "")
                    Dim rows As New List(Of String)
                    For Each row As DataRow In table.Rows
                        rows.Add(String.Format("row({0})::{1}", String.Join(", ", row.ItemArray.Select(Function(v) AddParameter(command, v))), rowType))
                    Next
                    values.Add(String.Format("array[{0}]::{1}", String.Join(", ", rows), arg(1)))
                Next
                command.CommandText = String.Format("call {0}({1})", ProcedureName, String.Join(", ", values))
                command.ExecuteNonQuery()
                ' Always an empty table, whatever the procedure selects. On SQL Server, the rows
                ' that a procedure's SELECT returns reach the caller as a result set; here the
                ' procedure is called only for its effects.
                Return New DataTable()
            End Using
        End Function

        Private Shared Function AddParameter(ByVal command As NpgsqlCommand, ByVal value As Object) As String
            Dim name As String = "p" & command.Parameters.Count
            command.Parameters.AddWithValue(name, If(value, DBNull.Value))
            Return "@" & name
        End Function

        Public Shared Function VerifyDatabaseConnection(ByVal ConnectionString As String) As Boolean
            Try
                OpenConnection(ConnectionString).Dispose()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class
End Namespace
