Module Crypto

    ''' <summary>
    ''' Each file byte is the plain byte plus the key's byte at the same place, modulo 256, the key
    ''' repeated.
    ''' </summary>
    Public Function Decrypt(ByVal Data As String, ByVal Key As String) As String
        Dim i As Integer
        Decrypt = ""
        For i = 1 To Len(Data)
            Decrypt &= Chr((Asc(Mid(Data, i, 1)) - Asc(Mid(Key, ((i - 1) Mod Len(Key)) + 1, 1)) + 256) Mod 256)
        Next
    End Function

End Module
