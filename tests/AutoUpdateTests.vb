Imports RT360

''' <summary>
''' The update search and the download and install against the update server stand-in, reached as
''' through http_proxy. The runner runs from this folder, so the downloads and updater.exe land
''' beside Application.ExecutablePath.
''' </summary>
Public Class AutoUpdateTests
    ''' <summary>
    ''' The UpdateServer program listens on this port of 127.0.0.1. The constructor makes it the
    ''' default proxy for every web request, so the program's http URLs reach it with the full URL
    ''' in the request line.
    ''' </summary>
    Private Const Proxy As Integer = 18090

    Public Sub New()
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("http://127.0.0.1:" & Proxy)
    End Sub

    ' The served folder: rt360update.dat and the updater stand-in.
    Private Shared Function Server(ByVal versione As Integer) As Process
        Dim cartella As String = IO.Path.Combine(IO.Path.GetTempPath(), "rt360server")
        IO.Directory.CreateDirectory(cartella)
        ' The served file gets fresh contents on each call, from the tick count. A copy left over
        ' from an earlier run therefore fails the byte comparison in ScaricaEInstalla.
        IO.File.WriteAllText(IO.Path.Combine(cartella, "rt360update.dat"), "aggiornamento " & Now.Ticks)
        IO.File.Copy(IO.Path.Combine(Stubs, "bin/updater/net48/updater.exe"), IO.Path.Combine(cartella, "updater.exe"), True)
        Server = Avvia("UpdateServer", Proxy & " " & versione & " " & cartella)
        ' There is a fixed wait for the server to start listening before the program contacts it.
        Threading.Thread.Sleep(1500)
    End Function

    Private Shared Function Controlla(ByVal versione As Integer, ByRef testi As List(Of String)) As AutoUpdate
        Dim a As New AutoUpdate
        ' A versione of 0 starts no server, so the search meets a closed port and reports its
        ' error. Otherwise the server answers "UPDATE AVAILABLE" only when the version the program
        ' sends is below versione.
        Dim s As Process = If(versione > 0, Server(versione), Nothing)
        Try
            ' a.Show runs the update search, and Messaggi closes and collects its message boxes.
            ' The server is stopped in Finally even if Show throws.
            testi = Messaggi(Sub() a.Show())
        Finally
            If s IsNot Nothing Then Ferma(s)
        End Try
        Return a
    End Function

    <Fact>
    Public Sub Ricerca_NessunoDisponibileOErrore()
        Dim testi As List(Of String) = Nothing
        ' Server version 100 gives "no updates", while 101 in ScaricaEInstalla gives an update.
        ' Both hold only if the program sends version 100.
        Using a As AutoUpdate = Controlla(100, testi)
            Assert.Equal({"Nessun aggiornamento disponibile"}, testi)
            Assert.Equal("Nessun aggiornamento disponibile", a.Label1.Text)
            Assert.False(a.Button2.Enabled)
        End Using
        Using a As AutoUpdate = Controlla(0, testi)
            Assert.Equal({"Errore durante la ricerca di aggiornamenti."}, testi)
            Assert.False(a.Button2.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ScaricaEInstalla()
        Dim dat As String = IO.Path.Combine(IO.Path.GetTempPath(), "rt360server", "rt360update.dat")
        For Each f As String In {"rt360update.dat", "updater.exe", "updater.log"}
            IO.File.Delete(f)
        Next
        Dim s As Process = Server(101)
        Try
            Using a As New AutoUpdate
                Dim testi As List(Of String) = Messaggi(Sub() a.Show())
                Assert.Empty(testi)
                ' Label1 shows the third and fourth lines of the server's answer: the version and
                ' the size in bytes of the served rt360update.dat.
                Assert.Equal("Versione 101" & vbCrLf & New IO.FileInfo(dat).Length & " bytes", a.Label1.Text)
                Assert.True(a.Button2.Enabled)
                ' A download that fails starts nothing, and the button allows another try.
                Dim updater As String = IO.Path.Combine(IO.Path.GetDirectoryName(dat), "updater.exe")
                ' Without updater.exe in the served folder the server answers 404 for it, so the
                ' download fails partway.
                IO.File.Delete(updater)
                Assert.Equal({"Errore durante il download dei files"}, Messaggi(Sub() a.Button2.PerformClick()))
                Assert.True(a.Button2.Enabled)
                IO.File.Copy(IO.Path.Combine(Stubs, "bin/updater/net48/updater.exe"), updater)
                ' With the updater back in place, the second click downloads both files and starts
                ' the updater.
                a.Button2.PerformClick()
            End Using
        Finally
            Ferma(s)
        End Try
        Assert.Equal(IO.File.ReadAllBytes(dat), IO.File.ReadAllBytes("rt360update.dat"))
        Assert.Equal(IO.File.ReadAllBytes(IO.Path.Combine(Stubs, "bin/updater/net48/updater.exe")), IO.File.ReadAllBytes("updater.exe"))
        ' The updater runs as a separate process, so the test polls for up to 20 seconds until it
        ' has written its log.
        Dim limite As Date = Now.AddSeconds(20)
        Do Until IO.File.Exists("updater.log") Or Now > limite
            Threading.Thread.Sleep(100)
        Loop
        ' The log holds the arguments the updater received: the program's exe name, the downloaded
        ' file and the name "rt360".
        Assert.Equal("RT360.exe rt360update.dat rt360", IO.File.ReadAllText("updater.log"))
    End Sub

End Class
