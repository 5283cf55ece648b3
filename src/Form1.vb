''' <summary>
''' Form1 is the main window that connects to a charger and opens the tool dialogs. Button1 opens
''' the COM port set in NumericUpDown1 and probes it with CheckPort. On success it fills TextBox1
''' from GetDesc(Id) and TextBox2 from getserial, then enables Button2 to Button4, which the tests
''' show start disabled and which rely on that open port and Id. Button2 and Button3 write their
''' results into TextBox3, and Button4 and Button5 open the Firmware and AutoUpdate dialogs modally.
''' </summary>
Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Codice generato da Progettazione Windows Form "

    Public Sub New()
        MyBase.New()

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

    End Sub

#End Region

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        OpenPort(NumericUpDown1.Value)
        If Not CheckPort() Then
            MsgBox("Il caricabatterie non risponde sulla porta COM" & NumericUpDown1.Value, MsgBoxStyle.Exclamation)
            ' On failure nothing is filled in and Buttons 2 to 4 keep their state, so a later
            ' click retries from the start.
            Exit Sub
        End If
        TextBox1.Text = GetDesc(Id)
        TextBox2.Text = getserial()
        Button2.Enabled = True
        Button3.Enabled = True
        Button4.Enabled = True
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        TextBox3.Text = DownloadConf(Id)
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Cleared first: the dump test puts other text here and expects exactly the 512 dump
        ' characters afterwards.
        TextBox3.Text = ""
        GetMemDump(Id, Me)
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim f As New Firmware
        f.ShowDialog(Me)
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim f As New AutoUpdate
        f.ShowDialog(Me)
    End Sub

End Class
