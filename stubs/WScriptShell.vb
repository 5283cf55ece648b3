' Stand-in for the Windows Script Host's "WScript.Shell" object (no COM here): CreateObject finds
' this class by its ProgId. Only RegRead, RegWrite and RegDelete, handing on to
' Microsoft.Win32.Registry (Mono keeps it in files under ~/.mono/registry).

<Runtime.InteropServices.ProgId("WScript.Shell")>
Public Class WScriptShell

    ' "HKEY_CURRENT_USER\Software\App\name": opens Software\App and leaves "name" in Nome.
    Private Function Chiave(ByVal Percorso As String, ByRef Nome As String, ByVal Crea As Boolean) As Microsoft.Win32.RegistryKey
        Dim radice As String = Percorso.Substring(0, Percorso.IndexOf("\"))
        Dim percorsoChiave As String = Percorso.Substring(radice.Length + 1, Percorso.LastIndexOf("\") - radice.Length - 1)
        Dim base As Microsoft.Win32.RegistryKey
        Select Case radice.ToUpperInvariant()
            Case "HKEY_CURRENT_USER", "HKCU" : base = Microsoft.Win32.Registry.CurrentUser
            Case "HKEY_LOCAL_MACHINE", "HKLM" : base = Microsoft.Win32.Registry.LocalMachine
            Case Else : Throw New ArgumentException("Radice del registro non valida: " & Percorso)
        End Select
        Nome = Percorso.Substring(Percorso.LastIndexOf("\") + 1)
        Chiave = If(Crea, base.CreateSubKey(percorsoChiave), base.OpenSubKey(percorsoChiave, True))
        If Chiave Is Nothing Then Throw New ArgumentException("Chiave non trovata: " & Percorso)
    End Function

    Public Function RegRead(ByVal Percorso As String) As Object
        Dim nome As String = ""
        RegRead = Chiave(Percorso, nome, False).GetValue(nome)
        If RegRead Is Nothing Then Throw New ArgumentException("Valore non trovato: " & Percorso)
    End Function

    Public Sub RegWrite(ByVal Percorso As String, ByVal Valore As Object, Optional ByVal Tipo As String = "REG_SZ")
        Dim nome As String = ""
        If Tipo = "REG_DWORD" Then
            Chiave(Percorso, nome, True).SetValue(nome, CInt(Valore), Microsoft.Win32.RegistryValueKind.DWord)
        Else
            Chiave(Percorso, nome, True).SetValue(nome, CStr(Valore), Microsoft.Win32.RegistryValueKind.String)
        End If
    End Sub

    Public Sub RegDelete(ByVal Percorso As String)
        Dim nome As String = ""
        Chiave(Percorso, nome, False).DeleteValue(nome)
    End Sub

End Class
