' Stand-in for the NG3 charger (a device, not rebuilt here). It sits at the other end of a
' pseudo-terminal pair and answers the frames that RT360's Module1 sends: it holds 256 registers
' and 64 memory pages of 64 bytes (erased, 255, until written), and its id is 1.
' Usage: mono Charger.exe PTY STATE, where STATE holds "register=value" lines, applied as writes.
Module Charger
    Const Id As Integer = 1
    Dim registri(255) As Byte
    Dim pagine(63, 63) As Byte

    ' Registers 64 to 127 are the bytes of the page that register 201 selects.
    Sub Scrivi(ByVal r As Integer, ByVal v As Byte)
        If r >= 64 And r <= 127 Then pagine(registri(201) Mod 64, r - 64) = v Else registri(r) = v
    End Sub

    Function Leggi(ByVal r As Integer) As Byte
        If r >= 64 And r <= 127 Then Return pagine(registri(201) Mod 64, r - 64)
        Return registri(r)
    End Function

    Sub Main(ByVal args() As String)
        ' The memory is erased (255) until written.
        For i As Integer = 0 To pagine.Length - 1
            pagine(i \ 64, i Mod 64) = 255
        Next
        For Each riga As String In IO.File.ReadAllLines(args(1))
            Dim p() As String = riga.Split("="c)
            If p.Length = 2 Then Scrivi(CInt(p(0)), CByte(p(1)))
        Next
        ' One stream each way: Mono's FileStream on a tty writes back what it buffered from reading.
        Dim porta As New IO.FileStream(args(0), IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite, 1)
        Dim risposta As New IO.FileStream(args(0), IO.FileMode.Open, IO.FileAccess.Write, IO.FileShare.ReadWrite, 1)
        Do
            ' The first byte tells the kind: 0 probe, 32 to 63 read, 64 to 127 write (6 bytes).
            Dim b As Integer = porta.ReadByte()
            If b < 0 Then Exit Do
            If b <> 0 And (b < 32 Or b > 127) Then Continue Do
            Dim f(If(b >= 64, 5, 3)) As Byte
            f(0) = CByte(b)
            For i As Integer = 1 To f.Length - 1
                f(i) = CByte(porta.ReadByte())
            Next
            If b = 0 Then
                ' Probe: 0 0 0 170 is answered with itself.
            ElseIf (b And 15) <> Id Then
                Continue Do
            ElseIf b < 64 Then
                f(3) = Leggi(f(1))
            ElseIf f(0) = f(3) And f(1) = f(4) And f(2) = f(5) Then
                Scrivi(f(1), f(2))
            End If
            risposta.Write(f, 0, f.Length)
            risposta.Flush()
        Loop
    End Sub
End Module
