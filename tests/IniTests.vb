Imports Xunit
Imports System.IO

Namespace Global.B2_XMLu.Tests

    Public Class IniTests

        <Fact>
        Public Sub WrittenKeysReadBack_AndOtherLinesStay()
            ' The file starts with two lines outside any section, and the last assertion shows
            ' they stay at the top.
            Dim ini As String = TestSetup.NewFolder() & "result.txt"
            File.WriteAllText(ini, "■ title line" & vbCrLf & "-----" & vbCrLf)
            Dim value As String = ""

            ' Values holding "(" and "／" must be stored as they are; new sections follow the old
            ' lines in the order they were first written.
            Assert.True(F_WriteIniFileValue(ini, "表1.txt", "3", "a(b／c"))
            Assert.True(F_WriteIniFileValue(ini, "table2", "7", "x"))
            Assert.True(F_WriteIniFileValue(ini, "表1.txt", "5", "d"))
            ' Section names match case-insensitively: TABLE2 writes into the existing [table2] and
            ' replaces key 7, and that section keeps its first spelling.
            Assert.True(F_WriteIniFileValue(ini, "TABLE2", "7", "y"))
            ' Brackets inside a section name must be taken literally, both when writing and when
            ' reading back.
            Assert.True(F_WriteIniFileValue(ini, "表[1].txt", "2", "e"))
            Assert.True(F_WriteIniFileValue(ini, "表[1].txt", "4", "f"))

            Assert.True(F_GetIniFileValue(ini, "表1.txt", "3", "", value))
            Assert.Equal("a(b／c", value)
            F_GetIniFileValue(ini, "表1.txt", "5", "", value)
            Assert.Equal("d", value)
            F_GetIniFileValue(ini, "Table2", "7", "", value)
            Assert.Equal("y", value)
            ' A key missing from an existing section hands back the default value.
            F_GetIniFileValue(ini, "table2", "8", "default", value)
            Assert.Equal("default", value)
            F_GetIniFileValue(ini, "表[1].txt", "2", "", value)
            Assert.Equal("e", value)
            F_GetIniFileValue(ini, "表[1].txt", "4", "", value)
            Assert.Equal("f", value)
            Assert.Equal({"■ title line", "-----", "[表1.txt]", "3=a(b／c", "5=d", "[table2]", "7=y", "[表[1].txt]", "2=e", "4=f"}, File.ReadAllLines(ini))
        End Sub

    End Class

End Namespace
