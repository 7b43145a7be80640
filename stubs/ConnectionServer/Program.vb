' Stand-in for the host program's named pipe server "ConnectionServer", to which a program started by the
' host reports its progress (EvteTor's CHKAUTO sends "[PROGRESS]99"). It prints what each client sends,
' one line per connection, until it is stopped.
Imports System.IO
Imports System.IO.Pipes

Module Program
    Sub Main()
        Console.WriteLine("ConnectionServer listening")
        Do
            Using server As New NamedPipeServerStream("ConnectionServer")
                server.WaitForConnection()
                Console.WriteLine(New StreamReader(server, Text.Encoding.ASCII).ReadToEnd())
            End Using
        Loop
    End Sub
End Module
