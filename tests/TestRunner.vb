Imports System.Runtime.InteropServices

Namespace Global.B2_XMLu.Tests

    ''' <summary>
    ''' Runs the tests like xunit's own entry point, then leaves the process at once: Mono's shutdown
    ''' aborts the threads still running (a timer's, the runner's), and now and then dies of it.
    ''' </summary>
    Friend Module TestRunner

        <DllImport("libc", EntryPoint:="_exit")>
        Private Sub ExitProcess(ByVal code As Integer)
        End Sub

        Public Function Main(ByVal args As String()) As Integer
            Dim result As Integer = Xunit.Runner.InProc.SystemConsole.ConsoleRunner.Run(args).GetAwaiter().GetResult()
            Console.Out.Flush()
            ExitProcess(result)
            Return result
        End Function

    End Module

End Namespace
