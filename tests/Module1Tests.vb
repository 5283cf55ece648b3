Imports RT360

Public Class Module1Tests

    <Fact>
    Public Sub Analog_DivideSecondoLaFascia_ETieneCinqueCaratteri()
        ' Every result is five characters: values below 10 get a leading space, as in " 4.00",
        ' while "00.00" keeps its zeros.
        Assert.Equal(" 4.00", Analog(200, 130))
        Assert.Equal("10.00", Analog(5, 2))
        Assert.Equal("12.00", Analog(20, 70))
        Assert.Equal(" 8.00", Analog(1000, 200))
        Assert.Equal("00.00", Analog(1000, 63))
    End Sub

    <Fact>
    Public Sub OutAdd_ClearId_ReadVal()
        DatiOut = ""
        ' The fourth argument adds an "n" entry before the value. Calling outAdd again for id 5
        ' drops its earlier entries and appends the new ones after ID07.
        outAdd(5, "t", "40", "X")
        Assert.Equal("ID05nX;ID05t40;", DatiOut)
        outAdd(7, "v", "1")
        outAdd(5, "t", "41", "Y")
        Assert.Equal("ID07v1;ID05nY;ID05t41;", DatiOut)
        DatiIn = DatiOut
        ' ReadVal returns the value and removes its entry from DatiIn, so a second read of the
        ' same id and letter gives Nothing.
        Assert.Equal("41", ReadVal(5, "t"))
        Assert.Null(ReadVal(5, "t"))
        Assert.Equal("ID07v1;ID05nY;", DatiIn)
    End Sub

    <Fact>
    Public Sub URLEncode_URLDecode()
        ' A space becomes %20, or + when the second argument is True. Chr(233) is encoded as the
        ' single byte %E9.
        Assert.Equal("a%20b%2F%E9", URLEncode("a b/" & Chr(233)))
        Assert.Equal("a+b", URLEncode("a b", True))
        Assert.Equal("a b/" & Chr(233), URLDecode("a+b%2F%E9"))
    End Sub

    <Fact>
    Public Sub ReadFile_SaveTextToFile_EPercorsoErrato()
        Dim file As String = IO.Path.GetTempFileName()
        Dim testo As String = "riga 1" & vbCrLf & "però"
        ' The second line holds a non-ASCII letter, so the round trip also checks the encoding.
        Assert.True(SaveTextToFile(testo, file))
        Assert.Equal(testo, ReadFile(file))
        Dim errore As String = ""
        ' For a missing folder, ReadFile returns Nothing and fills the error text, and
        ' SaveTextToFile returns False.
        Assert.Null(ReadFile("/non/esiste/file.txt", errore))
        Assert.NotEqual("", errore)
        Assert.False(SaveTextToFile(testo, "/non/esiste/file.txt"))
    End Sub

    <Fact>
    Public Sub Registro_ValoriEDefault()
        Const chiave As String = "HKEY_CURRENT_USER\Software\RT360iso\"
        CreateKey(chiave & "prova", "valore")
        CreateIntegerKey(chiave & "numero", 42)
        Assert.Equal("valore", ReadKey(chiave & "prova"))
        ' A value written as an integer reads back as the string "42".
        Assert.Equal("42", ReadKey(chiave & "numero", "0"))
        DeleteKey(chiave & "prova")
        Assert.Equal("predefinito", ReadKey(chiave & "prova", "predefinito"))
    End Sub

    <Fact>
    Public Sub Carica_Caratteri_Carica92Immagini()
        Carica_Caratteri()
        ' Carica_Caratteri must load 92 images into digits.
        Assert.Equal(92, digits.Images.Count)
    End Sub

    <Fact>
    Public Sub Decrypt_SottraeLaChiaveRipetuta()
        ' "a" 97 + "A" 65 = 162, "b" 98 + "B" 66 = 164, 200 + "A" 65 = 265 -> 9 (modulo 256).
        Assert.Equal("ab" & Chr(200), Crypto.Decrypt(Chr(162) & Chr(164) & Chr(9), "AB"))
    End Sub

End Class
