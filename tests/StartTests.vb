Imports System.IO.Pipes

''' <summary>The program's start: EvteTor.exe OPTION [parameters], as the host runs it.</summary>
Public Class StartTests
    <Fact>
    Public Sub ChkAuto_ReportsProgressToTheHostsPipe_AndExits()
        ' The pipe server must exist before the program starts so that the program can connect to
        ' "ConnectionServer". The program runs as a separate process under mono, from the test's
        ' output directory.
        Using server As New NamedPipeServerStream("ConnectionServer")
            Dim program = Process.Start(New ProcessStartInfo("mono", "EvteTor.exe CHKAUTO") With {.UseShellExecute = False, .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory})
            server.WaitForConnection()
            ' ReadToEnd returns only after the program closes its end, so the whole output must be
            ' exactly this one progress message.
            Assert.Equal("[PROGRESS]99", New StreamReader(server).ReadToEnd())
            ' The wait is bounded at 20 seconds so that a hung program fails the test.
            Assert.True(program.WaitForExit(20000))
            Assert.Equal(0, program.ExitCode)
        End Using
    End Sub

    <Fact>
    Public Sub Start_ReportsAnUnknownOption_AProjectNotInTheList_AndAProjectThatDoesNotAnswer()
        UI.Start("xyz")
        Assert.Equal({"Guardata.EXE Opción seleccionada no existe."}, UI.Messages)

        UI.Start("XYZ [ProjectId=9]")
        ' Project 9 is looked up first and reported. The unknown option is then still reported as
        ' a second message.
        Assert.Equal({"No fue posible encontrar al proyecto [9] especificado en el Projects.sys", "Guardata.EXE Opción seleccionada no existe."}, UI.Messages)

        UI.Start("GJL [ProjectId=3]")
        ' Project 3 is in the list but cannot be reached. Single() requires that this be the only
        ' message.
        Assert.StartsWith("CheckAndPerformAppParams :VerifySelectedProject: No fue posible contectarse al proyecto especificado: 3", UI.Messages.Single())
    End Sub
End Class
