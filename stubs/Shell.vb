' Stand-in for Microsoft.VisualBasic's Shell, whose Mono build doubles every backslash, so an
' argument that holds a double quote escaped as \" fails to start. This one hands the command line
' on as Windows reads it: a backslash stands for itself unless a double quote follows.
Public Module MonoShell
    Public Function Shell(ByVal PathName As String, Optional ByVal Style As AppWinStyle = AppWinStyle.MinimizedFocus,
                          Optional ByVal Wait As Boolean = False, Optional ByVal Timeout As Integer = -1) As Integer
        Dim iSpace As Integer = (PathName & " ").IndexOf(" "c)
        Dim sArguments As String = Regex.Replace(Mid(PathName, iSpace + 1), "\\+(?![\\""])", "$0$0")
        Using myProcess As Process = Process.Start(New ProcessStartInfo(Left(PathName, iSpace), sArguments) With {.UseShellExecute = False})
            If Wait AndAlso myProcess.WaitForExit(Timeout) Then Return 0
            Return myProcess.Id
        End Using
    End Function
End Module
