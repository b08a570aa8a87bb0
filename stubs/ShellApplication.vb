' Windows のシェルの代用品（Mono 用）: CreateObject("Shell.Application") が作るクラス。
' ShellExecute は開くように頼まれたファイルを 1 行出す。
<System.Runtime.InteropServices.ProgId("Shell.Application")>
Public Class ShellApplication
    Public Sub ShellExecute(ByVal file As String)
        Console.WriteLine("ShellExecute: " & file)
    End Sub
End Class
