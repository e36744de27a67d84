' Stand-in for Microsoft.VisualBasic's Shell, compiled into the program. Under Mono the process that
' Shell starts stays findable by Process.GetProcessById after it has ended, so Save's wait for the
' converter never ends. This one starts it with EnableRaisingEvents, so that its end is seen.
Module ShellStandIn
    ''' <summary>
    ''' Starts a command line, a program (quoted or not) and then its arguments, and returns its process id.
    ''' </summary>
    Function Shell(ByVal PathName As String, ByVal Style As AppWinStyle) As Integer
        Dim parts() As String
        If PathName.StartsWith("""") Then
            parts = PathName.Substring(1).Split(New Char() {""""c}, 2)
        Else
            parts = PathName.Split(New Char() {" "c}, 2)
        End If
        Dim p As New Process()
        p.StartInfo = New ProcessStartInfo(parts(0), If(parts.Length > 1, parts(1).Trim(), "")) With {.UseShellExecute = False, .CreateNoWindow = (Style = AppWinStyle.Hide)}
        p.EnableRaisingEvents = True
        p.Start()
        Return p.Id
    End Function
End Module
