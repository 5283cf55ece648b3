' Stand-in for one member of the Visual Basic run-time, Strings.Format, seen to fail here: Mono's
' run-time gives "00" for Format("2F", "00") and for every other string. As in Visual Basic, a
' string that holds a number is formatted as that number, and any other string comes back as it is.
Module Formato
    Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
        If TypeOf Expression Is String Then
            If Not IsNumeric(Expression) Then Return Expression
            Expression = CDbl(Expression)
        End If
        Return Microsoft.VisualBasic.Strings.Format(Expression, Style)
    End Function
End Module
