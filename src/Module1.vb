' Shared state and helpers for talking to a device over an Rs232 port, plus text and file
' utilities. OpenPort must run first to create moRS232. A read request is a 4-byte frame (address
' byte 32 + casa + id, the parameter twice, then zero), and a write request is a 6-byte frame (64
' + casa + id, parameter, value, sent twice). In both cases the last byte of the reply is taken as
' the answer, and casa is 16 when omni is set. GetParam runs its exchange on a worker thread and
' hands values over through private fields. ReadVal, ClearId and outAdd keep "IDnn<name><value>;"
' records in DatiIn and DatiOut.
Option Explicit On
Module Module1
    Public Sub Sleep(ByVal dwMilliseconds As Long)
        Threading.Thread.Sleep(dwMilliseconds)
    End Sub

    Public WithEvents moRS232 As Rs232
    Public Const encStr As String = "Officina Esempio s.a.s."
    Public Const AppName As String = "RT360iso"
    Public lastnome As String
    Public lastemail As String
    Public Const TEST As Boolean = False
    Public Const Id As Integer = 1
    Public omni As Boolean

    Public digits As Windows.Forms.ImageList
    Public DatiOut, DatiOut2, DatiIn As String
    Public Internet As Boolean

    ''' <summary>
    ''' Added to each per-call extra delay before every GetParam request.
    ''' </summary>
    Public delay As Object = 50
    Public Busy As Boolean = False
    Public BusyTimeout As Integer = 0
    Public Turno As Integer = 255

    ''' <summary>
    ''' Reads addresses 0 to 63 as one text. Each byte is requested twice, 120 ms apart, until both
    ''' readings agree. After 10 disagreeing pairs it shows an error and returns the text gathered
    ''' so far.
    ''' </summary>
    Public Function DownloadConf(ByVal id) As String
        Dim j As Integer, prima, secondo As String, conf As String
        Dim casa As Integer

        ' Offset added to the address byte, as in every other request below.
        If omni Then
            casa = 16
        Else
            casa = 0
        End If
       

        For j = 0 To 63
            Dim t As Integer = 10
            Do

                Sleep(120)
                moRS232.Write(Chr(32 + casa + id) & Chr(j) & Chr(j) & Chr(0))
                moRS232.Read(4)
                prima = Right(moRS232.InputStreamString, 1)

                Sleep(120)
                moRS232.Write(Chr(32 + casa + id) & Chr(j) & Chr(j) & Chr(0))
                moRS232.Read(4)
                secondo = Right(moRS232.InputStreamString, 1)

                If prima = secondo Then Exit Do

                t -= 1
                If t = 0 Then
                    MsgBox("Errore durante la lettura")
                    Exit Function
                End If
            Loop

            ' Control bytes below 32 are stored as spaces so the result stays printable.
            If Asc(prima) < 32 Then prima = " "
            conf &= prima
            ' Assigned on every pass so that Exit Function on a read failure returns the partial
            ' text.
            DownloadConf = conf
        Next

    End Function

    ''' <summary>
    ''' Builds a five-character string from the bytes of parameters 6 to 10, read in order.
    ''' </summary>
    Public Function getserial() As String
        getserial = ""
        getserial &= Chr(GetParam(6, Id, delay))
        Application.DoEvents()
        getserial &= Chr(GetParam(7, Id, delay))
        Application.DoEvents()
        getserial &= Chr(GetParam(8, Id, delay))
        Application.DoEvents()
        getserial &= Chr(GetParam(9, Id, delay))
        Application.DoEvents()
        getserial &= Chr(GetParam(10, Id, delay))
        Application.DoEvents()
    End Function

    ''' <summary>
    ''' Sends 0,0,0,170 and returns True only if the last reply byte is 170; otherwise the default
    ''' False is returned.
    ''' </summary>
    Public Function CheckPort() As Boolean
        On Error Resume Next

        moRS232.Write(Chr(0) & Chr(0) & Chr(0) & Chr(170))
        moRS232.Read(4)
        If Asc(Right(moRS232.InputStreamString, 1)) <> 170 Then Exit Function
        CheckPort = True
    End Function

    ''' <summary>
    ''' Copies the arguments into private fields, then starts getdata. It waits in 1 ms steps with
    ''' DoEvents until done is set, and converts result with CInt.
    ''' </summary>
    Public Function GetParam(ByVal param As Integer, ByVal id As Integer, Optional ByVal del As Integer = 0, Optional ByVal sec As Boolean = False) As Integer
        Dim t As New Threading.ThreadStart(AddressOf getdata)
        Dim thread As New Threading.Thread(t)
        result = ""
        argParam = param
        argId = id
        argDel = del
        argSec = sec
        done = False
        thread.Start()
        Do Until done

            Sleep(1)
            Application.DoEvents()

        Loop
        GetParam = CInt(result)

    End Function
    ''' <summary>
    ''' Hand-off slots between GetParam and getdata, so only one GetParam exchange can be in
    ''' progress at a time.
    ''' </summary>
    Private result, argParam, argId, argDel, argSec As Object
    Private done As Boolean

    Private Sub getdata()
        Dim param As Object = argParam
        Dim id As Object = argId
        Dim del As Object = argDel
        Dim sec As Object = argSec
        Dim valore As Integer
        Dim casa As Integer
        Dim t As Integer

        If omni Then
            casa = 16
        Else
            casa = 0
        End If

        On Error Resume Next
        t = 10
        Do

            ' Each request waits delay + del first.
            Sleep(delay + del)
            moRS232.Write(Chr(32 + casa + id) & Chr(param) & Chr(param) & Chr(0))
            moRS232.Read(4)
            valore = Asc(Right(moRS232.InputStreamString, 1))
            ' With sec, a value is accepted only when two consecutive readings match. Each
            ' mismatch adds 30 ms to del, so with delay 50 the waits grow 50, 80, 110 ms. After 10
            ' mismatches it shows an error and sets done.
            If sec Then

                Sleep(delay + del)
                moRS232.Write(Chr(32 + casa + id) & Chr(param) & Chr(param) & Chr(0))
                moRS232.Read(4)
                If valore <> Asc(Right(moRS232.InputStreamString, 1)) Then

                    t -= 1

                    If t = 0 Then MsgBox("Errore durante la lettura") : done = True : Exit Sub

                    del += 30
                Else : Exit Do
                End If
            Else : Exit Do
            End If
        Loop
        result = valore
        done = True
        Exit Sub

    End Sub

    ''' <summary>
    ''' For offsets 56 to 63 it writes the offset into the NG3.DRW parameter, then reads parameters
    ''' 64 to 127 one byte at a time, appending each to fo's textbox3 text.
    ''' </summary>
    Public Function GetMemDump(ByVal id As Integer, ByVal fo As Object) As String
        Dim group As Integer
        Dim offset, casa As Integer
        Dim inps As String
        If omni Then
            casa = 16
        Else
            casa = 0
        End If

        On Error Resume Next
        offset = 56
        Do
            Sleep(200)
            ' The same doubled 6-byte write frame that SetParam uses.
            moRS232.Write(Chr(64 + casa + id) & Chr(NG3.DRW) & Chr(offset) & Chr(64 + casa + id) & Chr(NG3.DRW) & Chr(offset))
            Sleep(200)
            moRS232.Read(6)

            group = 0
            Do


                Sleep(delay)
                moRS232.Write(Chr(32 + casa + id) & Chr(group + 64) & Chr(group + 64) & Chr(0))

                Sleep(delay)
                moRS232.Read(4)
                inps = Right(moRS232.InputStreamString, 1)

                fo.textbox3.text &= inps


                Application.DoEvents()
                group += 1
            Loop Until group = 64
            offset += 1
        Loop Until offset = 64

    End Function

    ''' <summary>
    ''' Reads up to 16 bytes starting at parameter NG3.Nome and stops early at the first zero byte,
    ''' which is not included.
    ''' </summary>
    Public Function GetDesc(id As Integer, Optional del As Integer = 0) As String
        Dim offset As Integer
        Dim casa As Integer

        If omni Then
            casa = 16
        Else
            casa = 0
        End If

        On Error Resume Next
        offset = 0
        Do
            Sleep(delay + del)
            moRS232.Write(Chr(32 + casa + id) & Chr(NG3.Nome + offset) & Chr(NG3.Nome + offset) & Chr(0))
            moRS232.Read(4)
            Dim r As String = Right(moRS232.InputStreamString, 1)
            If Asc(r) = 0 Then Exit Function
            GetDesc &= r
            Application.DoEvents()
            offset += 1
        Loop Until offset = 16

    End Function

    ''' <summary>
    ''' Sends a write frame, waits 120 ms and reads the 6-byte reply. With sec, it reads the value
    ''' back through GetParam with 120 ms of extra delay and retries up to 10 times. It returns
    ''' False after an error message if the value never matches, and True otherwise.
    ''' </summary>
    Public Function SetParam(ByVal param As Integer, ByVal valore As Integer, ByVal id As Integer, Optional ByVal sec As Boolean = False) As Boolean
        Dim i, casa As Integer
        If omni Then
            casa = 16
        Else
            casa = 0
        End If

        On Error Resume Next
        i = 10

        Do
            moRS232.Write(Chr(64 + casa + id) & Chr(param) & Chr(valore) & Chr(64 + casa + id) & Chr(param) & Chr(valore))
            Sleep(120)
            moRS232.Read(6)
            If sec Then
                Dim r As Integer
                r = GetParam(param, id, 120)


                If r = valore Then Exit Do
                i = i - 1
                If i = 0 Then MsgBox("Errore in fase di scrittura", MsgBoxStyle.Critical) : Exit Function
            Else : Exit Do
            End If

        Loop

        Application.DoEvents()
        SetParam = True

    End Function

    ''' <summary>
    ''' Opens the port at 8 data bits, 1 stop bit and no parity, with a default of 2400 baud. The
    ''' timeout is read from the registry value latency, defaulting to 50. Errors are suppressed.
    ''' </summary>
    Public Sub OpenPort(ByVal port As Integer, Optional ByVal br As Integer = 2400)
        On Error Resume Next
        moRS232 = New Rs232
        With moRS232
            .Port = port
            .BaudRate = br
            .DataBit = 8
            .StopBit = Rs232.DataStopBit.StopBit_1
            .Parity = Rs232.DataParity.Parity_None
            .Timeout = Registry.ReadKey("HKEY_CURRENT_USER\Software\RT360iso\latency", 50)
        End With
        moRS232.Open()
        ' Events are turned off, so reads are driven only by the explicit Read calls above.
        moRS232.DisableEvents()
        moRS232.Dtr = False
        moRS232.Rts = False

    End Sub

    Private Sub moRS232_CommEvent(ByVal source As Rs232, ByVal Mask As Rs232.EventMasks) Handles moRS232.CommEvent
        MsgBox("Errore COM")
    End Sub


    ''' <summary>
    ''' The low 6 bits of fondoscala are a multiplier and its magnitude picks the divisor. For
    ''' example, fondoscala 150 gives 150 And 63 = 22; with valore 10 that is 220, and since 150
    ''' &gt; 128 it is divided by 100 to give "2.20". Values of 64 or less are not divided.
    ''' </summary>
    Public Function Analog(ByVal valore As Integer, ByVal fondoscala As Integer, Optional ByVal dec As Integer = 2) As String
        Dim slop As Integer
        Dim risultato As Single
        slop = fondoscala And &H3F
        risultato = slop * valore

        Select Case fondoscala
            Case Is > 192
                risultato /= 1000
            Case Is > 128
                risultato /= 100
            Case Is > 64
                risultato /= 10
        End Select
        Analog = Replace(FormatNumber(risultato, dec, -2, -2, -2), ",", ".")
        ' Keeps the last five characters, so " 2.20" is padded to width 5 and longer text loses
        ' its leftmost characters.
        Analog = Right(" " & Analog, 5)

    End Function

    ''' <summary>
    ''' Loads the embedded bitmaps named Ng3.&lt;code&gt;.bmp for character codes 32 to 123 into a
    ''' 10x16 image list, so the image index equals the character code minus 32.
    ''' </summary>
    Public Sub Carica_Caratteri()
        Dim i As Integer
        digits = New Windows.Forms.ImageList

        digits.ColorDepth = ColorDepth.Depth8Bit
        digits.ImageSize = New System.Drawing.Size(10, 16)
        digits.TransparentColor = Color.Transparent

        digits.Images.Clear()
        For i = 32 To 123
            digits.Images.Add(New Bitmap(Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("Ng3." & i.ToString & ".bmp")))
            Application.DoEvents()
        Next

    End Sub

    ''' <summary>
    ''' Returns the whole file, or Nothing with the exception message in ErrInfo.
    ''' </summary>
    Public Function ReadFile(ByVal FullPath As String,
    Optional ByRef ErrInfo As String = "") As String

        Try
            Dim oReader As New System.IO.StreamReader(FullPath)
            ReadFile = oReader.ReadToEnd
            oReader.Close()

        Catch ex As Exception
            ErrInfo = ex.Message
        End Try
    End Function


    ''' <summary>
    ''' Replaces any existing file. It returns True only if writing and closing both succeed, and
    ''' ErrInfo receives the message otherwise.
    ''' </summary>
    Public Function SaveTextToFile(ByVal strData As String,
    ByVal FullPath As String,
    Optional ByRef ErrInfo As String = "") As Boolean
        Dim bAns As Boolean = False
        Dim objReader As System.IO.StreamWriter
        Try
            objReader = New System.IO.StreamWriter(FullPath)
            objReader.Write(strData)
            objReader.Close()
            bAns = True
        Catch Ex As Exception
            ErrInfo = Ex.Message

        End Try
        Return bAns
    End Function


    ''' <summary>
    ''' Looks for the key "ID" + two-digit id + val and returns the text up to the next ";",
    ''' removing that record from DatiIn. With id 3, val "t" and DatiIn "ID03t25;ID04t7;", it
    ''' returns "25" and leaves "ID04t7;". It returns Nothing when the key is absent.
    ''' </summary>
    Public Function ReadVal(ByVal id As Integer, ByVal val As String) As String
        On Error Resume Next
        Dim s As String
        Dim pos As Short

        Dim sstr As String = "ID" & Right("0" & CStr(id), 2) & val
        pos = InStr(DatiIn, sstr)
        If pos = 0 Then Return Nothing
        s = Mid(DatiIn, pos + Len(sstr))
        Dim v As String = Left(s, InStr(s, ";") - 1)
        DatiIn = Replace(DatiIn, sstr & v & ";", "")


        Return v


    End Function

    Public Sub ClearId(ByVal id As Integer)
        On Error Resume Next
        Dim s As String
        Dim v As String
        Dim pos As Short

        ' Removes one record for this id per pass, until InStr finds none.
        Do

            Dim sstr As String = "ID" & Right("0" & CStr(id), 2)
            pos = InStr(DatiOut, sstr)
            If pos = 0 Then Exit Sub
            s = Mid(DatiOut, pos + Len(sstr))
            v = Left(s, InStr(s, ";") - 1)
            DatiOut = Replace(DatiOut, sstr & v & ";", "")

        Loop
    End Sub

    ''' <summary>
    ''' When nome is given, all earlier records for the id are cleared first and a name record is
    ''' added ahead of the value. For example, outAdd(5, "v", "12", "A") appends "ID05nA;ID05v12;".
    ''' </summary>
    Public Sub outAdd(ByVal id As Integer, ByVal name As String, ByVal val As String, Optional ByVal nome As String = "")
        If nome <> "" Then
            ClearId(id)
            DatiOut &= "ID" & Right("0" & id, 2) & "n" & nome & ";"
        End If
        DatiOut &= "ID" & Right("0" & id, 2) & name & val & ";"
    End Sub


End Module
