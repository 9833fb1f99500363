Imports Xunit
Imports System.IO

Namespace Global.B2_XMLu.Tests

    ''' <summary>Filters made from replacement tables, and the table checks.</summary>
    Public Class FilterTests

        ''' <summary>
        ''' Every test gets its own folder, so filter.pl, check.txt, in.txt and out.txt never
        ''' collide between tests.
        ''' </summary>
        Private ReadOnly folder As String = TestSetup.NewFolder()
        Private errMessage As String = ""

        Private Function NewFile(ByVal name As String, ByVal ParamArray lines As String()) As String
            File.WriteAllText(folder & name, String.Join(vbCrLf, lines))
            Return folder & name
        End Function

        ''' <summary>
        ''' Builds filter.pl from the table, requires a zero error count, runs it with
        ''' g_ActivePerlPath on a fresh in.txt and returns out.txt. Because in.txt and out.txt are
        ''' reused, a second call in the same test overwrites both.
        ''' </summary>
        Private Function Filtered(ByVal table As String, ByVal input As String, Optional ByVal multi As Boolean = False, Optional ByVal reverse As Boolean = False) As String
            Dim errValue As Long
            Assert.True(F_MakeFilter(table, folder & "filter.pl", errValue, folder & "check.txt", multi, reverse))
            Assert.Equal(0, errValue)
            Assert.True(F_FilterExecute(g_ActivePerlPath, folder & "filter.pl", NewFile("in.txt", input), folder & "out.txt", errMessage), errMessage)
            Return File.ReadAllText(folder & "out.txt")
        End Function

        <Fact>
        Public Sub MakeFilter_MakesAFilterThatReplacesEachTableLine()
            ' The comment line is skipped, and both the full-width slash and a tab act as
            ' separators; check.txt also gets a [変換テーブル名] header.
            Dim table As String = NewFile("表.txt", "# comment", "東京／とうきょう", "大阪" & vbTab & "おおさか")
            ' The expected output has no final line end because NewFile joins the lines without
            ' adding one.
            Assert.Equal("とうきょうとおおさか" & vbCrLf & "おおさか", Filtered(table, "東京と大阪" & vbCrLf & "大阪"))
            Assert.Contains("[変換テーブル名]", File.ReadAllText(folder & "check.txt"))
        End Sub

        <Fact>
        Public Sub MakeFilter_ReverseSwapsTheSides()
            Dim table As String = NewFile("table.txt", "東京／とうきょう")
            Assert.Equal("東京", Filtered(table, "とうきょう", reverse:=True))
        End Sub

        <Fact>
        Public Sub MakeFilter_MultiLineReplacesAcrossLines()
            ' The table holds \r\n as literal escapes. With multi the break between A and B is
            ' matched and replaced, while without it each line is handled alone and nothing
            ' changes.
            Dim table As String = NewFile("table.txt", "A\r\nB／AB")
            Assert.Equal("AB" & vbCrLf & "C", Filtered(table, "A" & vbCrLf & "B" & vbCrLf & "C", multi:=True))
            Assert.Equal("A" & vbCrLf & "B", Filtered(table, "A" & vbCrLf & "B"))
        End Sub

        <Fact>
        Public Sub MakeFilter_CountsABrokenLine()
            ' The unbalanced "(" counts one error, yet F_MakeFilter still returns True; check.txt
            ' records the bad line as its 1-based number, 2, then "=" and the text.
            Dim table As String = NewFile("table.txt", "a／b", "(c／d")
            Dim errValue As Long
            Assert.True(F_MakeFilter(table, folder & "filter.pl", errValue, folder & "check.txt"))
            Assert.Equal(1, errValue)
            Assert.Contains("2=(c／d", File.ReadAllLines(folder & "check.txt"))
        End Sub

        <Fact>
        Public Sub CheckTable2_MovesTheBarAndFindsABrokenLine()
            Dim table As String = NewFile("table.txt", "a／b", "(c／d", "e／f")
            Using progress As New frmProgress()
                progress.Show()
                ' With three lines, the bar must end at 3 and the label at ［3／3］; the check file
                ' is read only after the form is disposed.
                Assert.Equal(1, F_CheckTable2(folder & "check.txt", table, folder, progress))
                Assert.Equal(3, progress.ProgBar.Value)
                Assert.Equal("チェック中の行：［3／3］", progress.Label_InFile.Text)
            End Using
            Assert.Contains("2=(c／d", File.ReadAllLines(folder & "check.txt"))
        End Sub

        <Fact>
        Public Sub CheckTable_FindsABrokenLineThroughWordRep()
            Dim table As String = NewFile("table.txt", "a／b", "(c／d")
            ' This takes the same table as F_MakeFilter's broken-line case and must give the same
            ' count and entry.
            Assert.Equal(1, F_CheckTable(folder & "check.txt", table, folder))
            Assert.Contains("2=(c／d", File.ReadAllLines(folder & "check.txt"))
        End Sub

        <Fact>
        Public Sub CheckTable3_InGroupsOf100_FindsJustTheBrokenLine()
            Dim lines As String() = Enumerable.Range(1, 250).Select(Function(i) "w" & i & "／x").ToArray()
            lines(149) = "w150(／x"
            Assert.Equal(1, F_CheckTable3(folder & "check.txt", NewFile("big.txt", lines), folder))
            Assert.Equal({"[big.txt]", "150=w150(／x"}, File.ReadAllLines(folder & "check.txt"))
        End Sub

    End Class

End Namespace
