Imports Xunit
Imports System.IO

Namespace Global.B2_XMLu.Tests

    Public Class IniTests

        <Fact>
        Public Sub WrittenKeysReadBack_AndOtherLinesStay()
            Dim ini As String = TestSetup.NewFolder() & "result.txt"
            File.WriteAllText(ini, "■ title line" & vbCrLf & "-----" & vbCrLf)
            Dim value As String = ""

            Assert.True(F_WriteIniFileValue(ini, "表1.txt", "3", "a(b／c"))
            Assert.True(F_WriteIniFileValue(ini, "table2", "7", "x"))
            Assert.True(F_WriteIniFileValue(ini, "表1.txt", "5", "d"))
            Assert.True(F_WriteIniFileValue(ini, "TABLE2", "7", "y"))

            Assert.True(F_GetIniFileValue(ini, "表1.txt", "3", "", value))
            Assert.Equal("a(b／c", value)
            F_GetIniFileValue(ini, "表1.txt", "5", "", value)
            Assert.Equal("d", value)
            F_GetIniFileValue(ini, "Table2", "7", "", value)
            Assert.Equal("y", value)
            F_GetIniFileValue(ini, "table2", "8", "default", value)
            Assert.Equal("default", value)
            Assert.Equal({"■ title line", "-----", "[表1.txt]", "3=a(b／c", "5=d", "[table2]", "7=y"}, File.ReadAllLines(ini))
        End Sub

    End Class

End Namespace
