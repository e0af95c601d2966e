' Stand-in for XMLPostLogshow.exe, the log viewer of the suite, which is not in this repository.
' xmlPost starts it with: error flag, partner-error flag, log file, hiba.txt, LOGSHOW value.
' It writes the log file, and hiba.txt when the error flag is True, to its standard output.
Module XMLPostLogshow

    Sub Main(args As String())
        Console.Write(IO.File.ReadAllText(args(2)))
        If args(0) = "True" Then Console.Write(IO.File.ReadAllText(args(3)))
    End Sub

End Module
