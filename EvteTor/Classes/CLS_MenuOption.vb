' Runs the menu action picked by an option key, after pointing the shared connection settings at a
' chosen project. PerformOption first calls VerifySelectedProject, which looks for a "[ProjectId="
' entry in ParameterList. For a positive id it replaces [GLOBAL].CONFIG with that project's
' connection strings before any form opens. The trimmed key then selects a dialog, the
' multi-company setup, or the CHKAUTO pipe check. That check reports to a listening process
' through a named pipe and then ends the process. Helper errors are rewrapped with the method name
' and shown in one message box.
Option Compare Text

Imports System
Imports System.IO.Pipes
Imports System.Text
Imports LORVAVEX.MINETRA.WinForms.Common
Imports LORVAVEX.PROCNASA


Namespace Classes
Public Class CLS_MenuOption
    Inherits BaseMenuOptions
    ''' <summary>
    ''' Pipe name for ChkAuto. With only a name given, the client connects to a pipe on the local
    ''' machine.
    ''' </summary>
    Private Const Server As String = "ConnectionServer"
    Public ExistParam As Boolean = False
    Private namedPipeClientStream As NamedPipeClientStream
    Public Sub New(ByVal MenuOptionKeys As String)
        MyBase.New(MenuOptionKeys)
    End Sub

#Region "Public Methods"

    Public Overrides Sub PerformOption()
        Try
            VerifySelectedProject(ParameterList)
            Select Case OptionKeys.Trim.ToUpper
                Case "GJM"
                    Dim Menu As New Forms.xGDC450010
                    ' Flags are read by position. For example, {"1","0"} sets IsAutomatic, and
                    ' EsMultiEmpresa keeps its default.
                    If Not ParameterList Is Nothing AndAlso m_ParameterList.Count > 0 Then
                        If ParameterList(0) = "1" Then
                            Menu.IsAutomatic = True
                        End If
                        If ParameterList.Count > 1 AndAlso ParameterList(1) = "1" Then
                            Menu.EsMultiEmpresa = True
                        End If
                    End If
                    Menu.ShowDialog()
                Case "GJL"
                    Dim MenuAux As Forms.xGDC460010 = New Forms.xGDC460010
                    MenuAux.ShowDialog()
                Case "GCM"
                    PerformConfigMultiEmpresa()
                Case "CHKAUTO"
                    ChkAuto()
                Case Else
                    ' Reached for any key not listed above. No project or form action follows.
                    MessageBox.Show("Guardata.EXE Opción seleccionada no existe.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Select
        Catch ex As Exception
            MessageBox.Show("CheckAndPerformAppParams :" & ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub
#End Region

#Region "Private methods"
    Private Sub VerifySelectedProject(paramList As List(Of String))
        Try
            If Not paramList Is Nothing AndAlso paramList.Count > 0 Then
                ' Find returns the first entry containing the tag, or Nothing when none matches.
                Dim projectInfo As String = paramList.Find(Function(x) x.Contains("[ProjectId="))
                Dim Id As String = String.Empty
                If Not String.IsNullOrEmpty(projectInfo) Then
                    ' Takes the first run of digits, so "[ProjectId=12]" gives "12". A minus sign
                    ' is never captured.
                    Id = Text.RegularExpressions.Regex.Match(projectInfo, "\d+").Value
                End If
                If Not String.IsNullOrEmpty(Id) AndAlso IsNumeric(Id) Then
                    ' An id of 0 leaves [GLOBAL].CONFIG unchanged.
                    If Convert.ToInt32(Id) > 0 Then
                        Dim ProjectManager As New LORVAVEX.MINETRA.CoreFoundation.Chk_Net.BusinessLayer.CLS_Project
                        Dim projectInfoEntity As LORVAVEX.MINETRA.CoreFoundation.CHK_NET.EntityObjects.CLS_ProjectInfo = ProjectManager.GetProjectFromSys(CInt(Id))
                        If projectInfoEntity Is Nothing Then
                            MessageBox.Show(String.Format("No fue posible encontrar al proyecto [{0}] especificado en el Projects.sys", Id))
                            ' Returns without throwing, so PerformOption still runs the selected
                            ' option with the existing configuration.
                            Exit Sub
                        End If
                        ' CONFIG is replaced first, because the next lines copy values from the
                        ' new object.
                        [GLOBAL].CONFIG = ProjectManager.GetConnectionStringsObject(projectInfoEntity)
                        [GLOBAL].CONFIG.CONN_STRING_SIST = [GLOBAL].CONFIG.EstuderConnectionString
                        [GLOBAL].CONFIG.CONN_STRING_PASS = [GLOBAL].CONFIG.PassConnectionString
                        [GLOBAL].CONFIG.CONN_STRING_BOOK = [GLOBAL].CONFIG.SystemConnectionString
                        [GLOBAL].CONFIG.CLAVE_SISTEMA = My.Resources.SystemName
                        ' This check runs after CONFIG has been replaced. If it fails, the new
                        ' settings stay in place and the exception aborts the option.
                        If Not LORVAVEX.PROCNASA.DataAccess.SqlHelper.VerifyDatabaseConnection([GLOBAL].CONFIG.SystemConnectionString) Then
                            Throw New Exception(String.Format("No fue posible contectarse al proyecto especificado: {0}", Id))
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Rewraps the message only, and PerformOption's handler displays it.
            Throw New Exception(String.Format("VerifySelectedProject: {0}", ex.Message))
        End Try
    End Sub

    Private Sub PerformConfigMultiEmpresa()
        Try
            Dim frm As Forms.xGDC320210 = New Forms.xGDC320210()
            frm.ShowDialog()
        Catch ex As Exception
            Throw New Exception(String.Format("PerformConfigMultiEmpresa: {0}", ex.Message))
        End Try
    End Sub
#End Region

#Region "Pipes"

    Private Sub ChkAuto()
        Try
            'Create the pipeClient and conenct to the named pipe server
            Me.namedPipeClientStream = New NamedPipeClientStream(Server)
            ' Connect with no timeout blocks until a server offers the pipe.
            namedPipeClientStream.Connect()

            ' The one-second pause after reporting 99 gives the reader time before the process
            ' exits in Finally.
            Me.ProgressPercent(99)
            Threading.Thread.Sleep(1000)
        Catch ex As Exception
            Me.SendMessage("[ERROR]:" & ex.Message)
        Finally
            ' Exit runs in Finally, so the process always ends here, whether the message was sent
            ' or the connection failed (exit code 1), and no caller code after PerformOption runs.
            Environment.Exit(If(namedPipeClientStream IsNot Nothing AndAlso namedPipeClientStream.IsConnected, 0, 1))
        End Try
    End Sub

    Private Sub ProgressPercent(ByVal porcentaje As Integer)
        ' Produces text such as "[PROGRESS]99". Nothing separates one message from the next.
        Me.SendMessage("[PROGRESS]" & porcentaje.ToString())
    End Sub

    Private Sub SendMessage(ByVal Message As String)
        ' ASCII encoding turns characters outside its range into '?', for example accented letters
        ' in exception messages.
        Dim msg As Byte() = Encoding.ASCII.GetBytes(Message)
        Me.namedPipeClientStream.Write(msg, 0, msg.Length)
    End Sub

#End Region

End Class
End Namespace
