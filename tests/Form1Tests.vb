Imports RT360

Public Class Form1Tests

    ''' <summary>
    ''' A fresh Form1 starts on port 1 with only Connect and Button5 usable. DoEvents lets pending
    ''' window messages run before the checks.
    ''' </summary>
    <Fact>
    Public Sub Avvio_Form1SiApreConISuoiComandi()
        Using f As New Form1
            f.Show()
            Application.DoEvents()
            Assert.True(f.Visible)
            Assert.Equal(1D, f.NumericUpDown1.Value)
            Assert.True(f.Button1.Enabled And f.Button5.Enabled)
            Assert.False(f.Button2.Enabled Or f.Button3.Enabled Or f.Button4.Enabled)
            Assert.True(f.TextBox3.Multiline)
        End Using
    End Sub

End Class
