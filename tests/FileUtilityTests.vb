Imports Xunit
Imports System.IO

Namespace Global.B2_XMLu.Tests

    ''' <summary>File and folder utilities, grouped by purpose.</summary>
    Public Class FileUtilityTests

        ''' <summary>
        ''' Each test instance gets a fresh folder, so the tree and the copies made from it never
        ''' collide between tests.
        ''' </summary>
        Private ReadOnly folder As String = TestSetup.NewFolder()

        ''' <summary>a.xml, b.txt, c.doc, sub/d.xml, sub/deep/e.txt under the folder.</summary>
        Private Function NewTree() As String
            ' Root is returned without a trailing separator, and the paths under it are joined
            ' with "/".
            Dim root As String = folder & "tree"
            Directory.CreateDirectory(root & "/sub/deep")
            For Each name As String In {"a.xml", "b.txt", "c.doc", "sub/d.xml", "sub/deep/e.txt"}
                File.WriteAllText(root & "/" & name, name)
            Next
            Return root
        End Function

        ''' <summary>
        ''' The root prefix is cut off and backslashes and doubled slashes become single "/", so
        ''' results compare equally whatever separator the utilities return. For example, with root
        ''' "/t/tree", the path "/t/tree\sub\d.xml" becomes "/sub/d.xml".
        ''' </summary>
        Private Shared Function Names(ByVal root As String, ByVal paths As ArrayList) As String()
            Return paths.Cast(Of String)().Select(Function(p) p.Substring(root.Length).Replace("\", "/").Replace("//", "/")).ToArray()
        End Function

        <Fact>
        Public Sub GetFolderInFile_FindsEachFileOnceSorted()
            Dim root As String = NewTree()
            Dim found As New ArrayList
            ' The patterns are split on "/" and *.xml is listed twice, yet each matching file must
            ' appear once, sorted, from every depth; c.doc matches no pattern and is left out.
            Assert.True(F_GetFolderInFile(root, "*.xml/*.txt/*.xml", found))
            Assert.Equal({"/a.xml", "/b.txt", "/sub/d.xml", "/sub/deep/e.txt"}, Names(root, found))

            Dim subFolders As New ArrayList
            ' By default each subfolder ends with a separator; passing False leaves it off.
            Assert.True(F_GetSubfolders(root, subFolders))
            Assert.Equal({"/sub/", "/sub/deep/"}, Names(root, subFolders))
            subFolders.Clear()
            Assert.True(F_GetSubfolders(root, subFolders, False))
            Assert.Equal({"/sub", "/sub/deep"}, Names(root, subFolders))
            Dim files As New ArrayList
            ' Only c.doc matches *.doc anywhere in the tree, so this checks the pattern filter and
            ' not how deep F_GetFiles searches.
            F_GetFiles(root, "*.doc", files)
            Assert.Equal({"/c.doc"}, Names(root, files))
        End Sub

        <Fact>
        Public Sub CopyMoveAndDeleteDirectory()
            Dim root As String = NewTree()
            ' The copy must be recursive, the move must remove its source and the delete must
            ' remove the whole tree; copying a folder that no longer exists must return False.
            Assert.True(F_CopyDirectory(root, folder & "copy"))
            Assert.Equal("sub/deep/e.txt", File.ReadAllText(folder & "copy/sub/deep/e.txt"))
            Assert.True(F_MoveFolder(folder & "copy", folder & "moved"))
            Assert.False(Directory.Exists(folder & "copy"))
            Assert.True(File.Exists(folder & "moved/sub/d.xml"))
            Assert.True(F_DeleteDirectory(folder & "moved"))
            Assert.False(Directory.Exists(folder & "moved"))
            Assert.False(F_CopyDirectory(folder & "moved", folder & "again"))
        End Sub

        <Fact>
        Public Sub GetTempFile_IsANewEmptyFileInTheTempFolder()
            Dim tempFolder As String = ""
            Dim first As String = ""
            Dim second As String = ""
            Assert.True(F_GetTempFolder("", tempFolder))
            ' The folder ends with a backslash even on this system, so callers can append a file
            ' name straight to it.
            Assert.Equal(Path.GetTempPath() & g_tmpNativeFolder & "\", tempFolder)
            Assert.True(F_GetTempFile("", first))
            ' Two calls must give different names, each an existing empty file inside that folder.
            Assert.True(F_GetTempFile("", second))
            Assert.StartsWith(tempFolder, first)
            Assert.NotEqual(first, second)
            Assert.Equal(0, New FileInfo(first).Length)
        End Sub

        <Fact>
        Public Sub UsedFile_KeepsFiveNamesNewestLast()
            Dim used As New ArrayList
            ' At most five names are kept and a name used again moves to the end. Trace: 1,2,3
            ' gives [1,2,3]; 2 again gives [1,3,2]; 4 and 5 give [1,3,2,4,5]; 6 drops the oldest,
            ' 1, leaving [3,2,4,5,6].
            For Each name As String In {"1", "2", "3", "2", "4", "5", "6"}
                Assert.True(F_UsedFile(name, used))
            Next
            Assert.Equal({"3", "2", "4", "5", "6"}, used.Cast(Of String)().ToArray())
        End Sub

        <Fact>
        Public Sub SetFolderOutFile_MapsIntoTheOutputFolder()
            Dim inputs As New ArrayList From {"/in/a.xml", "/in/sub/b.xml"}
            ' The path below the input folder, such as sub/b.xml, is kept below the output folder.
            Assert.Equal({"/out/a.xml", "/out/sub/b.xml"}, F_SetFolderOutFile("/in", inputs, "/out").Cast(Of String)().ToArray())
        End Sub

        <Fact>
        Public Sub CheckHanSuuji_TakesHalfWidthPositiveWholeNumbers()
            Dim message As String = ""
            Assert.True(F_CheckHanSuuji("120", message))
            ' Success clears the message; the failures give three different messages, separating
            ' inputs that could not be checked, numbers with a leading zero, and text that is not
            ' a number.
            Assert.Equal("", message)
            ' Windows' CInt reads full-width digits under a Japanese culture; Mono's throws.
            Assert.False(F_CheckHanSuuji("１２０", message))
            Assert.Equal("チェックが行えませんでした。", message)
            Assert.False(F_CheckHanSuuji("0120", message))
            Assert.Equal("正の整数の半角数字ではありませんでした。", message)
            Assert.False(F_CheckHanSuuji("-1", message))
            Assert.Equal("数字ではありませんでした。", message)
            Assert.False(F_CheckHanSuuji("abc", message))
            Assert.Equal("数字ではありませんでした。", message)
            Assert.False(F_CheckHanSuuji("12a", message))
            Assert.Equal("チェックが行えませんでした。", message)
        End Sub

        <Fact>
        Public Sub FileNames_TakeAnAdditionOrANewExtension()
            Dim changed As String = ""
            ' The addition goes before the extension.
            Assert.Equal("/x/name_2.txt", F_SetFileNameAdd("/x/name.txt", "_2").Replace("\", "/"))
            Assert.True(F_ChangeExtension("/x/name.txt", "hr3", changed))
            Assert.Equal("/x/name.hr3", changed)
            ' When the file already has the target extension, the call returns False and changed
            ' holds the path unchanged.
            Assert.False(F_ChangeExtension("/x/name.hr3", "hr3", changed))
            Assert.Equal("/x/name.hr3", changed)
        End Sub

        <Fact>
        Public Sub GetOSVersion_IsUnknownHere()
            Dim name As String = ""
            ' On this system the version is not recognised, so the call returns False and the name
            ' is 不明.
            Assert.False(F_GetOSVersion(name))
            Assert.Equal("不明", name)
        End Sub

        <Fact>
        Public Sub GetRegTableValue_ReadsTheRegistry()
            ' The test key is created under LocalMachine and always deleted in Finally; reading a
            ' missing subkey returns False and hands back the default.
            Const key As String = "SOFTWARE\B2XMLuTests"
            Microsoft.Win32.Registry.LocalMachine.CreateSubKey(key).SetValue("Name", "value")
            Try
                Dim value As String = ""
                Assert.True(GetRegTableValue(key, "Name", value, "default"))
                Assert.Equal("value", value)
                Assert.False(GetRegTableValue(key & "\Missing", "Name", value, "default"))
                Assert.Equal("default", value)
            Finally
                Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree(key, False)
            End Try
        End Sub

    End Class

End Namespace
