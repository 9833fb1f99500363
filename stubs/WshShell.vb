' Stand-in for the COM class WScript.Shell, which this system lacks: Run, the member that the
' program calls.
<System.Runtime.InteropServices.ProgId("WScript.Shell")>
Public Class WshShell

    ''' <summary>Starts the command (its first word, or quoted part, is the program) and, when it
    ''' waits, returns the program's exit code.</summary>
    Public Function Run(ByVal command As String, Optional ByVal windowStyle As Integer = 1, Optional ByVal waitOnReturn As Boolean = False) As Integer
        command = command.Trim()
        Dim split As Integer
        Dim program As String
        If command.StartsWith("""") Then
            split = command.IndexOf(""""c, 1)
            If split < 0 Then split = command.Length
            program = command.Substring(1, split - 1)
            split = Math.Min(split + 1, command.Length)
        Else
            split = command.IndexOf(" "c)
            If split < 0 Then split = command.Length
            program = command.Substring(0, split)
        End If
        Dim info As New System.Diagnostics.ProcessStartInfo(program, command.Substring(split).Trim())
        info.UseShellExecute = False
        Using started As System.Diagnostics.Process = System.Diagnostics.Process.Start(info)
            If Not waitOnReturn Then Return 0
            started.WaitForExit()
            Return started.ExitCode
        End Using
    End Function

End Class
