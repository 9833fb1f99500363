Imports Xunit
Imports System.IO

Namespace Global.B2_XMLu.Tests

    ''' <summary>Conversion from XML to tagged text and back through the toolkit folder.</summary>
    Public Class XmlConversionTests

        ''' <summary>
        ''' The toolkit folder lies beside the tests, so every conversion here runs the real Perl
        ''' scripts rather than a stub.
        ''' </summary>
        Private Shared ReadOnly Toolkit As String = TestSetup.Folder & "B2xml"
        ''' <summary>
        ''' xUnit builds a new instance of the class for each test, so every test gets two fresh
        ''' folders. This field must stay above the NewFile calls below, because NewFile writes into
        ''' it.
        ''' </summary>
        Private ReadOnly folder As String = TestSetup.NewFolder()
        Private ReadOnly temp As String = TestSetup.NewFolder()
        ''' <summary>
        ''' The table has a header line, then element, type and flag rows separated by tabs, then a
        ''' DTD line. The last test shows how the rows are read: "title p y" becomes type para with
        ''' etag yes, and "b c n" becomes type char with etag no.
        ''' </summary>
        Private ReadOnly pmb As String = NewFile("table.pmb", "# elements", "title" & vbTab & "p" & vbTab & "y", "p" & vbTab & "p" & vbTab & "y", "sub-title" & vbTab & "p" & vbTab & "y", "b" & vbTab & "c" & vbTab & "n", "doc PUBLIC \""-//T//DTD doc//JA\"" \""doc.dtd\""")
        Private ReadOnly p2s As String = NewFile("table.p2s", "<para-rule>", "title")
        Private ReadOnly xml As String = NewFile("in.xml", "<?xml version=""1.0"" encoding=""UTF-8""?>", "<doc lang=""ja"">", "  <title>東京の本</title>", "  <sub-title>副題</sub-title>", "  <p>本文は<b>ここ</b>", "です。</p>", "</doc>")

        Private Function NewFile(ByVal name As String, ByVal ParamArray lines As String()) As String
            ' Lines are joined with CRLF and the file ends with a trailing CRLF.
            File.WriteAllText(folder & name, String.Join(vbCrLf, lines) & vbCrLf)
            Return folder & name
        End Function

        Private Function Convert(ByVal runMode As Integer, ByVal input As String, ByVal table As String, Optional ByVal encodeNo As Integer = 2, Optional ByVal filter As String = "", Optional ByVal perl As String = Nothing) As Boolean
            ' The output and log paths are fixed inside the test folder, so each call overwrites
            ' them. The log must therefore be read before the next conversion runs.
            Return F_B2xmlExecuteActivePerl(If(perl, g_ActivePerlPath), temp, Toolkit, runMode, input, table, "", encodeNo, filter, folder & "out.txt", "", folder & "b2xml.log")
        End Function

        Private Function Log() As String
            Return File.ReadAllText(folder & "b2xml.log")
        End Function

        <Fact>
        Public Sub XmlToTextAndBack_WithAPmbTable()
            Assert.True(Convert(1, xml, pmb), Log())
            Assert.Contains("基本変換：○正常終了", Log())
            Assert.Contains("追加変換：○正常終了", Log())
            ' The line break inside the p element is merged away. Elements marked as para keep
            ' their open tag on its own line with no close tag; only p keeps its close tag and
            ' inline b tags.
            Assert.Equal({"<doc lang=""ja"">", "<title>東京の本", "<sub-title>副題", "<p>本文は<b>ここ</b>です。", "</doc>"}, File.ReadAllLines(folder & "out.txt"))

            File.Copy(folder & "out.txt", folder & "in.txt")
            ' Run mode 2 turns the tagged text back into XML. The default encoding number 2 gives
            ' a Shift_JIS declaration, even though the input was UTF-8.
            Assert.True(Convert(2, folder & "in.txt", pmb), Log())
            Assert.Contains("逆変換　：○正常終了", Log())
            Assert.Equal({"<?xml version=""1.0"" encoding=""Shift_JIS""?>", "<doc lang=""ja"">", "<title>東京の本</title>", "<sub-title>副題</sub-title>", "<p>本文は<b>ここ</b>です。</p>", "</doc>"}, File.ReadAllLines(folder & "out.txt"))
        End Sub

        <Fact>
        Public Sub XmlToText_WithAB2xTableAFilterAndUnicodeOutput()
            ' Each fact builds its own b2x table because the folders are not shared between tests.
            Assert.True(F_B2xmlB2XJoin(folder & "table.b2x", pmb, p2s))
            File.WriteAllText(folder & "filter.pl", "open(IN, $ARGV[0]); open(OUT, '>'.$ARGV[1]); while (<IN>) { s/東京/Tokyo/g; print OUT $_; }")

            Dim oneLine As String = NewFile("one.xml", "<?xml version=""1.0"" encoding=""UTF-8""?><Doc><Title>東京 Story</Title></Doc>")
            ' Encoding number 3 and a Perl filter are passed together. The filter changes the text
            ' before it is written, and the output file's detected encoding is then checked.
            Assert.True(Convert(1, oneLine, folder & "table.b2x", 3, folder & "filter.pl"), Log())
            Assert.Contains("フィルタ：○正常終了", Log())
            Dim encodeNo As Integer
            Assert.True(F_GetFileEncodeNo(folder & "out.txt", encodeNo, ""))
            Assert.Equal(3, encodeNo)
            Assert.Contains("<Title>Tokyo Story</Title>", File.ReadAllText(folder & "out.txt"))
        End Sub

        <Fact>
        Public Sub ErrorPaths_ReachTheLog()
            Assert.False(Convert(1, xml, pmb, perl:=folder & "none.exe"))
            Assert.Contains("実行に必要なActivePerl「" & folder & "none.exe」が存在しません。", Log())
            Assert.False(Convert(1, "", pmb))
            ' The log holds only this call's line, with no trace of the missing-Perl message from
            ' the first call.
            Assert.Equal("基本変換：▲エラー" & vbTab & "XMLファイルが指定されていません。", Log().TrimEnd())
            ' 1 and 2 are the only run modes used successfully here; 3 is reported as unknown.
            Assert.False(Convert(3, xml, pmb))
            Assert.StartsWith("不明：▲エラー", Log())

            Assert.False(Convert(1, NewFile("plain.xml", "not xml"), pmb))
            Assert.Contains("基本変換：▲エラー" & vbTab & "バッチファイル実行時にエラーとなりました。「", Log())
            Assert.Contains("is not an XML document.」", Log())
        End Sub

        <Fact>
        Public Sub MissingToolkitFile_IsNamed()
            ' The trailing slash is trimmed because the toolkit path is passed without one, as
            ' Toolkit is.
            Dim copy As String = TestSetup.NewFolder().TrimEnd("/"c)
            Assert.True(F_CopyDirectory(Toolkit, copy))
            File.Delete(copy & "/MCB2/Style.pm")
            Assert.False(F_B2xmlExecuteActivePerl(g_ActivePerlPath, temp, copy, 1, xml, pmb, "", 2, "", folder & "out.txt", "", folder & "b2xml.log"))
            ' The reported path joins the toolkit folder and the file with backslashes, even
            ' though the copied folder itself uses forward slashes.
            Assert.Contains("実行に必要なファイル「" & copy & "\MCB2\Style.pm」が存在しません。", Log())

            Dim message As String = ""
            ' This check expects the folder to end with a separator. The message is reset to ""
            ' before the second call.
            Assert.False(F_CheckAppliFile(g_ActivePerlPath, copy & "\", message))
            Assert.Contains("MCB2\Style.pm", message)
            message = ""
            Assert.True(F_CheckAppliFile(g_ActivePerlPath, Toolkit & "/", message), message)
        End Sub

        <Fact>
        Public Sub B2xSplitThenJoin_GivesTheTableBack()
            Assert.True(F_B2xmlB2XJoin(folder & "table.b2x", pmb, p2s))
            ' Splitting and joining again must reproduce both tables and the joined file byte for
            ' byte.
            Assert.True(F_B2xmlB2Xsplit(folder & "table.b2x", temp & "t.pmb", temp & "t.p2s"))
            Assert.Equal(File.ReadAllText(pmb), File.ReadAllText(temp & "t.pmb"))
            Assert.Equal(File.ReadAllText(p2s), File.ReadAllText(temp & "t.p2s"))
            Assert.True(F_B2xmlB2XJoin(temp & "again.b2x", temp & "t.pmb", temp & "t.p2s"))
            Assert.Equal(File.ReadAllText(folder & "table.b2x"), File.ReadAllText(temp & "again.b2x"))
        End Sub

        <Fact>
        Public Sub MakeB2xmlPMFile_HoldsTheEntriesAndTheDtdLine()
            ' The project folder must exist first, because the .pm file is written inside it.
            Directory.CreateDirectory(temp & "proj")
            Assert.True(F_MakeB2xmlPMFile(Toolkit & "/", "proj", temp, pmb))
            Dim pm As String() = File.ReadAllLines(temp & "proj/proj.pm")
            Assert.Contains("package proj;", pm)
            Assert.Contains(vbTab & "'title'         => { type => 'para', etag => 'yes', paratype => 'CM' },", pm)
            Assert.Contains(vbTab & "'b'         => { type => 'char', etag => 'no', paratype => 'CM' },", pm)
            Assert.Contains("    return ""doc PUBLIC \""-//T//DTD doc//JA\"" \""doc.dtd\"""";", pm)
        End Sub

    End Class

End Namespace
