Imports Xunit

Namespace Global.B2_XMLu.Tests

    Public Class PerlTests

        <Fact>
        Public Sub ThePerlsAreFound_AndEachRunsAScript()
            ' SetFilePath runs before the loop reads g_ActivePerlPath and g_PerlPath.
            SetFilePath()
            Dim perl588 As String = ""
            Assert.True(F_GetActivePerl588Path(perl588))
            Dim folder As String = TestSetup.NewFolder()
            Dim script As String = folder & "write.pl"
            ' The script writes "ok" into the file named by its first argument, so each run's
            ' output shows that that interpreter ran it.
            System.IO.File.WriteAllText(script, "open(OUT, '>', $ARGV[0]) or die; print OUT 'ok'; close(OUT);")
            Dim errMessage As String = ""

            For Each perl As String In {g_ActivePerlPath, g_PerlPath, perl588}
                Assert.True(F_ExistFile(perl), perl)
                Dim output As String = folder & System.IO.Path.GetFileName(perl) & ".txt"
                ' The argument is quoted and uses backslashes, as on a Windows command line; the
                ' output file is named after each interpreter so that one run's result cannot
                ' stand for another's.
                Assert.True(F_ExecutePerl(perl, script, """" & output.Replace("/", "\") & """", errMessage))
                Assert.Equal("ok", System.IO.File.ReadAllText(output))
            Next
        End Sub

        <Fact>
        Public Sub GetActivePerlPath_WithoutMPERL_IsFalseAndEmpty()
            ' MPERL is removed and always restored in Finally; starting path at "unchanged" checks
            ' that a failed lookup also clears it to "".
            Dim saved As String = Environment.GetEnvironmentVariable("MPERL")
            Environment.SetEnvironmentVariable("MPERL", Nothing)
            Try
                Dim path As String = "unchanged"
                Assert.False(F_GetActivePerlPath(path))
                Assert.Equal("", path)
            Finally
                Environment.SetEnvironmentVariable("MPERL", saved)
            End Try
        End Sub

        <Fact>
        Public Sub ExecutePerl_WithAMissingScript_Fails()
            Dim errMessage As String = ""
            ' A missing script must be refused with a message rather than handed to the
            ' interpreter.
            Assert.False(F_ExecutePerl(g_PerlPath, TestSetup.NewFolder() & "missing.pl", "", errMessage))
            Assert.Equal("プログラムが存在しません。", errMessage)
        End Sub

    End Class

End Namespace
