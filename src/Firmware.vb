Option Strict Off
Option Explicit On
Public Class Firmware
    Inherits System.Windows.Forms.Form

#Region " Codice generato da Progettazione Windows Form "

    Public Sub New()
        MyBase.New()

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        'Aggiungere il codice di inizializzazione dopo la chiamata a InitializeComponent

    End Sub

#End Region

    Private Sub Firmware_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        OF1.ShowDialog()
        TextBox1.Text = OF1.FileName


    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Every error is skipped, so the buttons and progress bar at the end are always restored; the
        ' upload stops at the first parameter that is not written.
        On Error Resume Next
        Dim table(,) As Object, checksum As Integer, lines As Object, i As Short, Data As String, version As String, n As Integer, k As Integer = -1
        Dim str As Object

        Button1.Enabled = False
        PB1.Visible = True
        Button2.Enabled = False
        FileOpen(1, TextBox1.Text, OpenMode.Binary)
        Data = InputString(1, LOF(1))
        FileClose(1)
        Data = Crypto.Decrypt(Data, "Fabrikam Devices Ltd.")
        ReDim table(1, 1)
        lines = Split(Data, vbCrLf)
        For i = 0 To UBound(lines)
            str = Split(lines(i), "=")
            If str(0) = "checksum" Then
                checksum = str(1)
                ' Lines after the checksum are neither summed nor uploaded.
                Exit For
            ElseIf str(0) = "versione" Then
                version = str(1)
            Else
                ' The checksum is the sum of all parameter values, e.g. values 10 and 25 need
                ' "checksum=35".
                n += str(1)
                ' Preserve can only resize the last dimension, so parameters grow along the second
                ' index, k counting the parameters alone.
                k += 1
                ReDim Preserve table(1, k)
                table(0, k) = str(0)
                table(1, k) = str(1)
            End If
        Next
        If checksum <> n Or version <> "RT360iso" Then
            MsgBox("Il file selezionato non è valido")
        Else
            ' Value runs from 0 to UBound, so the bar ends full.
            PB1.Maximum = UBound(table, 2)
            For i = 0 To UBound(table, 2)
                If Not SetParam(table(0, i), table(1, i), Id, True) Then Exit For
                PB1.Value = i

            Next
            If i > UBound(table, 2) Then MsgBox("Upload completato")
        End If
        Button1.Enabled = True
        Button2.Enabled = True
        PB1.Visible = False

    End Sub

End Class
