' Stand-in for Visual Basic's Shell where the program is not built on Windows: Mono's Shell can't
' run a .bat file, so this one runs it as cmd would, line by line through /bin/sh. Every other
' command is handed on to Microsoft.VisualBasic's Shell.
Public Module BatchShell

    Public Function Shell(ByVal PathName As String, Optional ByVal Style As AppWinStyle = AppWinStyle.MinimizedFocus, Optional ByVal Wait As Boolean = False, Optional ByVal Timeout As Integer = -1) As Integer
        Dim batFile As String = PathName.Trim().Trim(""""c)
        If Not batFile.EndsWith(".bat", StringComparison.OrdinalIgnoreCase) OrElse Not System.IO.File.Exists(batFile) Then
            Return Interaction.Shell(PathName, Style, Wait, Timeout)
        End If

        ' A line that only changes the drive is passed over; backslashes are path separators.
        Dim script As New System.Text.StringBuilder()
        For Each line As String In System.IO.File.ReadAllLines(batFile, System.Text.Encoding.Default)
            If Not System.Text.RegularExpressions.Regex.IsMatch(line.Trim(), "^([A-Za-z]:|[\\/])$") Then
                script.Append(line.Replace("\", "/")).Append(vbLf)
            End If
        Next

        Dim info As New System.Diagnostics.ProcessStartInfo("/bin/sh")
        info.UseShellExecute = False
        info.RedirectStandardInput = True
        Dim started As System.Diagnostics.Process = System.Diagnostics.Process.Start(info)
        started.StandardInput.Write(script.ToString())
        started.StandardInput.Close()
        If Not Wait Then Return started.Id
        If started.WaitForExit(If(Timeout < 0, System.Threading.Timeout.Infinite, Timeout)) Then Return 0
        Return started.Id
    End Function

End Module
