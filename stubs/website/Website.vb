' Stand-in for the website www.transport.example: a small HTTP server on 127.0.0.1 that BridgeMAP reaches through
' its proxy setting (http_proxy). It answers http://www.transport.example/stateaid/bridge/BridgeMAP/<file> with the file
' of that name from its folder (iDate.dat, LATLON.txt, svNum.dat, install.tmp), and any other request with 404.
' Run: mono Website.exe PORT FOLDER
Imports System.Net, System.Net.Sockets

Public Module Server
    Const Site As String = "http://www.transport.example/stateaid/bridge/BridgeMAP/"

    Sub Main(ByVal args() As String)
        Dim Listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        Listener.Start()
        Serve(Listener, args(1))
    End Sub

    Public Sub Serve(ByVal Listener As TcpListener, ByVal Folder As String)
        Do
            Try
                Using Client As TcpClient = Listener.AcceptTcpClient(), Stream As NetworkStream = Client.GetStream()
                    Dim Reader As New System.IO.StreamReader(Stream)
                    Dim Target As String = Reader.ReadLine().Split(" "c)(1) 'GET http://www.transport.example/... HTTP/1.1
                    Do While Reader.ReadLine() <> ""
                    Loop
                    Dim Name As String = If(Target.StartsWith(Site), Target.Substring(Site.Length), "")
                    Dim Content() As Byte = {}
                    Dim Status As String = "404 Not Found"
                    If Name <> "" AndAlso Not Name.Contains("/") AndAlso System.IO.File.Exists(System.IO.Path.Combine(Folder, Name)) Then
                        Content = System.IO.File.ReadAllBytes(System.IO.Path.Combine(Folder, Name))
                        Status = "200 OK"
                    End If
                    Dim Header() As Byte = Text.Encoding.ASCII.GetBytes("HTTP/1.1 " & Status & vbCrLf & "Content-Length: " & Content.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                    Stream.Write(Header, 0, Header.Length)
                    Stream.Write(Content, 0, Content.Length)
                End Using
            Catch ex As Exception
                Console.Error.WriteLine(ex.Message)
            End Try
        Loop
    End Sub
End Module
