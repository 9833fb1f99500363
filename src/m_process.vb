''' <summary>
''' Holds the application's shared state: its title, paths to Windows, the My documents folder,
''' Perl, the B2 editor, the text editor and IE, a temp folder, and a per-action table of programs.
''' SetFilePath fills the path globals through helper lookups. CheckEditor then picks a program for
''' each action from those paths, so SetFilePath has to run first. F_CheckAppliFile separately
''' confirms that ActivePerl, the B2-xml folder and its required scripts and libraries exist, and
''' logs the first one missing.
''' </summary>
Friend Module m_process

    Public ReturnVal As Integer = 0
    Public g_AppliTitle As String = "B2-xmlユーティリティ"

    Public g_B2Editor As String         'B2エディタの実行ファイル
    Public g_IEBrowsa As String         'IEのパス

    Public g_WindowsPath As String    'Windowsのフォルダ
    Public g_MYBasePath As String   'My文書のフォルダ
    Public g_EditorIni As String    'ユーザー登録のINIファイル
    Public g_TextEditorPath As String    'テキストエディタのフルパス

    '選択したXMLファイルのフルパス
    Public g_SelectXML As String

    Public g_ActivePerlPath As String = ""      'ActivePerlの実行ファイル（パス有）
    Public g_PerlPath As String = ""            'Perlの実行ファイル（パス有）

    Public g_tmpNativeFolder As String = "B2xml"

    ''' <summary>
    ''' Built once when the module initializes. GetTempPath ends with a separator, so a temp folder
    ''' of C:\Temp\ yields C:\Temp\B2xml\.
    ''' </summary>
    Public g_tempPath As String = System.IO.Path.GetTempPath() & g_tmpNativeFolder & "\"
    ''' <summary>
    ''' Four slots, indexes 0 to 3, filled by CheckEditor: open, Visual Diff, source-versus-result
    ''' compare, and direct IE open. An empty string means no program was found.
    ''' </summary>
    Public g_UseEditor(3) As String

    ' パス情報を取得する
    Public Sub SetFilePath()

        Dim workPath As String = ""

        'STEP 1: Windows
        F_GetWindowsPath("", g_WindowsPath)

        'STEP 2: MyBase
        F_GetMyFolder(g_MYBasePath, True)

        'STEP 3: Perl
        F_GetActivePerlPath(g_ActivePerlPath)
        F_GetJPerlPath(g_PerlPath)

        'STEP 4: B2Edit本体
        F_GetB2EditorPath(g_B2Editor, workPath)

        'STEP 5: テキストエディタ
        g_TextEditorPath = g_WindowsPath & "\Notepad.exe"

        ' g_TextEditorPath above is derived from g_WindowsPath, so the Windows step must come
        ' before it.
        F_GetIEPath(g_IEBrowsa)

    End Sub

    ''' <summary>
    ''' Checks ActivePerl, then the B2-xml folder, then each listed file, stopping at the first
    ''' missing item. That item gets one tab-separated error line appended to LogMessage, and False
    ''' is returned. Returns True only when all of them exist.
    ''' </summary>
    Public Function F_CheckAppliFile(ByVal ActivePerlPath As String, _
                                     ByVal B2xmlPath As String, _
                                     ByRef LogMessage As String) As Boolean

        Dim lp As Integer
        ' Upper bound 26 gives 27 entries. The loop below runs to UBound, so adding a file means
        ' raising this bound.
        Dim TargetFile(26) As String

        Try

            'ActivePerlの存在をチェックする
            If Not F_ExistFile(ActivePerlPath, True) Then
                LogMessage = LogMessage & "▲エラー" & vbTab & _
                             "実行に必要なActivePerl「" & ActivePerlPath & "」が存在しません。"
                F_CheckAppliFile = False
                Exit Function
            End If

            'B2-xmlフォルダの存在をチェックする
            If Not F_ExistDirectory(B2xmlPath) Then
                LogMessage = LogMessage & "▲エラー" & vbTab & _
                             "指定されているB2-xmlフォルダ「" & B2xmlPath & "」が存在しません。"
                F_CheckAppliFile = False
                Exit Function
            End If

            '「B2-xmlフォルダ」に必要なファイル
            TargetFile(0) = "MCB2-conv.pl"
            TargetFile(1) = "JepaX.pl"
            TargetFile(2) = "P1Export.pl"
            TargetFile(3) = "P1Import.pl"
            TargetFile(4) = "P2Export.pl"
            TargetFile(5) = "P2Import.pl"
            TargetFile(6) = "PMmake.pl"
            TargetFile(7) = "RepEncoding.pl"
            TargetFile(8) = "xmlsplit.pl"

            '1. BASEフォルダ
            TargetFile(9) = "BASE\BASE.p2s"
            TargetFile(10) = "BASE\BASE.pm"
            TargetFile(11) = "BASE\BASE.pmb"

            '2. MCB2フォルダ
            TargetFile(12) = "MCB2\Document.pm"
            TargetFile(13) = "MCB2\MCB2defs.pm"
            TargetFile(14) = "MCB2\P1Export.pm"
            TargetFile(15) = "MCB2\P1Import.pm"
            TargetFile(16) = "MCB2\P2Export.pm"
            TargetFile(17) = "MCB2\P2Import.pm"
            TargetFile(18) = "MCB2\Style.pm"
            TargetFile(19) = "MCB2\SubstRule.pm"
            TargetFile(20) = "MCB2\XMLRef.pm"

            '3. XMLSPフォルダ
            TargetFile(21) = "XMLSP\Content.pm"
            TargetFile(22) = "XMLSP\Parser.pm"
            TargetFile(23) = "XMLSP\XMLdefs.pm"
            TargetFile(24) = "CodeConvert.dll"

            '4. オートシェル
            TargetFile(25) = "B2autoExecVersion.exe"
            TargetFile(26) = "B2autoShell.dll"

            '必要なファイルの存在をチェックする
            For lp = 0 To UBound(TargetFile)

                ' Names are appended to B2xmlPath directly, so it must end in a backslash:
                ' C:\B2xml\ plus BASE\BASE.pm gives C:\B2xml\BASE\BASE.pm.
                If Not F_ExistFile(B2xmlPath & TargetFile(lp), True) Then
                    LogMessage = LogMessage & "▲エラー" & vbTab & _
                                 "実行に必要なファイル「" & B2xmlPath & TargetFile(lp) & "」が存在しません。"
                    F_CheckAppliFile = False
                    Exit Function
                End If

            Next

            F_CheckAppliFile = True

        Catch ex As Exception
            ' An exception also returns False but adds nothing to LogMessage.
            F_CheckAppliFile = False
        End Try

    End Function

    '使用可能なエディタを調べる
    Public Sub CheckEditor()

        '開く
        If F_ExistFile(g_TextEditorPath, True) Then
            ' Slot 0 takes only the text editor. These checks rely on the paths set by
            ' SetFilePath.
            g_UseEditor(0) = g_TextEditorPath
        Else
            g_UseEditor(0) = ""
        End If

        'Visual Diff
        If F_ExistFile(g_B2Editor, True) Then
            ' Slots 1 and 2 prefer the B2 editor and fall back to the text editor. With the B2
            ' editor missing but Notepad present, both get the Notepad path.
            g_UseEditor(1) = g_B2Editor
        Else
            If F_ExistFile(g_TextEditorPath, True) Then
                g_UseEditor(1) = g_TextEditorPath
            Else
                g_UseEditor(1) = ""
            End If
        End If

        '比較(ソースと完成形)
        If F_ExistFile(g_B2Editor, True) Then
            g_UseEditor(2) = g_B2Editor
        Else
            If F_ExistFile(g_TextEditorPath, True) Then
                g_UseEditor(2) = g_TextEditorPath
            Else
                g_UseEditor(2) = ""
            End If
        End If

        '直接開く(IE)
        If F_ExistFile(g_IEBrowsa, True) Then
            ' Slot 3 prefers IE, then the text editor, then empty.
            g_UseEditor(3) = g_IEBrowsa
        Else
            If F_ExistFile(g_TextEditorPath, True) Then
                g_UseEditor(3) = g_TextEditorPath
            Else
                g_UseEditor(3) = ""
            End If
        End If

    End Sub

End Module
