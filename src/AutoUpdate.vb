Imports System.IO

Public Class AutoUpdate

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Download location taken from the second line of the update server's reply; Button2 uses it
    ''' only after a check reports an available update.
    ''' </summary>
    Dim updateloc As String
    ''' <summary>
    ''' False while a request is running, which slows the progress timer; set to True once it
    ''' returns, so the bar races to 100 and the wait loops can exit.
    ''' </summary>
    Dim endprogress As Boolean

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Button2.Enabled = False
        Label1.Text = "Ricerca aggiornamenti" & vbCrLf & "in corso, attendere...."

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Label1.Text = "Download e installazione in corso...."
        Button2.Enabled = False
        PB1.Value = 0
        Timer1.Enabled = True
        endprogress = False
        ' OrElse skips the updater download if the package download fails, and either failure
        ' re-enables Button2 so the user can retry.
        If Not HTTP.HttpDownload(updateloc, "rt360update.dat") OrElse Not HTTP.HttpDownload("http://www.updates.example/autoupdate/updater.exe", "updater.exe") Then
            Timer1.Enabled = False
            Label1.Text = "Errore durante il download dei files"
            Button2.Enabled = True
            Exit Sub
        End If
        endprogress = True
        ' Pumps messages so Timer1 keeps ticking until the bar is full, giving a visible finish
        ' before the updater starts.
        Do Until PB1.Value = 100
            Application.DoEvents()
        Loop
        Dim cmd As String
        cmd = OttieniPath(Application.ExecutablePath) & "updater.exe"
        ' The updater receives the executable name, the downloaded package file and "rt360" as
        ' arguments, with its own path quoted in case it contains spaces.
        Shell(Chr(34) & cmd & Chr(34) & " RT360.exe rt360update.dat rt360", AppWinStyle.NormalFocus)
    End Sub

    Private Sub AutoUpdate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Label1.Text = "Ricerca aggiornamenti in corso...."
        PB1.Value = 0
        Timer1.Enabled = True
        endprogress = False
        ' The form is shown and painted before the blocking HttpGet call, so the user sees the
        ' message while waiting.
        Me.Show()
        Application.DoEvents()
        Dim webCheck As String
        webCheck = HTTP.HttpGet("http://www.updates.example/autoupdate", "app=RT360iso&ver=100")
        endprogress = True
        Do Until PB1.Value = 100
            Application.DoEvents()
        Loop

        Dim strLines As Object
        strLines = Split(webCheck, vbNewLine)
        If strLines(0) = "NO UPDATES" Then
            Label1.Text = "Nessun aggiornamento disponibile"
            MsgBox("Nessun aggiornamento disponibile")
        ElseIf strLines(0) = "UPDATE AVAILABLE" Then
            Label1.Text = strLines(2) & vbCrLf & strLines(3)
            updateloc = strLines(1)
            Button2.Enabled = True
        Else
            MsgBox("Errore durante la ricerca di aggiornamenti.", MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly)
        End If
        Exit Sub

    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If PB1.Value < 100 Then
            PB1.Value = PB1.Value + 1
        Else : Timer1.Enabled = False
        End If

        Application.DoEvents()
        If endprogress = True Then
            ' Adds one point per tick. While waiting, the interval is 100 + v²/10 ms (350 ms at
            ' 50); after completion it is 101 - v ms (51 ms at 50).
            Timer1.Interval = 101 - PB1.Value
        Else
            Timer1.Interval = CInt(100 + (PB1.Value * PB1.Value / 10))
        End If
    End Sub
    ''' <summary>
    ''' Scans backward for the last separator and returns the text after it, so "C:\app\RT360.exe"
    ''' gives "RT360.exe".
    ''' </summary>
    Function OttieniFilename(ByVal path As String) As String
        On Error Resume Next
        Dim x As Integer, a As String, esito As String
        For x = Len(path) - 1 To 1 Step -1
            If Mid(path, x, 1) = IO.Path.DirectorySeparatorChar Then Exit For
        Next
        a = Mid(path, x)
        esito = Replace(a, IO.Path.DirectorySeparatorChar, "")
        Return esito
    End Function

    Function OttieniPath(ByVal path As String) As String
        On Error Resume Next
        Dim x As String, a As String, esito As String
        x = OttieniFilename(path)
        ' Removing the file name leaves the folder with its trailing separator, so
        ' "C:\app\RT360.exe" gives "C:\app\".
        a = Replace(path, x, "")
        esito = Replace(a, "\\", "")
        Return esito
    End Function
End Class
