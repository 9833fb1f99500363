Imports Xunit
Imports System.IO
Imports System.Text

Namespace Global.B2_XMLu.Tests

    ''' <summary>
    ''' Each instance, one per test, gets its own folder, so tests that write files with the same
    ''' names do not clash.
    ''' </summary>
    Public Class EncodingTests

        ''' <summary>
        ''' The text mixes kana, an ideographic space, kanji, full-width Latin and 𠮷, which is a
        ''' surrogate pair in UTF-16, so a round trip checks double-byte and surrogate handling
        ''' together.
        ''' </summary>
        Private Const Japanese As String = "あいうえお　漢字テスト" & vbCrLf & "ＡＢＣ abc 𠮷" & vbCrLf

        ''' <summary>The system's code page, without the mark that Encoding.Default writes under Mono.</summary>
        Private Shared ReadOnly AnsiCode As New UTF8Encoding(False)
        Private ReadOnly folder As String = TestSetup.NewFolder()
        ''' <summary>
        ''' F_CodeConvert fills this with its failure text, and the Assert.True calls pass it on, so
        ''' a failed conversion shows why.
        ''' </summary>
        Private errMessage As String = ""

        ''' <summary>
        ''' The file name is kept as given, so a later call with the same name in the same test
        ''' overwrites the earlier file.
        ''' </summary>
        Private Function NewFile(ByVal name As String, ByVal encoding As Encoding) As String
            File.WriteAllText(folder & name, Japanese, encoding)
            Return folder & name
        End Function

        <Fact>
        Public Sub CodeConvert_AnsiToUnicodeAndBack()
            Dim ansi As String = NewFile("ansi.txt", AnsiCode)

            ' Mode 1 must write UTF-16 little-endian that begins with the mark FF FE and keeps
            ' every character.
            Assert.True(F_CodeConvert(ansi, folder & "uni.txt", 1, False, errMessage), errMessage)
            Assert.Equal(New Byte() {&HFF, &HFE}, File.ReadAllBytes(folder & "uni.txt").Take(2).ToArray())
            Assert.Equal(Japanese, File.ReadAllText(folder & "uni.txt", Encoding.Unicode))

            ' Mode 2 converts back; byte-for-byte equality with the source shows that no mark was
            ' added and no character was lost.
            Assert.True(F_CodeConvert(folder & "uni.txt", folder & "back.txt", 2, False, errMessage), errMessage)
            Assert.Equal(File.ReadAllBytes(ansi), File.ReadAllBytes(folder & "back.txt"))

            ' A file of 7-bit bytes alone is told apart as ASCII, and converts as ANSI does.
            File.WriteAllText(folder & "ascii.txt", "plain text", AnsiCode)
            Assert.True(F_CodeConvert(folder & "ascii.txt", folder & "ascii16.txt", 1, False, errMessage), errMessage)
            Assert.Equal("plain text", File.ReadAllText(folder & "ascii16.txt", Encoding.Unicode))
        End Sub

        <Fact>
        Public Sub CodeConvert_RefusesMissingFilesAndBadModes()
            Dim ansi As String = NewFile("ansi.txt", AnsiCode)

            ' The fourth argument is True here, and the missing file and the bad modes are still
            ' refused; the missing path appears inside the message.
            Assert.False(F_CodeConvert(folder & "none.txt", folder & "out.txt", 1, True, errMessage))
            Assert.Equal("「" & folder & "none.txt」が存在しません。", errMessage)
            ' Mode 0 and mode 4 give different messages: 0 counts as no mode given, and anything
            ' above 3 counts as out of range.
            Assert.False(F_CodeConvert(ansi, folder & "out.txt", 0, True, errMessage))
            Assert.Equal("変換モードを指定してください。", errMessage)
            Assert.False(F_CodeConvert(ansi, folder & "out.txt", 4, True, errMessage))
            Assert.Equal("変換モードは、1～3で指定してください。", errMessage)
        End Sub

        <Fact>
        Public Sub CodeConvert_CopiesOrRefusesAFileAlreadyInTheTargetEncoding()
            Dim ansi As String = NewFile("ansi.txt", AnsiCode)
            ' ANSI to ANSI with the fourth argument False is refused with a message; with True the
            ' file is copied unchanged, and the same holds for Unicode under mode 1.
            Assert.False(F_CodeConvert(ansi, folder & "a.txt", 2, False, errMessage))
            Assert.Equal("ファイルがANSIです。", errMessage)
            Assert.True(F_CodeConvert(ansi, folder & "a.txt", 2, True, errMessage))
            Assert.Equal(File.ReadAllBytes(ansi), File.ReadAllBytes(folder & "a.txt"))

            Dim unicode As String = NewFile("uni.txt", Encoding.Unicode)
            Assert.True(F_CodeConvert(unicode, folder & "u.txt", 1, True, errMessage))
            Assert.Equal(File.ReadAllBytes(unicode), File.ReadAllBytes(folder & "u.txt"))
        End Sub

        <Fact>
        Public Sub CodeConvert_Mode3_WritesBigEndianAsLittleEndian()
            Dim bigEndian As String = NewFile("be.txt", Encoding.BigEndianUnicode)
            ' Mode 3 reads big-endian input and must write the little-endian mark FF FE.
            Assert.True(F_CodeConvert(bigEndian, folder & "u16.txt", 3, False, errMessage), errMessage)
            Assert.Equal(New Byte() {&HFF, &HFE}, File.ReadAllBytes(folder & "u16.txt").Take(2).ToArray())
            Assert.Equal(Japanese, File.ReadAllText(folder & "u16.txt", Encoding.Unicode))
        End Sub

        <Fact>
        Public Sub GetEncoding_ReadsTheByteOrderMark()
            ' A UTF-16 mark maps to its matching encoding; a file with no mark is treated as
            ' Encoding.Default.
            Assert.Equal(Encoding.Unicode, F_GetEncoding(NewFile("le.txt", Encoding.Unicode)))
            Assert.Equal(Encoding.BigEndianUnicode, F_GetEncoding(NewFile("be.txt", Encoding.BigEndianUnicode)))
            ' Under Mono, UTF-8's mark is what the system's ANSI writer puts before each file.
            Assert.Equal(Encoding.Default, F_GetEncoding(NewFile("utf8.txt", Encoding.Default)))
            Assert.Equal(Encoding.Default, F_GetEncoding(NewFile("ansi.txt", AnsiCode)))
        End Sub

    End Class

End Namespace
