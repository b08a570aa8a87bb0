' Windows のシェルの代用品（Mono 用）: rundll32.exe。
' 「rundll32.exe url.dll,FileProtocolHandler フォルダ」で呼ばれ、開くように頼まれたものを 1 行出す。
Module Rundll32
    Sub Main(ByVal args() As String)
        Console.WriteLine("rundll32: " & String.Join(" ", args, 1, args.Length - 1))
    End Sub
End Module
