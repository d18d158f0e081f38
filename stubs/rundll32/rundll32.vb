' Stand-in for Windows' rundll32 url.dll,FileProtocolHandler, the system's URL handler, which
' this machine lacks: it prints the address it was handed, and nothing more.
Module rundll32

    Sub Main(ByVal args() As String)
        Console.WriteLine(args(args.Length - 1))
    End Sub

End Module
