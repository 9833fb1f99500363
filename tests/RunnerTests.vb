Imports Xunit
Imports System.IO

Namespace Global.B2_XMLu.Tests

    ''' <summary>Pick-up and running-head runners, and opening files.</summary>
    Public Class RunnerTests

        ''' <summary>
        ''' Each instance, one per test, has its own folder; the input name holds a space and
        ''' Japanese, so every runner must quote and pass such paths correctly.
        ''' </summary>
        Private ReadOnly folder As String = TestSetup.NewFolder()
        Private ReadOnly input As String = NewFile("原稿 一.txt")
        Private errMessage As String = ""

        ''' <summary>
        ''' Every file made here holds the same two lines, so several files can be compared by
        ''' content.
        ''' </summary>
        Private Function NewFile(ByVal name As String) As String
            File.WriteAllText(folder & name, "見出し" & vbCrLf & "本文" & vbCrLf)
            Return folder & name
        End Function

        <Fact>
        Public Sub EachRunner_WritesItsOutput()
            Dim output As String = folder & "out.txt"
            ' The list covers each runner, including F_PickUp3KomaPerl with .txt, .sty and .mcd
            ' files and both flag values.
            Dim runs As New List(Of Func(Of Boolean)) From {
                Function() F_PickUp3SakuinPerl(g_PerlPath, input, output, errMessage),
                Function() F_PickUp3MokujiPerl(g_PerlPath, input, output, errMessage),
                Function() F_PickUp3HashiraPerl(g_PerlPath, input, output, True, errMessage),
                Function() F_PickUp3DojyoPerl(g_PerlPath, input, output, "●", errMessage),
                Function() F_PickUp3MidashiPerl(g_PerlPath, input, output, NewFile("midashi.txt"), errMessage),
                Function() F_PickUp3SakuinMatomePerl(g_PerlPath, input, output, False, errMessage),
                Function() F_PickUp3KomaPerl(g_PerlPath, input, output, True, NewFile("koma.txt"), errMessage),
                Function() F_PickUp3KomaPerl(g_PerlPath, input, output, False, NewFile("koma.sty"), errMessage),
                Function() F_PickUp3KomaPerl(g_PerlPath, input, output, False, NewFile("koma.mcd"), errMessage),
                Function() F_Hashira3ExecutePerl2(g_PerlPath, input, output, NewFile("para.hr"), NewFile("table.txt"), errMessage)}
            For Each run As Func(Of Boolean) In runs
                ' Deleting the output before each run stops a file left by an earlier runner from
                ' passing the check.
                File.Delete(output)
                Assert.True(run(), errMessage)
                ' Each run must return True and leave an output equal to the input.
                Assert.Equal(File.ReadAllText(input), File.ReadAllText(output))
            Next
            Assert.True(F_GetStyleFile(NewFile("見本 文書.mcd"), folder & "様式 一.sty"))
        End Sub

        <Fact>
        Public Sub Runner_WithoutOutput_Fails()
            ' With a missing input the runner returns False with the no-output message and must
            ' create neither the input nor the output.
            Assert.False(F_PickUp3SakuinPerl(g_PerlPath, folder & "無い 原稿.txt", folder & "索引 出力.txt", errMessage))
            Assert.Equal("出力ファイルは作成されませんでした。", errMessage)
            Assert.False(File.Exists(folder & "無い 原稿.txt"))
            Assert.False(File.Exists(folder & "索引 出力.txt"))
        End Sub

        <Fact>
        Public Sub Hashira3_MovesItsParaFileToHr3()
            Dim para As String = NewFile("para.hr")
            ' The runner must rename para.hr to para.hr3 and write the output.
            Assert.True(F_Hashira3ExecutePerl(g_PerlPath, input, folder & "out.txt", para, errMessage), errMessage)
            Assert.False(File.Exists(para))
            Assert.True(File.Exists(folder & "para.hr3"))
            Assert.True(File.Exists(folder & "out.txt"))
        End Sub

        <Fact>
        Public Sub OpenFile_NeedsTheFileAndHandsItToItsOpener()
            ' An xdg-open first on the PATH that notes the file, so that no real viewer stays open.
            Dim savedPath As String = Environment.GetEnvironmentVariable("PATH")
            ' The script writes its first argument to opened.txt. Shell waits for chmod so the
            ' script is executable before use, and the folder goes on the PATH without its
            ' trailing slash.
            File.WriteAllText(folder & "xdg-open", "#!/bin/sh" & vbLf & "echo ""$1"" > """ & folder & "opened.txt""" & vbLf)
            Shell("chmod +x """ & folder & "xdg-open""", AppWinStyle.Hide, True)
            Environment.SetEnvironmentVariable("PATH", folder.TrimEnd("/"c) & ":" & savedPath)
            Try
                Dim progName As String = ""
                ' A missing file makes both calls fail; for the real input, the program name
                ' resolves to the xdg-open placed first on the PATH.
                Assert.False(F_OpenFile(folder & "missing.txt"))
                Assert.False(F_GetProgName(folder & "missing.txt", progName))
                Assert.True(F_GetProgName(input, progName))
                Assert.Equal(folder & "xdg-open", progName)
                Assert.True(F_OpenFile(input))
                ' The opener runs without waiting, so this polls up to 50 times at 100 ms, 5
                ' seconds in all, for opened.txt; Trim removes the newline that echo adds.
                For wait As Integer = 1 To 50
                    If File.Exists(folder & "opened.txt") Then Exit For
                    Threading.Thread.Sleep(100)
                Next
                Assert.Equal(input, File.ReadAllText(folder & "opened.txt").Trim())
            Finally
                Environment.SetEnvironmentVariable("PATH", savedPath)
            End Try
        End Sub

    End Class

End Namespace
