''' <summary>
''' Wraps the WScript.Shell COM object to write, read and delete registry entries by full path,
''' making a new shell object per call so the methods share no state.
''' </summary>
Module Registry

    Public Sub CreateKey(ByVal Folder As String, ByVal Value As String)
        ' Errors are swallowed, so a failed write gives the caller no signal.
        On Error Resume Next
        Dim oShell
        oShell = CreateObject("wscript.shell")
        oShell.RegWrite(Folder, Value)
    End Sub

    Public Sub CreateIntegerKey(ByVal Folder As String, ByVal Value As Integer)
        On Error Resume Next
        Dim oShell
        oShell = CreateObject("wscript.shell")
        ' REG_DWORD stores Value as a number; CreateKey passes no type, so it writes a string.
        oShell.RegWrite(Folder, Value, "REG_DWORD")
    End Sub

    Public Function ReadKey(ByVal Value As String, Optional ByVal def As String = "") As String
        On Error Resume Next
        Dim oShell
        oShell = CreateObject("wscript.shell")
        ReadKey = oShell.RegRead(Value)
        ' A failed read leaves ReadKey empty, so a missing value and a stored empty string both
        ' return def.
        If ReadKey = "" Then ReadKey = def
    End Function

    Public Sub DeleteKey(ByVal Value As String)
        On Error Resume Next
        Dim oShell
        oShell = CreateObject("Wscript.Shell")
        oShell.RegDelete(Value)
    End Sub

End Module
