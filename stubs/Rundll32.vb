' Stand-in for the Windows shell under Mono: rundll32.exe. Called as
' "rundll32.exe url.dll,FileProtocolHandler <folder>", it prints one line naming what it was asked to open.
Module Rundll32
    Sub Main(ByVal args() As String)
        Console.WriteLine("rundll32: " & String.Join(" ", args, 1, args.Length - 1))
    End Sub
End Module
