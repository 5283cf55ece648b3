' Stand-in for the maker's separate updater program: it writes the arguments it was started with
' into updater.log beside itself, and does nothing else.
Module Updater
    Sub Main(ByVal args() As String)
        IO.File.WriteAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "updater.log"), String.Join(" ", args))
    End Sub
End Module
