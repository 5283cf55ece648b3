' Stand-in for the maker's update server (not to be had here). It answers RT360's update check and
' serves the files of a folder on 127.0.0.1; RT360 reaches it through http_proxy, so a request
' line may hold the full URL (http://www.updates.example/autoupdate?...) or a plain path.
' Usage: mono UpdateServer.exe PORT VERSION FOLDER
Module UpdateServer
    Sub Main(ByVal args() As String)
        Dim versione As Integer = CInt(args(1))
        Dim cartella As String = args(2)
        Dim ascolto As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, CInt(args(0)))
        ascolto.Start()
        Do
            Using client As Net.Sockets.TcpClient = ascolto.AcceptTcpClient()
                Dim flusso As IO.Stream = client.GetStream()
                Dim lettore As New IO.StreamReader(flusso)
                Dim richiesta() As String = (lettore.ReadLine() & "  ").Split(" "c)
                Do Until String.IsNullOrEmpty(lettore.ReadLine())
                Loop
                Dim percorso As String = Text.RegularExpressions.Regex.Replace(richiesta(1), "^http://[^/]*", "")
                Dim stato As String = "200 OK", corpo() As Byte
                Dim file As String = IO.Path.Combine(cartella, IO.Path.GetFileName(percorso))
                If percorso.StartsWith("/autoupdate?") Then
                    Dim ver As Integer = CInt(Text.RegularExpressions.Regex.Match(percorso, "[?&]ver=(\d+)").Groups(1).Value)
                    Dim risposta As String = "NO UPDATES"
                    If ver < versione Then
                        risposta = String.Join(vbCrLf, "UPDATE AVAILABLE", "http://www.updates.example/autoupdate/rt360update.dat",
                            "Versione " & versione, New IO.FileInfo(IO.Path.Combine(cartella, "rt360update.dat")).Length & " bytes")
                    End If
                    corpo = Text.Encoding.ASCII.GetBytes(risposta)
                ElseIf percorso.StartsWith("/autoupdate/") And IO.File.Exists(file) Then
                    corpo = IO.File.ReadAllBytes(file)
                Else
                    stato = "404 Not Found"
                    corpo = Text.Encoding.ASCII.GetBytes(stato)
                End If
                Dim testata() As Byte = Text.Encoding.ASCII.GetBytes("HTTP/1.0 " & stato & vbCrLf & "Content-Length: " & corpo.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                flusso.Write(testata, 0, testata.Length)
                flusso.Write(corpo, 0, corpo.Length)
            End Using
        Loop
    End Sub
End Module
