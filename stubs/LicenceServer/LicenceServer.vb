' Licence server stand-in that always refuses: it listens on 127.0.0.1 at the port given on its command line,
' prints each request's path and query, and answers every request with one line that grants nothing.
Imports System.Net
Imports System.Net.Sockets

Module LicenceServer

    Sub Main(ByVal args() As String)
        'Answer every request with a refusal until the process is ended
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Console.WriteLine("Licence server stand-in on 127.0.0.1:" & args(0) & ", refusing every key")
        Do
            Using client As TcpClient = listener.AcceptTcpClient(), stream As NetworkStream = client.GetStream()
                Dim reader As New IO.StreamReader(stream)
                Dim target As String = reader.ReadLine().Split(" "c)(1)
                Do While reader.ReadLine() <> ""
                Loop
                Console.WriteLine(If(target.StartsWith("/"), target, New Uri(target).PathAndQuery))
                Dim body As String = "refused" & vbLf
                Dim response() As Byte = Text.Encoding.ASCII.GetBytes("HTTP/1.0 200 OK" & vbCrLf & "Content-Type: text/plain" & vbCrLf &
                    "Content-Length: " & body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf & body)
                stream.Write(response, 0, response.Length)
            End Using
        Loop
    End Sub

End Module
