Imports Xunit
Imports Microsoft.Win32

Namespace Global.B2_XMLu.Tests

    Public Class HostProgramTests
        Implements IDisposable

        ''' <summary>
        ''' The constructor points this key's InstallPath at TestSetup.Folder before SetFilePath
        ''' runs; Dispose deletes the key and runs SetFilePath again, so later tests see globals set
        ''' without it.
        ''' </summary>
        Private Const EditorKey As String = "SOFTWARE\MORISAWA\MC-B2 2.00\Settings"

        Public Sub New()
            Registry.LocalMachine.CreateSubKey(EditorKey).SetValue("InstallPath", TestSetup.Folder)
            SetFilePath()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Registry.LocalMachine.DeleteSubKeyTree(EditorKey, False)
            SetFilePath()
        End Sub

        <Fact>
        Public Sub CheckEditor_ChoosesNotepadEditorAndBrowser()
            ' Slot 0 must be the text editor under the Windows subfolder, slots 1 and 2 the editor
            ' found beside the install path, and slot 3 the browser.
            CheckEditor()
            Assert.Equal(TestSetup.Folder & "Windows\Notepad.exe", g_UseEditor(0))
            Assert.Equal(TestSetup.Folder & "Moriedit.exe", g_UseEditor(1))
            Assert.Equal(TestSetup.Folder & "Moriedit.exe", g_UseEditor(2))
            Assert.Equal(TestSetup.Folder & "iexplore.exe", g_UseEditor(3))
        End Sub

        <Fact>
        Public Sub CheckEditor_FallsBackToNotepad_AndLeavesSlot0EmptyWithoutIt()
            Dim notepad As String = g_TextEditorPath
            ' With the editor and browser paths cleared, every slot falls back to
            ' g_TextEditorPath; when that file is missing too, slot 0 is left empty.
            g_B2Editor = ""
            g_IEBrowsa = ""
            CheckEditor()
            Assert.Equal({notepad, notepad, notepad, notepad}, g_UseEditor)

            g_TextEditorPath = TestSetup.Folder & "missing.exe"
            CheckEditor()
            Assert.Equal("", g_UseEditor(0))
        End Sub

        <Fact>
        Public Sub GetB2EditorPath_WithoutTheRegistryValue_Fails()
            ' The key is removed here, and Dispose passes False to DeleteSubKeyTree, so deleting
            ' it a second time does not throw.
            Registry.LocalMachine.DeleteSubKeyTree(EditorKey, False)
            Dim path As String = ""
            Dim errMessage As String = ""
            Assert.False(F_GetB2EditorPath(path, errMessage))
            Assert.Equal("レジストリからMC-B2のパスが取得できませんでした。", errMessage)
        End Sub

        <Fact>
        Public Sub GetFileLines_CountsLineEnds()
            Dim folder As String = TestSetup.NewFolder()
            Dim lines As Integer
            ' The count is the number of line ends plus one: "one\r\ntwo\r\n" gives 3, and without
            ' the final line end it gives 2.
            System.IO.File.WriteAllText(folder & "a.txt", "one" & vbCrLf & "two" & vbCrLf)
            System.IO.File.WriteAllText(folder & "b.txt", "one" & vbCrLf & "two")
            Assert.True(F_GetFileLines(folder & "a.txt", lines))
            Assert.Equal(3, lines)
            Assert.True(F_GetFileLines(folder & "b.txt", lines))
            Assert.Equal(2, lines)
        End Sub

    End Class

End Namespace
