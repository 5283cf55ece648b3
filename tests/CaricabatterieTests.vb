Imports RT360

''' <summary>
''' Connect, configuration, memory dump, parameter writes and the firmware upload against the charger
''' stand-in, through Form1 and the Firmware dialog.
''' </summary>
Public Class CaricabatterieTests
    Implements IClassFixture(Of Caricabatterie)

    ''' <summary>
    ''' Returns the form still open, and the caller disposes it. The port opened by Button1 stays
    ''' open, so tests that dispose the form at once can still call SetParam and GetParam directly.
    ''' </summary>
    Private Shared Function Connetti(ByVal porta As Integer) As Form1
        Connetti = New Form1
        Connetti.Show()
        Connetti.NumericUpDown1.Value = porta
        Connetti.Button1.PerformClick()
    End Function

    <Fact>
    Public Sub Connetti_MostraNomeESeriale()
        Using f As Form1 = Connetti(Caricabatterie.Porta)
            ' The name and serial come from the charger's registers as set by the state file
            ' stubs/charger.txt.
            Assert.Equal("NG3 24V 30A", f.TextBox1.Text)
            Assert.Equal("A1234", f.TextBox2.Text)
            Assert.True(f.Button2.Enabled And f.Button3.Enabled And f.Button4.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Connetti_SenzaCaricabatterie_DaUnMessaggio()
        ' This pty pair has nothing at its far end, so the probe on COM42 gets no answer.
        Dim socat As Process = Linea(42, "vuoto42")
        Try
            Dim f As Form1 = Nothing
            Dim testi As List(Of String) = Messaggi(Sub() f = Connetti(42))
            Assert.Equal({"Il caricabatterie non risponde sulla porta COM42"}, testi)
            Assert.False(CheckPort())
            Assert.Equal("", f.TextBox1.Text & f.TextBox2.Text)
            Assert.False(f.Button2.Enabled)
            f.Dispose()
        Finally
            Ferma(socat)
        End Try
    End Sub

    <Fact>
    Public Sub Configurazione_Legge64Registri()
        Using f As Form1 = Connetti(Caricabatterie.Porta)
            f.Button2.PerformClick()
            ' The expected text is 64 characters, 2+1+1+2+5+37+11+5, one character per register
            ' read.
            Assert.Equal("  " & Chr(200) & "A  A1234" & Space(37) & "NG3 24V 30A" & Space(5), f.TextBox3.Text)
        End Using
    End Sub

    <Fact>
    Public Sub DumpMemoria_Pagine56a63()
        ' delay is lowered to 1 for this test and restored in Finally, so other tests see its
        ' previous value.
        Dim prima As Object = delay
        delay = 1
        Try
            Using f As Form1 = Connetti(Caricabatterie.Porta)
                f.TextBox3.Text = "vecchio"
                f.Button3.PerformClick()
                Dim dump As String = f.TextBox3.Text
                ' 512 characters are 8 pages of 64 bytes. Index 4*64+36 is byte 36 of the fifth
                ' page, and 511 is the last byte.
                Assert.Equal(512, dump.Length)
                Assert.StartsWith("RT360" & Chr(255), dump)
                Assert.Equal(Chr(200), dump(4 * 64 + 36))
                Assert.Equal("Z"c, dump(511))
            End Using
        Finally
            delay = prima
        End Try
    End Sub

    <Fact>
    Public Sub SetParam_ConVerifica_RegistroEValoreOltre127()
        Connetti(Caricabatterie.Porta).Dispose()
        ' 201 is above 127, so this checks that values in the upper half of a byte survive the
        ' write and the read.
        SetParam(NG3.VoltOut, 201, Id, True)
        Assert.Equal(201, GetParam(NG3.VoltOut, Id))
        SetParam(NG3.Timer_Sec, 77, Id)
        Assert.Equal(77, GetParam(NG3.Timer_Sec, Id, 0, True))
    End Sub

    ''' <summary>Writes a .frw: each byte is the plain byte plus the key's byte, modulo 256.</summary>
    Private Shared Function Firmware(ByVal testo As String) As String
        ' This key builds the encoded .frw test files, and Crypto.Decrypt subtracts it again when
        ' the program reads them.
        Const chiave As String = "Fabrikam Devices Ltd."
        Dim dati(Len(testo) - 1) As Byte
        For i As Integer = 0 To dati.Length - 1
            ' The sum wraps modulo 256, the inverse of Decrypt, which adds 256 before taking its
            ' modulo.
            dati(i) = (Asc(testo(i)) + Asc(chiave(i Mod chiave.Length))) Mod 256
        Next
        Firmware = IO.Path.GetTempFileName()
        IO.File.WriteAllBytes(Firmware, dati)
    End Function

    Private Shared Function Carica(ByVal file As String) As List(Of String)
        Using fw As New RT360.Firmware
            fw.Show()
            fw.TextBox1.Text = file
            Carica = Messaggi(Sub() fw.Button2.PerformClick())
            ' Button2 must be usable again after every upload, whether it succeeded or failed.
            Assert.True(fw.Button2.Enabled)
        End Using
    End Function

    <Fact>
    Public Sub CaricaFirmware_ScriveOgniRegistro()
        Connetti(Caricabatterie.Porta).Dispose()
        ' The checksum is the sum of the parameter values: 120+45+210 = 375.
        Dim file As String = Firmware("136=120" & vbCrLf & "137=45" & vbCrLf & "138=210" & vbCrLf & "versione=RT360iso" & vbCrLf & "checksum=375")
        Assert.Equal({"Upload completato"}, Carica(file))
        Assert.Equal(120, GetParam(136, Id))
        Assert.Equal(45, GetParam(137, Id))
        Assert.Equal(210, GetParam(138, Id))
        ' With the version line first, the parameters alone are written: register 0 keeps its value.
        SetParam(0, 3, Id, True)
        ' Here the checksum is just 7, the one parameter's value.
        Assert.Equal({"Upload completato"}, Carica(Firmware("versione=RT360iso" & vbCrLf & "140=7" & vbCrLf & "checksum=7")))
        Assert.Equal(7, GetParam(140, Id))
        Assert.Equal(3, GetParam(0, Id))
    End Sub

    <Fact>
    Public Sub CaricaFirmware_ChecksumOVersioneErrati_NonScriveNulla()
        Connetti(Caricabatterie.Porta).Dispose()
        SetParam(139, 1, Id, True)
        ' The first text has checksum 98 against a sum of 99, and the second names version RT999.
        ' Either must be rejected before any write, so register 139 keeps 1.
        For Each testo As String In {"139=99" & vbCrLf & "versione=RT360iso" & vbCrLf & "checksum=98",
                                     "139=99" & vbCrLf & "versione=RT999" & vbCrLf & "checksum=99"}
            Assert.Equal({"Il file selezionato non è valido"}, Carica(Firmware(testo)))
            Assert.Equal(1, GetParam(139, Id))
        Next
    End Sub

    <Fact>
    Public Sub LineaDisturbata_LetturaVerificataEUploadSiFermano()
        Using l As New LineaDisturbata
            ' The far end answers reads alternately with 1 and 2, so a verified read never agrees
            ' and no write reads back.
            OpenPort(LineaDisturbata.Porta)
            ' A verified read that fails shows its message and then throws InvalidCastException.
            Assert.Equal({"Errore durante la lettura"}, Messaggi(Sub() Assert.Throws(Of InvalidCastException)(Function() GetParam(NG3.Timer_Sec, Id, 0, True))))
            ' The checksum 120 is correct here, so the failure can only come from the write
            ' verification.
            Assert.Equal({"Errore in fase di scrittura"}, Carica(Firmware("136=120" & vbCrLf & "versione=RT360iso" & vbCrLf & "checksum=120")))
        End Using
    End Sub

End Class
