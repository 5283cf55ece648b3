''' <summary>Helpers: message boxes, and the stand-ins of stubs/ started as processes.</summary>
Module Aiuti
    Public ReadOnly Stubs As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../stubs"))

    ''' <summary>Runs azione while a timer closes each message box it shows; returns their texts.</summary>
    Function Messaggi(ByVal azione As Action) As List(Of String)
        Dim testi As New List(Of String)
        Using t As New Timer With {.Interval = 50}
            AddHandler t.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                       If f.GetType().Name = "MessageBoxForm" Then
                                           testi.Add(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f))
                                           f.Close()
                                       End If
                                   Next
                               End Sub
            t.Start()
            azione()
        End Using
        Return testi
    End Function

    ''' <summary>Starts a stand-in built in stubs/bin (or another program) in the current folder.</summary>
    Function Avvia(ByVal programma As String, ByVal argomenti As String) As Process
        Dim exe As String = IO.Path.Combine(Stubs, "bin", programma, "net48", programma & ".exe")
        If IO.File.Exists(exe) Then
            Return Process.Start(New ProcessStartInfo("mono", exe & " " & argomenti) With {.UseShellExecute = False})
        End If
        Return Process.Start(New ProcessStartInfo(programma, argomenti) With {.UseShellExecute = False})
    End Function

    ''' <summary>Starts a socat pty pair, linked as COM{porta} and altro in the current folder, and waits for both links.</summary>
    Function Linea(ByVal porta As Integer, ByVal altro As String) As Process
        Linea = Avvia("socat", "pty,raw,echo=0,link=COM" & porta & " pty,raw,echo=0,link=" & altro)
        Dim limite As Date = Now.AddSeconds(10)
        Do Until (IO.File.Exists("COM" & porta) And IO.File.Exists(altro)) Or Now > limite
            Threading.Thread.Sleep(50)
        Loop
    End Function

    Sub Ferma(ByVal p As Process)
        If Not p.HasExited Then p.Kill()
        p.WaitForExit()
    End Sub
End Module

''' <summary>
''' The charger stand-in on a pty pair of its own: the program's end is linked as COM41 in the
''' current folder, where Mono opens "COM41".
''' </summary>
Public Class Caricabatterie
    Implements IDisposable
    Public Const Porta As Integer = 41
    Private ReadOnly socat, charger As Process

    Public Sub New()
        socat = Linea(Porta, "charger41")
        charger = Avvia("Charger", "charger41 " & IO.Path.Combine(Stubs, "charger.txt"))
        Threading.Thread.Sleep(1000)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ferma(charger)
        Ferma(socat)
    End Sub
End Class

''' <summary>
''' A line on COM43 whose far end answers every frame, but each read with another value (1, 2, 1...),
''' so no two reads agree and no written value reads back.
''' </summary>
Public Class LineaDisturbata
    Implements IDisposable
    Public Const Porta As Integer = 43
    Private ReadOnly socat As Process

    Public Sub New()
        socat = Linea(Porta, "disturbo43")
        Dim risposte As New Threading.Thread(AddressOf Rispondi) With {.IsBackground = True}
        risposte.Start()
    End Sub

    Private Sub Rispondi()
        Try
            Dim porta As New IO.FileStream("disturbo43", IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite, 1)
            Dim risposta As New IO.FileStream("disturbo43", IO.FileMode.Open, IO.FileAccess.Write, IO.FileShare.ReadWrite, 1)
            Dim valore As Byte = 1
            Do
                Dim b As Integer = porta.ReadByte()
                If b < 0 Then Exit Do
                Dim f(If(b >= 64, 5, 3)) As Byte
                For i As Integer = 1 To f.Length - 1
                    f(i) = CByte(porta.ReadByte())
                Next
                If b < 64 Then f(3) = valore : valore = 3 - valore
                risposta.Write(f, 0, f.Length)
                risposta.Flush()
            Loop
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ferma(socat)
    End Sub
End Class
