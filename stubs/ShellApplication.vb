' Stand-in for the Windows shell under Mono: the class that CreateObject("Shell.Application") makes.
' ShellExecute prints one line naming the file it was asked to open.
<System.Runtime.InteropServices.ProgId("Shell.Application")>
Public Class ShellApplication
    Public Sub ShellExecute(ByVal file As String)
        Console.WriteLine("ShellExecute: " & file)
    End Sub
End Class
