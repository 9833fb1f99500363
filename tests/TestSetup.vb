Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
<Assembly: AssemblyFixture(GetType(B2_XMLu.Tests.TestSetup))>

Namespace Global.B2_XMLu.Tests

    ''' <summary>
    ''' Sets the environment that the README's start command sets, so that the code finds the
    ''' stand-ins that the build lays beside the tests by its own routes, and gives each test a
    ''' folder of its own.
    ''' </summary>
    Public Class TestSetup

        Public Shared ReadOnly Folder As String = System.Windows.Forms.Application.StartupPath & "/"

        Public Sub New()
            Environment.SetEnvironmentVariable("MPERL", Folder & "ActivePerl/bin")
            Environment.SetEnvironmentVariable("windir", Folder & "Windows")
            Environment.SetEnvironmentVariable("PATH", Folder & "Windows:" & Environment.GetEnvironmentVariable("PATH"))
            SetFilePath()
        End Sub

        ''' <summary>A new empty folder, ending in a slash.</summary>
        Public Shared Function NewFolder() As String
            Dim path As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "B2XMLuTests", Guid.NewGuid().ToString("N")) & "/"
            System.IO.Directory.CreateDirectory(path)
            Return path
        End Function

    End Class

End Namespace
