''' <summary>
''' The start: the host program runs EvteTor.exe with a menu option and its parameters on the command line,
''' for example "GJM 1 1 [ProjectId=1]".
''' </summary>
Module Program
    Sub Main()
        Application.EnableVisualStyles()
        Dim MenuOption As New Classes.CLS_MenuOption(String.Join(" ", Environment.GetCommandLineArgs().Skip(1)))
        MenuOption.PerformOption()
    End Sub
End Module
