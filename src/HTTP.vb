' Downloads a file or fetches a URL's text on a worker thread while the calling thread polls a
' flag every 10 ms and pumps Windows messages, so the form stays responsive but each call still
' returns only when the work is done. Module-level fields carry the arguments in and the reply
' out. The worker clears busy or busy2 to release the matching wait loop. A second call started
' from inside DoEvents before the first ends would overwrite these shared fields. HttpGet passes
' its reply through URLDecode, and URLEncode is the matching encoder.
Imports System.Threading

Module HTTP
    ''' <summary>
    ''' Argument and result slots shared between the public functions and their worker threads.
    ''' </summary>
    Private filename, url As String, querystring As Object, result As String

    ''' <summary>
    ''' Blocks the caller until the download thread finishes, while still pumping UI messages, and
    ''' tells whether the file was downloaded.
    ''' </summary>
    Public Function HttpDownload(ByVal u As String, ByVal f As String) As Boolean
        url = u
        filename = f
        ' Set before the thread starts so the wait loop cannot exit before the worker has run.
        busy = True
        downloaded = False
        Dim t As New Threading.ThreadStart(AddressOf asyncDownload)
        Dim thread As New Threading.Thread(t)
        thread.Start()

        ' The loop ends on success or failure, because asyncDownload clears busy after its Try
        ' block either way.
        Do While busy
            Sleep(10)
            System.Windows.Forms.Application.DoEvents()
        Loop
        Return downloaded

    End Function

    Private busy, busy2, downloaded As Boolean

    Private Sub asyncDownload()
        Dim wbClient As System.Net.WebClient = New System.Net.WebClient

        wbClient.Headers.Add("user-agent", "Software RT360iso")

        Try

            wbClient.DownloadFile(url, filename)
            ' Reached only if DownloadFile did not throw, so a failed download leaves the False
            ' set by HttpDownload.
            downloaded = True
        Catch ex As Exception
            MsgBox("Errore durante il download dei files")
        End Try
        busy = False
        Exit Sub

    End Sub

    Public Function HttpGet(ByVal u As String, Optional ByVal Q As String = "") As String

        ' asyncGet always appends "?" plus this value, so the default empty Q yields a URL ending
        ' in a bare "?".
        querystring = Q
        url = u

        busy2 = True
        Dim t As New Threading.ThreadStart(AddressOf asyncGet)
        Dim thread As New Threading.Thread(t)
        thread.Start()

        Do While busy2
            Sleep(10)
            System.Windows.Forms.Application.DoEvents()
        Loop

        Return result
    End Function

    Private Sub asyncGet()
        ' Cleared first so a failed request returns an empty string.
        result = ""
        On Error GoTo error_handler

        Dim wbClient As System.Net.WebClient = New System.Net.WebClient
        Dim wbStream As IO.Stream

        wbClient.Headers.Add("user-agent", "Software RT360iso")

        wbStream = wbClient.OpenRead(url & "?" & querystring)

        Dim sr As IO.StreamReader = New IO.StreamReader(wbStream)

        Dim data As String = sr.ReadToEnd()

        wbStream.Close()
        sr.Close()

        ' "+" becomes a space and each "%XX" becomes one character.
        result = URLDecode(data)

        busy2 = False
' Reached both after an error and by falling through after success, so busy2 is cleared on every
' path.
error_handler:
        If Not wbStream Is Nothing Then wbStream.Close()
        busy2 = False
        Exit Sub
    End Sub

    Public Function URLEncode(ByVal StringToEncode As String,
    Optional ByVal UsePlusRatherThanHexForSpace As Boolean = False) As String
        Dim TempAns As String, CurChr As Integer

        CurChr = 1
        ' Walks 1-based positions: ASCII digits and letters are copied, a space becomes "+" or
        ' "%20", and anything else becomes "%" plus two hex digits, so "a b!" gives "a%20b%21".
        Do Until CurChr - 1 = Len(StringToEncode)
            Select Case Asc(Mid(StringToEncode, CurChr, 1))
                Case 48 To 57, 65 To 90, 97 To 122
                    TempAns = TempAns & Mid(StringToEncode, CurChr, 1)
                Case 32 'Space
                    If UsePlusRatherThanHexForSpace = True Then
                        TempAns = TempAns & "+"
                    Else
                        TempAns = TempAns & "%" & Hex(32)
                    End If
                Case Else
                    ' The "0" prefix pads single-digit codes, so a line feed (10) gives "%0A".
                    TempAns = TempAns & "%" & Right("0" & Hex(Asc(Mid(StringToEncode, CurChr, 1))), 2)
            End Select

            CurChr = CurChr + 1
        Loop
        URLEncode = TempAns
    End Function

    Public Function URLDecode(ByVal StringToDecode As String) As String
        Dim TempAns As String
        Dim CurChr As Integer
        CurChr = 1

        Do Until CurChr - 1 = Len(StringToDecode)
            Select Case Mid(StringToDecode, CurChr, 1)
                Case "+"
                    TempAns = TempAns & " "
                Case "%"
                    ' "%41" yields Chr(&H41) = "A"; skipping two here plus the step below moves
                    ' past the whole escape.
                    TempAns = TempAns & Chr(Val("&h" & Mid(StringToDecode, CurChr + 1, 2)))
                    CurChr = CurChr + 2
                Case Else
                    TempAns = TempAns & Mid(StringToDecode, CurChr, 1)
            End Select
            CurChr = CurChr + 1
        Loop
        URLDecode = TempAns
    End Function


End Module
