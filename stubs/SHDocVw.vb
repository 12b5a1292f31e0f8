' Stand-in for Internet Explorer's automation types (SHDocVw), for BridgeMAP's report job under Mono:
' ShellWindows lists the report windows open now, the running stand-in browsers started as iexplore.exe (stubs/iexplore.exe).
Namespace SHDocVw

    Public Class InternetExplorer
        Private ReadOnly ProcessId As Integer
        Public ReadOnly LocationURL As String

        Public Sub New(ByVal ProcessId As Integer, ByVal LocationURL As String)
            Me.ProcessId = ProcessId
            Me.LocationURL = LocationURL
        End Sub

        Public Sub Quit()
            Process.GetProcessById(ProcessId).Kill()
        End Sub
    End Class

    Public Class ShellWindows
        Inherits List(Of InternetExplorer)

        Public Sub New()
            For Each Folder As String In System.IO.Directory.GetDirectories("/proc")
                Try
                    Dim Args() As String = System.IO.File.ReadAllText(Folder & "/cmdline").Split(Chr(0))
                    Dim i As Integer = Array.FindIndex(Args, Function(Arg) Arg.EndsWith("iexplore.exe"))
                    If i >= 0 And i + 1 < Args.Length Then Add(New InternetExplorer(CInt(System.IO.Path.GetFileName(Folder)), Args(i + 1)))
                Catch ex As Exception 'not a process, or it has ended
                End Try
            Next
        End Sub
    End Class

End Namespace
