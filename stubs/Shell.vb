' Stand-in for Visual Basic's Shell, which can't start a batch file under Mono (error 53 "File not found"):
' it starts the file as Windows does, through the command interpreter (stubs/cmd.exe), and returns that process's id.
Module ShellStandIn

    Function Shell(ByVal PathName As String) As Integer
        Return Process.Start("cmd.exe", "/c """ & PathName & """").Id
    End Function

End Module
