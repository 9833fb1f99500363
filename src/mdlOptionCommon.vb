Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports System
Imports System.Text
Imports System.Runtime.InteropServices
''' <summary>
''' Shared helper routines. The file and folder utilities here report success as a Boolean, an empty
''' string or a default instead of throwing. Encoding detection and conversion go through the native
''' CodeConvert.dll. Other routines find Perl interpreters and run Perl scripts, batch files and
''' generated Perl filters through quoted command lines. Nearly every routine catches its own
''' exceptions, so callers must check return values. Temporary files come from F_GetTempFile, which
''' ties many routines to g_DefaultTempPath and to the per-process folder name in
''' m_process.g_tmpNativeFolder.
''' </summary>
Module mdlOptionCommon

    '読み込みファイルのコードを返します。
    Public Declare Function GetEncodingType Lib "CodeConvert.dll" Alias "GetEncodingType" (ByVal FileName As String) As Integer

    '読み込みファイルのコードを返します。（UTF-16Bigに対応）
    Public Declare Function GetEncodingType2 Lib "CodeConvert.dll" Alias "GetEncodingType2" (ByVal FileName As String) As Integer

    'Shift-JIS（シフトJIS）形式のデータをUnicode形式に変換する関数 
    Public Declare Function CvtSjis2UnicodeFile Lib "CodeConvert.dll" Alias "CvtSjis2UnicodeFile" (ByVal sjisFile As String,
    ByVal unicodeFile As String) As Boolean

    'Unicode形式のデータをShift-JIS(シフトJIS）形式に変換する関数
    Public Declare Function CvtUnicode2SjisFile Lib "CodeConvert.dll" Alias "CvtUnicode2SjisFile" (ByVal unicodeFile As String,
    ByVal sjisFile As String) As Boolean

    'Mds形式かを返します。
    Public Declare Function IsMdsCode Lib "CodeConvert.dll" Alias "IsMdsCode" (ByVal codeString As String) As Boolean


    ' （Shift-JIS（シフトJIS）から共有モードでのUnicode変換）
    '引数flagにTrueをセットすると排他制御になります。
    Public Declare Sub ShareExclusive Lib "CodeConvert.dll" (ByVal flag As Boolean)

    ' （Unicode+直列データ変換関数 ）
    Public Declare Function CvtUnicodeS2UnicodeGFile Lib "CodeConvert.dll" Alias "CvtUnicodeS2UnicodeGFile" (ByVal unicodeFile As String,
        ByVal sjisFile As String) As Boolean


    '２.最新のMC-B2(xml)のバージョンを取得します。
    Public Declare Function GetTopVersion Lib "B2autoShell.dll" Alias "GetTopVersion" () As String


    'ファイルの内容からmimeタイプを判定するAPI
    Public Declare Function FindMimeFromData Lib "urlmon.dll" (ByVal pBC As System.IntPtr, _
    <MarshalAs(UnmanagedType.LPWStr)> ByVal pwzUrl As String, _
    <MarshalAs(UnmanagedType.LPArray, ArraySubType:=UnmanagedType.I1, SizeParamIndex:=3)> ByVal pBuffer As Byte(), _
    ByVal cbSize As Integer, <MarshalAs(UnmanagedType.LPWStr)> ByVal pwzMimeProposed As String, _
    ByVal dwMimeFlags As Integer, _
    ByRef ppwzMimeOut As System.IntPtr, _
    ByVal dwReserved As Integer) As Integer


    ''' <summary>
    ''' Shell32 lookup that writes the executable associated with lpFile's type into lpResult.
    ''' F_GetProgName follows the Win32 convention for this call: a return value above 32 means
    ''' success, and 32 or less is an error code.
    ''' </summary>
    Public Declare Function FindExecutable Lib "shell32.dll" (ByVal lpFile As String, ByVal lpDirectory As String, ByVal lpResult As StringBuilder) As Integer

    ''' <summary>
    ''' Native export that writes the style file of a document to pStyPath. F_GetStyleFile accepts
    ''' the result only when this returns True and the style file then exists with non-zero size.
    ''' </summary>
    Public Declare Function GetStyFromDocument Lib "MorXmlApi.dll" (ByVal pDocPath As String, ByVal pStyPath As String) As Boolean

    '    //Windows3.0以降（NT3.1も含む）、95、NTSP3以降：GetShortPathName
    Private Declare Auto Function GetShortPathName Lib "kernel32.dll" (ByVal path As String, ByVal shortPath As System.Text.StringBuilder, ByVal shortPathLength As Integer) As Integer


    'デフォルトのテンポラリーパス
    Public g_DefaultTempPath As String = Application.StartupPath & "\Temp\"

    'iniファイルから数値を取得する関数
    Public Function F_GetIniFileValue(ByVal IniFileName As String,
                                      ByVal SectionName As String,
                                      ByVal KeyName As String,
                                      ByVal DefaultValue As String,
                                      ByRef getValue As String) As Boolean
        ' The 256-character capacity is passed as the buffer size, so GetPrivateProfileString cuts
        ' a value off at 255 characters plus the terminator.
        Dim rvv As New StringBuilder(256)
        Try
            ' When the section or key is absent, the API copies DefaultValue into the buffer, so a
            ' missing key still returns True with the default. The Catch only handles failures of
            ' the call itself, such as a missing entry point.
            IniApi.GetPrivateProfileString(SectionName, KeyName, DefaultValue, rvv, Convert.ToUInt32(rvv.Capacity), IniFileName)
            getValue = rvv.ToString
            Return True
        Catch ex As Exception
            ' On an exception the caller still receives DefaultValue, so getValue is never left
            ' unset.
            getValue = DefaultValue
            Return False
        End Try
    End Function

    'iniファイルへの数値の書込み関数
    Public Function F_WriteIniFileValue(ByVal IniFileName As String,
                                        ByVal SectionName As String,
                                        ByVal KeyName As String,
                                        ByVal setValue As String) As Boolean
        Try
            ' True means only that the call did not throw; the numeric result of
            ' WritePrivateProfileString is not examined.
            IniApi.WritePrivateProfileString(SectionName, KeyName, setValue, IniFileName)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


    'レジストリから数値を取得する関数
    Public Function GetRegTableValue(ByVal rKeyName As String, ByVal rGetValueName As String, ByRef getValue As String, ByVal DefValue As String) As Boolean
        Dim regkey As Microsoft.Win32.RegistryKey = Nothing
        Try
            ' Opens the key read-only under HKEY_LOCAL_MACHINE. A missing key gives Nothing here,
            ' and a missing value makes GetValue return Nothing; in both cases the ToString on the
            ' next line throws NullReferenceException, which is the path to DefValue.
            regkey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(rKeyName)
            ' Only NullReferenceException is caught below, so other failures, such as a security
            ' exception from OpenSubKey, reach the caller.
            getValue = regkey.GetValue(rGetValueName).ToString
            regkey.Close()
            Return True
        Catch ex As NullReferenceException
            ' regkey is still Nothing when the key itself was missing, hence the test before
            ' Close.
            If regkey IsNot Nothing Then regkey.Close()
            getValue = DefValue
            Return False
        End Try
    End Function

    '機能：ファイルのコードをファイルから取得する関数
    '返却: True          ：取得成功 
    '      False         ：取得失敗
    Public Function F_GetFileEncodeNo(ByVal FileName As String,
                                ByRef EncodeNo As Integer,
                                ByRef ErrMessage As String) As Boolean

        ' F_ExistFile with its default SizeMode treats a zero-byte file as absent, so an empty
        ' file is reported as missing rather than given an encoding number.
        If F_ExistFile(FileName) = False Then
            ErrMessage = "「" & FileName & "」が存在しません。"
            EncodeNo = 0
            Return False
        End If

        Try
            '源ルーチンに合わせて修正
            ShareExclusive(False)
            ' Share mode is set to non-exclusive (False) before detection. EncodeNo receives the
            ' raw code from GetEncodingType2; F_GetEncoding shows how those codes map to .NET
            ' encodings, and F_CodeConvert treats 0 as a failed file access.
            EncodeNo = GetEncodingType2(FileName)
        Catch ex As Exception
            ErrMessage = "ファイルのエンコード取得エラー。"
            EncodeNo = 0
            Return False
        End Try

        ' True means only that the native call returned. A code of 0 still comes back as True, so
        ' callers such as F_CodeConvert test the value themselves.
        Return True

    End Function


    '機能：ファイルのコードを変換する関数
    '返却: True          ：変換成功 
    '      False         ：変換失敗
    Public Function F_CodeConvert(ByVal inFileName As String,
           ByVal outFileName As String,
           ByVal ConvMode As Integer,
           ByVal CopyMode As Boolean,
           ByRef ErrMessage As String) As Boolean

        ' The input must exist with non-zero size; an empty input fails here with the not-found
        ' message.
        If F_ExistFile(inFileName) = False Then
            ErrMessage = "「" & inFileName & "」が存在しません。"
            Return False
        End If

        Try
            If ConvMode = 0 Then
                ErrMessage = "変換モードを指定してください。"
                Return False
            End If

            ' Valid modes: 1 produces Unicode from ANSI, 2 produces ANSI from Unicode, and 3 runs
            ' the Unicode-to-Unicode conversion on Unicode input. Mode 0 has its own message
            ' above, so only negative values and values above 3 reach this test.
            If ConvMode < 1 Or 3 < ConvMode Then
                ErrMessage = "変換モードは、1～3で指定してください。"
                Return False
            End If
        Catch ex As Exception
            ErrMessage = "変換モードが正しくありません。"
            Return False
        End Try


        ' Any exception from setting the share mode is swallowed, so a failing call does not stop
        ' the conversion.
        Try
            '源ルーチンに合わせて変更
            ShareExclusive(False)
        Catch ex As Exception
        End Try

        Dim orgEncodeNo As Integer = 0

        ' When detection fails, ErrMessage is already filled by F_GetFileEncodeNo and is passed
        ' straight back.
        If F_GetFileEncodeNo(inFileName, orgEncodeNo, ErrMessage) = False Then
            Return False
        End If

        Dim templName As String = ""

        F_GetTempFile(g_DefaultTempPath & "ansitouni.tmp", templName)

        ' The branch depends on the detected code and ConvMode together. Example: a Shift_JIS file
        ' (code 1) with ConvMode 2 is already in the target form. With CopyMode True it is only
        ' copied to outFileName; with CopyMode False the call fails with the message that the file
        ' is ANSI.
        Select Case orgEncodeNo
              '２ANSI（Shift_JIS）コード	
            Case 0
                ' Code 0 comes from the native detector when it cannot read the file, so no
                ' conversion is tried.
                ErrMessage = "ファイル検索やファイルアクセスに失敗しました。"
                Return False
            Case 1, 2
                If ConvMode = 1 Then

                    Try
                        ' The DLL reports failure as False. An exception, for example a missing
                        ' DLL, leads to the same message, so callers cannot tell the two apart.
                        If CvtSjis2UnicodeFile(inFileName,
                                             outFileName) = False Then
                            ErrMessage = "ANSIからUnicodeへの変換に失敗しました。"
                            Return False
                        End If
                        Return True
                    Catch ex As Exception
                        ErrMessage = "ANSIからUnicodeへの変換に失敗しました。"
                        Return False
                    End Try

                ElseIf ConvMode = 2 Then

                    ' CopyMode lets callers that always want an output file treat input that is
                    ' already ANSI as a success. F_CopyFile overwrites an existing outFileName.
                    If CopyMode = True Then
                        'ファイルをコピー

                        Dim cpFile As Boolean = F_CopyFile(inFileName,
                                                    outFileName,
                                                    True)
                        If cpFile = False Then
                            ErrMessage = "ファイルがコピーできませんでした。"
                            Return False
                        End If

                        Return True
                    Else
                        ErrMessage = "ファイルがANSIです。"
                        Return False
                    End If
                Else
                    ' ConvMode 3 on ANSI input is rejected, because the Unicode-to-Unicode
                    ' conversion only applies to Unicode input.
                    ErrMessage = "ファイルがANSIです。"
                    Return False
                End If
            ' Codes 3 to 6 form the Unicode family: little- and big-endian UTF-16 and UTF-8, as
            ' F_GetEncoding maps them.
            Case 3, 4, 5, 6
                If ConvMode = 1 Then

                    ' The mirror case of the ANSI branch: Unicode input with ConvMode 1 is copied
                    ' when CopyMode is True and rejected otherwise.
                    If CopyMode = True Then
                        'ファイルをコピー

                        Dim cpFile As Boolean = F_CopyFile(inFileName,
                                                    outFileName,
                                                    True)
                        If cpFile = False Then
                            ErrMessage = "ファイルがコピーできませんでした。"
                            Return False
                        End If
                        Return True
                    Else
                        ErrMessage = "ファイルはUnicodeです。"
                        Return False
                    End If
                ElseIf ConvMode = 2 Then
                    Try
                        ' Mode 2 on Unicode input is the case used by most callers in this module,
                        ' which pass mode 2 with CopyMode True to get an ANSI file whatever the
                        ' input was.
                        If CvtUnicode2SjisFile(inFileName,
                                               outFileName) = False Then
                            ErrMessage = "UnicodeからANSIへの変換に失敗しました。"
                            Return False
                        End If
                        Return True
                    Catch ex As Exception
                        ErrMessage = "UnicodeからANSIへの変換に失敗しました。"
                        Return False
                    End Try

                Else
                    Try
                        ' Mode 3 on Unicode input runs the DLL's Unicode-to-Unicode conversion;
                        ' its failures and exceptions share one message.
                        If CvtUnicodeS2UnicodeGFile(inFileName,
                                               outFileName) = False Then
                            ErrMessage = "UnicodeからUnicodeへの変換に失敗しました。"
                            Return False
                        End If
                        Return True
                    Catch ex As Exception
                        ErrMessage = "UnicodeからUnicodeへの変換に失敗しました。"
                        Return False
                    End Try


                End If
            ' Any code above 6 from the detector is treated as a detection error.
            Case Else
                ErrMessage = "ファイルのエンコード取得エラー。"
                Return False
        End Select

    End Function

    '機能：Windows のパスを返します。
    '返却: True          ：検索成功 Path 設定
    '      False         ：検索失敗
    Public Function F_GetWindowsPath(ByVal DefFolder As String,
                                                ByRef WindowsPath As String) As Boolean
        Try
            ' GetEnvironmentVariable returns Nothing instead of throwing when windir is unset,
            ' which leaves WindowsPath as Nothing with a True result. DefFolder, or the literal
            ' default when DefFolder is empty, is used only when reading the environment throws.
            WindowsPath = System.Environment.GetEnvironmentVariable("windir")
            Return True
        Catch ex As Exception
            If DefFolder = "" Then
                '一応Win95のデフォルトパスを設定
                WindowsPath = "C:\WINDOWS"
            Else
                WindowsPath = DefFolder
            End If
            Return False
        End Try
    End Function

    'フォルダーを作成します。
    Public Function F_MakeFolder(ByVal FolderName As String) As Boolean

        Try
            ' CreateDirectory also creates missing parent folders, so a nested path is built in
            ' one call; an existing folder is left alone and still gives True.
            If F_ExistDirectory(FolderName) = False Then
                System.IO.Directory.CreateDirectory(FolderName)
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    '機能：Temp フォルダーを返します。(C:\windows\Temp\xxxxxxx)
    '返却： True          ：検索成功 Folder 設定
    '      False         ：検索失敗
    Public Function F_GetTempFolder(ByVal DefFolder As String,
                                    ByRef TempFolder As String) As Boolean
        Try
            ' The result is the user temp path plus the per-process folder name from
            ' m_process.g_tmpNativeFolder, with a trailing backslash so file names can be appended
            ' directly. The folder is created on demand. If anything throws, TempFolder is set to
            ' DefFolder instead.
            TempFolder = System.IO.Path.GetTempPath & m_process.g_tmpNativeFolder & "\"
            If F_ExistDirectory(TempFolder) = False Then
                F_MakeFolder(TempFolder)
            End If
            Return True
        Catch ex As Exception
            TempFolder = DefFolder
            Return False
        End Try
    End Function

    '機能：テンポラリファイル名を返します。(C:\windows\Temp\hogehoge.tmp)
    '返却： True          ：検索成功 File 設定
    '      False         ：検索失敗
    Public Function F_GetTempFile(ByVal DefFile As String,
                                    ByRef TempFile As String) As Boolean
        Try

            ' GetTempFileName creates a uniquely named empty file in the user temp folder; only
            ' its name is kept here.
            TempFile = System.IO.Path.GetTempFileName()
            Dim tmpFile As String = TempFile

            Dim Folder As String = ""
            ' The Boolean from F_GetTempFolder is ignored. On failure Folder holds
            ' g_DefaultTempPath, the Temp folder under the application's startup path.
            F_GetTempFolder(g_DefaultTempPath, Folder)

            ' The unique name is moved under the per-process folder. Example: ...\Temp\tmpA1B2.tmp
            ' becomes ...\Temp\<g_tmpNativeFolder>\tmpA1B2.tmp.
            TempFile = Folder & F_GetFileName(TempFile)

            ' Creating the file reserves the name, so callers get an existing empty file. Because
            ' F_ExistFile treats empty files as absent, callers can still use an existence test on
            ' this name to see whether anything was written to it.
            System.IO.File.Create(TempFile).Close()
            ' F_DeleteFile tests existence with SizeMode False, so the zero-byte original in the
            ' user temp folder is removed.
            F_DeleteFile(tmpFile)
            Return True
        Catch ex As Exception
            ' On any failure the caller's DefFile name is handed back as given; it is not created.
            TempFile = DefFile
            Return False
        End Try
    End Function

    '機能：ActivePerlパスを返します。
    '返却: True          ：False
    '      False         ：False
    Public Function F_GetActivePerlPath(ByRef ActivePerlPath As String) As Boolean
        Dim DefPath As String = "C:\Morisawa\ActivePerl\BIN\MSWin32-x86-object\JPERL.EXE"
        Try
            ' The MPERL environment variable is read through Environ, which returns an empty
            ' string when the variable is unset.
            Dim perlPath As String = F_GetFolderPath(Environ("MPERL")) & "\PERL.EXE"
            If F_ExistFile(perlPath) = False Then
                ActivePerlPath = ""
                Return False
            End If
            ActivePerlPath = Environ("MPERL") & "\JPERL.EXE"
            If (F_ExistFile(ActivePerlPath)) Then
                Return True
            Else
                ' The fixed default path is handed back with False, so a caller can still try it.
                ActivePerlPath = DefPath
                Return False
            End If
        Catch ex As Exception
            ActivePerlPath = DefPath
            Return False
        End Try
    End Function

    '機能：jperlパスを返します。
    '返却: True          ：False
    '      False         ：False
    Public Function F_GetJPerlPath(ByRef PerlPath As String) As Boolean
        Dim DefPath As String = "C:\morisawa\Perl\bin\jperl.exe"
        Try

            ' Search order: the registry value under HKLM, then the perl entry of the ini file in
            ' the Windows folder, then a Perl folder beside the application's parent folder, then
            ' each PATH entry, then the fixed default. The first candidate that exists with
            ' non-zero size wins.
            If (GetRegTableValue("SOFTWARE\MORISAWA\Shared", "JperlFullPath", PerlPath, "") AndAlso PerlPath <> "") Then
                ' The stored value is treated as a folder ending in a backslash; "bin\JPerl.exe"
                ' is appended without adding one.
                PerlPath = PerlPath & "bin\JPerl.exe"
                If (F_ExistFile(PerlPath)) Then
                    Return True
                End If
            End If
            Dim windowsFolder As String = ""
            ' The Boolean from F_GetWindowsPath is ignored; the ini path is built from whatever
            ' windowsFolder holds.
            F_GetWindowsPath("", windowsFolder)
            ' An absent key yields the empty default, and the empty result is rejected by the <>
            ' "" test.
            If (F_GetIniFileValue(windowsFolder & "\morisawa.ini", "PATH", "perl", "", PerlPath) AndAlso PerlPath <> "") Then
                PerlPath = PerlPath & "bin\JPerl.exe"
                If (F_ExistFile(PerlPath)) Then
                    Return True
                End If
            End If

            '親フォルダにあるか調べる。
            PerlPath = System.IO.Directory.GetParent(Application.StartupPath).ToString & "\Perl\bin\Jperl.exe"
            If (F_ExistFile(PerlPath)) Then
                Return True
            End If

            ' PATH is split on semicolons and each entry is probed for jperl.exe in the order PATH
            ' lists it.
            Dim wPath As String() = Split(Environ("path"), ";")
            Dim j As Integer

            For j = 0 To UBound(wPath)
                ' Entries wrapped in double quotes are unwrapped. Example: "C:\My Perl" is 12
                ' characters with its quotes, so it passes the length test, and Mid from position
                ' 2 for 10 characters gives C:\My Perl. Quoted entries of 3 characters or fewer
                ' are left as they are.
                If Left(wPath(j), 1) = """" And Right(wPath(j), 1) = """" And Len(wPath(j)) > 3 Then
                    wPath(j) = Mid(wPath(j), 2, Len(wPath(j)) - 2)
                End If
                PerlPath = wPath(j) & "\jperl.exe"
                If (F_ExistFile(PerlPath)) Then
                    Return True
                End If
            Next j
            ' Last resort is the fixed default path, which is still checked for existence.
            PerlPath = DefPath
            If (F_ExistFile(PerlPath)) Then
                Return True
            End If
            Return False
        Catch ex As Exception
            ' Exceptions land here. For example, if the startup folder is a drive root, GetParent
            ' returns Nothing and the ToString call throws.
            PerlPath = DefPath
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Same search as F_GetJPerlPath, for a perl5.8.8.exe interpreter: a different registry key and
    ''' value, no ini-file step, then the parent-folder, PATH and fixed-default probes.
    ''' </summary>
    Public Function F_GetActivePerl588Path(ByRef PerlPath As String) As Boolean
        Dim DefPath As String = "C:\Morisawa\MXP\xt_soft\perl\bin\perl5.8.8.exe"
        Try

            If (GetRegTableValue("Software\MORISAWA\WordReplacer\Settings", "PerlPath", PerlPath, "") AndAlso PerlPath <> "") Then
                PerlPath = PerlPath & "bin\perl5.8.8.exe"
                If (F_ExistFile(PerlPath)) Then
                    Return True
                End If
            End If

            '親フォルダにあるか調べる。
            PerlPath = System.IO.Directory.GetParent(Application.StartupPath).ToString & "\Perl\bin\perl5.8.8.exe"
            If (F_ExistFile(PerlPath)) Then
                Return True
            End If
            Dim wPath As String() = Split(Environ("path"), ";")
            Dim j As Integer

            For j = 0 To UBound(wPath)
                If Left(wPath(j), 1) = """" And Right(wPath(j), 1) = """" And Len(wPath(j)) > 3 Then
                    wPath(j) = Mid(wPath(j), 2, Len(wPath(j)) - 2)
                End If
                PerlPath = wPath(j) & "\perl5.8.8.exe"
                If (F_ExistFile(PerlPath)) Then
                    Return True
                End If
            Next j
            PerlPath = DefPath
            If (F_ExistFile(PerlPath)) Then
                Return True
            End If
            Return False
        Catch ex As Exception
            PerlPath = DefPath
            Return False
        End Try
    End Function

    '機能：ファイルの存在を確認します。
    '      サイズ０は存在としない。
    '返却: True          ：存在する
    '      False         ：存在しない
    Public Function F_ExistFile(ByVal FileName As String,
                                Optional ByVal SizeMode As Boolean = True) As Boolean
        ' With SizeMode True, the default, a zero-byte file counts as absent, so F_ExistFile(x)
        ' means "exists and has content"; pass False for plain existence. File.Exists returns
        ' False for folders, invalid paths and Nothing, so those reach the final False.
        Try
            If System.IO.File.Exists(FileName) = True Then
                If SizeMode = False Then
                    Return True
                Else
                    If (F_CheckFileSize(FileName) = False) Then
                        Return False
                    End If
                    Return True
                End If
            End If
        Catch ex As Exception
            Return False
        End Try
        Return False
    End Function

    '機能：ファイルのサイズ０は存在としない。
    '返却: True          ：存在する
    '      False         ：存在しない
    Public Function F_CheckFileSize(ByVal FullName As String) As Boolean
        Dim fileSize As Long
        Try
            ' FileInfo.Length throws FileNotFoundException for a missing file. The Catch turns
            ' that into False, the same result as a zero size.
            Dim fi As New System.IO.FileInfo(FullName)
            fileSize = fi.Length
            If fileSize = 0 Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function


    'フォルダーの存在を確認します。
    Public Function F_ExistDirectory(ByVal FolderName As String) As Boolean
        Try
            ' A trailing backslash is added before the test; Directory.Exists accepts the path
            ' with or without it.
            If Right(FolderName, 1) <> "\" Then
                FolderName = FolderName & "\"
            End If
            If System.IO.Directory.Exists(FolderName) = True Then
                Return True
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function

    '指定したソースファイルを複製する機能を提供します。
    Public Function F_CopyFile(ByVal sourceFileName As String,
                               ByVal destFileName As String,
                               ByVal overwrite As Boolean) As Boolean
        Try
            ' Windows refuses to copy a file onto itself; Mono's File.Copy empties it instead.
            If System.IO.Path.GetFullPath(sourceFileName).Replace("\", "/") = System.IO.Path.GetFullPath(destFileName).Replace("\", "/") Then Return False
            ' With overwrite False, an existing destination makes File.Copy throw and the result
            ' is False. After copying, the destination is checked again with the size-aware
            ' F_ExistFile, so copying an empty source reports False even though the copy exists.
            System.IO.File.Copy(sourceFileName, destFileName, overwrite)
            If Not F_ExistFile(destFileName) Then
                Return False
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    '機能： PerlProgramを実行する。
    '            引数:wordrep3.pl,入力ファイル,出力ファイル,変換テーブルファイル,一発置換用Perlファイル
    '返却: True          ：成功
    '      False         ：失敗
    Public Function F_ExecutePerl(ByVal PerlPath As String,
                                  ByVal progName As String,
                                  ByVal argument As String,
                                  ByRef ErrMessage As String) As Boolean

        ' ErrMessage is cleared first, so a True result always comes with an empty message.
        ErrMessage = ""

        If F_ExistFile(progName) = False Then
            ErrMessage = "プログラムが存在しません。"
            Return False
        End If


        ' Command line: the interpreter path unquoted, then the script path in quotes, then
        ' argument verbatim. Example: C:\perl\bin\perl.exe "C:\App\x.pl" "in.txt" "out.txt".
        ' Callers quote their own arguments inside argument.
        Dim command As String = PerlPath & " " + """" + progName + """" & " " + argument
        ' Shell with Wait True and timeout -1 blocks the calling thread until the process exits,
        ' then returns 0. The script's own exit code is not seen, so callers judge success by
        ' checking output files. Shell throws if the interpreter cannot be started; this method
        ' has no Try, so that exception reaches the caller.
        If Shell(command, AppWinStyle.Hide, True, -1) <> 0 Then
            ErrMessage = "実行に失敗しました。"
            Return False
        End If
        Return True
    End Function

    ' 長ファイル名のパスを８３形式の短ファイル名のパスに変換
    Public Function F_GetDosShortPathName(ByVal strLongPath As String) As String
        Try
            '最初にファイルの存在をチェック
            Dim fileExisted As Boolean = True
            ' GetShortPathName only resolves paths that exist, so a missing file is created empty
            ' for the call and deleted afterwards. This lets output files that scripts have not
            ' written yet still get short names.
            If F_ExistFile(strLongPath) = False Then
                fileExisted = False
                System.IO.File.Create(strLongPath).Close()
            End If

            ' 80 characters holds most short paths; the retry below handles longer ones.
            Dim aryShortPath As StringBuilder = New StringBuilder(80)
            ' Mono cuts a Declare's string when it copies it back; the parentheses hand it a copy.
            Dim shortPathLength As Integer = GetShortPathName((strLongPath), aryShortPath, aryShortPath.Capacity)
            ' Example: a 95-character short path makes the first call return 96 (length plus
            ' terminator). That exceeds the capacity of 80, so the buffer grows to 96 and the call
            ' is repeated.
            If shortPathLength > aryShortPath.Capacity Then
                ' Too small a buffer gives back the length it needs: ask again with that length.
                aryShortPath.Capacity = shortPathLength
                shortPathLength = GetShortPathName((strLongPath), aryShortPath, aryShortPath.Capacity)
            End If
            ' The placeholder file is removed before returning, so only the name string is kept.
            If fileExisted = False Then F_DeleteFile(strLongPath)

            ' The Catch also returns the long path, for example when File.Create throws because
            ' the folder does not exist.
            If shortPathLength = 0 Then
                ' ファイル、ディレクトリがあるパスを指定していない場合は元のパスを返す
                Return strLongPath
            Else
                Return aryShortPath.ToString()
            End If
        Catch ex As Exception
            Return strLongPath
        End Try
    End Function

    '機能： 一発置換PerlProgramを実行する。
    '          引数:wordrep3.pl,入力ファイル,出力ファイル,変換テーブルファイル
    '返却: True          ：成功
    '      False         ：失敗
    Public Function F_WordRepExecutePerl(ByVal inFileName As String,
                                         ByVal outFileName As String,
                                         ByVal TableFileName As String,
                                         ByVal MultiLine As Boolean,
                                         ByRef ErrMessage As String) As Boolean


        'テンポラリの一発置換用プログラムファイルを作成
        Dim progPFileName As String = ""
        ' progPFileName names the generated substitution program. wordrep3.pl receives it as its
        ' fourth argument, and the second Perl run executes it. F_GetTempFile creates it empty
        ' beforehand.
        If F_GetTempFile("", progPFileName) = False Then
            '一応
            progPFileName = Application.StartupPath & "\wordRepsub.pl"
        End If

        '引数をまとめる
        Dim app_qx As String


        ' Short 8.3 forms keep long names and spaces out of the command line. outFileName may not
        ' exist yet; F_GetDosShortPathName handles that case by creating it briefly.
        inFileName = F_GetDosShortPathName(inFileName)
        outFileName = F_GetDosShortPathName(outFileName)
        TableFileName = F_GetDosShortPathName(TableFileName)

        ' Five quoted arguments in this order: input, output, table, generated program, MultiLine.
        ' MultiLine is a Boolean concatenated as text, so the script receives "True" or "False".
        app_qx = """" & inFileName & """" & " " & """" & outFileName & """" & " " & """" _
                 & TableFileName & """" & " " & """" & progPFileName & """" & " " & """" _
                 & MultiLine & """"

        '一発置換プログラムファイルを作成する
        If F_ExecutePerl(m_process.g_PerlPath, Application.StartupPath & "\" & "wordrep3.pl", app_qx, ErrMessage) = False Then
            ' If the generation step fails, the program is not run, and ErrMessage comes from
            ' F_ExecutePerl.
            Return False
        End If

        '一発置換ファイルを実行する。
        If (F_ExecutePerl(m_process.g_PerlPath, progPFileName, "", ErrMessage) = False) Then
            ' The generated program is run with no arguments of its own.
            Return False
        End If

        '出力ファイルの存在チェック
        If F_ExistFile(outFileName) = False Then
            ' Shell's result cannot show whether the scripts worked, so an output file with
            ' non-zero size is the real test of success.
            ErrMessage = "出力ファイルは作成されませんでした。"
            Return False
        End If

        Return True
    End Function

    'フォルダーを削除する。
    Public Function F_DeleteDirectory(ByVal FolderName As String) As Boolean
        Try
            If F_ExistDirectory(FolderName) Then
                ' DeleteAllContents removes nested files and folders as well. Success is judged by
                ' checking afterwards that the folder is gone.
                My.Computer.FileSystem.DeleteDirectory(FolderName, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
            End If
            If F_ExistDirectory(FolderName) = False Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
    'ファイルをデフォルトプログラムで開く。
    Public Function F_OpenFile(ByVal FileName As String) As Boolean
        If F_ExistFile(FileName, True) = False Then
            Return False
        End If
        Try
            Dim ProgName As String = ""
            ' F_GetProgName resolves the associated executable through the Shell32 lookup.
            If F_GetProgName(FileName, ProgName) = False Then
                Return False
            End If
            If F_ExistFile(ProgName, True) = False Then
                Return False
            End If
            Dim command As String = "" & """" & ProgName & """" & " " & """" & FileName & """"
            ' The program is launched with the file as its single quoted argument and is not
            ' waited for (Wait False), so True means only that the launch did not throw.
            Shell(command, AppWinStyle.NormalFocus, False, -1)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    'ファイルの関連付けられている実行プログラムを取得する
    Public Function F_GetProgName(ByVal FileName As String,
                                  ByRef ProgName As String) As Boolean

        Try
            ProgName = ""

            If F_ExistFile(FileName) = False Then
                Return False
            End If

            Dim lpResult As New StringBuilder(255)
            ' Mono throws copying a Declare's Nothing string back; an empty directory is the same here.
            If FindExecutable(FileName, "", lpResult) > 32 Then
                ProgName = lpResult.ToString
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Maps Environment.OSVersion's platform and major/minor numbers to a display name. Only the
    ''' listed combinations are named. Any other, including major 6 with a minor other than 0 and
    ''' every later major, leaves "不明" and returns False. Example: Win32NT 5.1 gives Windows XP and
    ''' True.
    ''' </summary>
    Public Function F_GetOSVersion(ByRef windowsName As String) As Boolean
        Dim os As OperatingSystem

        Try
            os = System.Environment.OSVersion

            windowsName = "不明"
            Select Case os.Platform
                Case PlatformID.Win32Windows
                    Select Case os.Version.Major
                        Case 4
                            Select Case os.Version.Minor
                                Case 0
                                    windowsName = "Windows 95"
                                Case 10
                                    windowsName = "Windows 98"
                                Case 90
                                    windowsName = "Windows Me"
                            End Select
                    End Select

                Case PlatformID.Win32NT
                    Select Case os.Version.Major
                        Case 4
                            windowsName = "Windows NT 4.0"
                        Case 5
                            Select Case os.Version.Minor
                                Case 0
                                    windowsName = "Windows 2000"
                                Case 1
                                    windowsName = "Windows XP"
                                Case 2
                                    windowsName = "Windows Server 2003"
                            End Select
                        Case 6
                            Select Case os.Version.Minor
                                Case 0
                                    windowsName = "Windows Vista"
                            End Select
                    End Select

            End Select

            If windowsName = "不明" Then
                Return False
            End If
            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function
    '機能：テキストファイルをテキストエディタで開く
    '返却 True          ：起動成功 
    '          False         ：起動失敗
    Public Function F_OpenTextEditor(ByVal FileName As String) As Boolean
        Try
            ' Shell without Wait returns at once, so only a failure to start the editor is
            ' reported as False.
            Shell("notepad.exe """ & FileName & """", AppWinStyle.NormalFocus)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    '機能：ファイルを削除する
    Public Function F_DeleteFile(ByVal FileName As String) As Boolean
        Try
            ' Existence is tested with SizeMode False, so zero-byte files are deleted too.
            ' F_SetFileNormal clears the read-only attribute of a non-empty file first, because
            ' DeleteFile refuses read-only files.
            If F_ExistFile(FileName, False) Then
                F_SetFileNormal(FileName, 1)
                My.Computer.FileSystem.DeleteFile(FileName)
            End If
            ' The final test is size-aware, so a file that remains but is empty also counts as
            ' deleted.
            If F_ExistFile(FileName) = False Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    '機能：ファイルの属性をNormalにする
    '戻値：true    成功
    '      false   失敗"
    Public Function F_SetFileNormal(ByVal FileName As String,
                                    ByVal FLG As Integer) As Boolean
        ' An empty name is rejected before any attribute call.
        If FileName = "" Then
            Return False
        End If
        ' FLG selects what FileName must be: 1 means a non-empty file, 2 an existing folder. Any
        ' other value skips both checks.
        If FLG = 1 And F_ExistFile(FileName) = False Then
            Return False
        End If
        If FLG = 2 And F_ExistDirectory(FileName) = False Then
            Return False
        End If

        Try
            '指定されたファイルの属性を取得
            Dim fa As System.IO.FileAttributes = System.IO.File.GetAttributes(FileName)
            '読み取り専用属性があればロックを解除する
            If (fa And System.IO.FileAttributes.ReadOnly) > 0 Then
                ' Xor clears the read-only bit and keeps the others. Example: ReadOnly plus
                ' Archive is 1 + 32 = 33, and 33 Xor 1 gives 32, Archive only. The test above
                ' makes sure the bit is set, so Xor cannot switch it on.
                System.IO.File.SetAttributes( _
                    FileName, fa Xor System.IO.FileAttributes.ReadOnly)
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    '機能：ファイルの名前を変更する
    '戻値：true    成功
    '      false   失敗
    Public Function F_ReNameFile(ByVal FileName As String,
                                 ByVal NewFileName As String) As Boolean
        If FileName = "" Or NewFileName = "" Then
            Return False
        End If
        Try
            ' RenameFile takes a bare new name, not a path. A NewFileName that contains a folder
            ' makes it throw, which gives False.
            My.Computer.FileSystem.RenameFile(FileName, NewFileName)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns the part after the last separator: C:\a\b.txt gives b.txt. An empty input or an
    ''' exception from GetFileName gives an empty string.
    ''' </summary>
    Public Function F_GetFileName(ByVal filename As String) As String
        If (filename = "") Then Return ""
        Try
            Return System.IO.Path.GetFileName(filename)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Only the last extension is removed: C:\a\b.tar.gz gives b.tar.
    ''' </summary>
    Public Function F_GetFileNameWithOutE(ByVal FileName As String) As String
        If FileName = "" Then Return ""
        Try
            Return System.IO.Path.GetFileNameWithoutExtension(FileName)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    '機能：テキストファイルに行単位でデータを書込みます。
    '返却: True          ：変換成功 
    '      False         ：変換失敗
    Public Function F_WriteFile(ByRef OutFile As String,
                                ByVal WriteText As String,
                                Optional ByVal SizeMode As Boolean = True) As Boolean
        Try

            ' OutFile is ByRef. When it is empty, a fresh temporary file is created and its name
            ' is written back to the caller, so later calls append to the same file. SizeMode is
            ' passed to F_ExistFile; with the default True, an existing but empty file goes
            ' through F_MakeFile and is recreated empty.
            If F_ExistFile(OutFile, SizeMode) = False Then
                If OutFile = "" Then
                    F_GetTempFile(g_DefaultTempPath & "TempFile.text", OutFile)
                Else

                    F_MakeFile(OutFile)
                End If
            End If
            ' Append mode with the system ANSI code page. Each call adds WriteText plus CRLF and
            ' closes the stream, so every line reopens the file.
            Dim objWrite As New System.IO.StreamWriter(OutFile, True, System.Text.Encoding.Default)
            objWrite.Write(WriteText & vbNewLine)
            objWrite.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' C:\a\b.txt gives C:\a. For a root such as C:\, GetDirectoryName returns Nothing, which VB
    ''' string concatenation treats as an empty string.
    ''' </summary>
    Public Function F_GetFolderPath(ByVal FileName As String) As String
        If (FileName = "") Then Return ""
        Try
            Return System.IO.Path.GetDirectoryName(FileName)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    '拡張子を求める
    Public Function F_GetFileExtension(ByVal FileName As String, Optional ByVal Pireod As Boolean = True) As String

        Dim extension As String = ""

        If FileName = "" Then Return ""

        Try

            ' GetExtension keeps the dot: b.TXT gives .TXT, and a name without an extension gives
            ' an empty string. With Pireod False, Mid from position 2 drops the dot and gives TXT;
            ' callers compare the result through LCase.
            extension = System.IO.Path.GetExtension(FileName)

            If Pireod = False Then
                extension = Mid(extension, 2)
            End If

            Return extension
        Catch ex As Exception

            Return ""
        End Try

    End Function

    'ドライブが存在するか確認する。
    Public Function F_GetDriveExistence(ByVal PathName As String) As Boolean
        If PathName = "" Then Return False
        Try
            Dim DriveName As String
            ' GetPathRoot of C:\a\b is C:\. A relative path has an empty root, and
            ' Directory.Exists("") is False, so relative paths report False.
            DriveName = System.IO.Path.GetPathRoot(PathName)
            If System.IO.Directory.Exists(DriveName) Then
                Return True
            End If
            Return False

        Catch ex As Exception
            Return False
        End Try
    End Function


    'フォルダーの中にあるサブフォルダーリストを取得します。
    Public Function F_GetSubfolders(ByVal folderName As String,
                                    ByRef subFolders As ArrayList,
                                    Optional ByVal EnMode As Boolean = True,
                                    Optional ByVal RepeatMode As Boolean = True) As Boolean
        Try
            'folderName内のすべてのサブフォルダーを取得する
            Dim f As String
            Dim dirs() As String
            ' subFolders is filled depth-first: each child is added before its own descendants.
            ' The list is not cleared, so results are appended to whatever the caller passes in.
            dirs = System.IO.Directory.GetDirectories(folderName)

            For Each f In dirs
                ' EnMode True stores each name with a trailing backslash.
                If EnMode = True Then
                    f = f & "\"
                End If

                subFolders.Add(f)

                ' The recursive call needs a folder path, so when names are stored without a
                ' backslash one is added just for the recursion. RepeatMode is not passed on, so
                ' deeper levels use its default True and recurse fully.
                If RepeatMode Then
                    If EnMode = False Then
                        f = f & "\"
                    End If
                    '再帰的に呼び出す
                    F_GetSubfolders(f, subFolders, EnMode)
                End If

            Next
            ' A failure deeper in the tree, such as an access-denied folder, is caught by that
            ' nested call, which returns False. The parent ignores that result and carries on with
            ' its next folder; only a failure at this level returns False to the caller.
            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function F_GetFolderInFile(ByVal InFolderName As String,
                                      ByVal Extension As String,
                                      ByRef ReturnArray As ArrayList) As Boolean

        Dim fileList As New ArrayList
        Dim folderList As New ArrayList

        Try

            ReturnArray.Clear()
            fileList.Clear()
            folderList.Clear()

            Dim file As String = ""
            Dim i As Integer
            Dim j As Integer
            Dim k As Integer
            Dim inFlg As Boolean

            Dim Extensions() As String = Extension.Split("/")

            For i = 0 To UBound(Extensions)

                ' An empty pattern ends the whole search at once and returns what has been
                ' gathered so far, unsorted, with True. Example: "*.txt/" has an empty second
                ' pattern, so only the top folder's .txt files are returned and subfolders are
                ' never searched.
                If Extensions(i) = "" Then
                    ReturnArray = fileList
                    Return True
                End If

                file = ""

                ' GetFiles wildcard matching follows the framework's rules; a pattern with a
                ' three-letter extension such as *.txt also matches longer extensions that begin
                ' with those letters.
                For Each file In System.IO.Directory.GetFiles(InFolderName, Extensions(i))
                    '同じファイルが追加されないか調べる。
                    inFlg = True
                    ' The inner loop scans the whole list for every file, so the cost grows with
                    ' the square of the file count. Overlapping patterns such as *.txt and *.TXT
                    ' still add each file once.
                    For j = 0 To fileList.Count - 1
                        If fileList(j).ToString = file Then
                            inFlg = False
                        End If
                    Next
                    If inFlg Then
                        fileList.Add(file)
                    End If

                Next file

            Next i


            ' folderList receives every nested subfolder with a trailing backslash
            ' (F_GetSubfolders defaults), and each one is scanned with the same patterns.
            F_GetSubfolders(InFolderName, folderList)

            For k = 0 To folderList.Count - 1
                For i = 0 To UBound(Extensions)
                    If Extensions(i) = "" Then
                        ReturnArray = fileList
                        Return True
                    End If

                    file = ""
                    For Each file In System.IO.Directory.GetFiles(folderList(k).ToString, Extensions(i))
                        '同じファイルが追加されないか調べる。
                        inFlg = True
                        For j = 0 To fileList.Count - 1
                            If fileList(j).ToString = file Then
                                inFlg = False
                            End If
                        Next
                        If inFlg Then
                            fileList.Add(file)
                        End If

                    Next file
                Next i
            Next

            ' Sort compares the full path strings with the default comparer, so the order follows
            ' folder first, then name.
            fileList.Sort()

            ReturnArray = fileList
            Return True
        Catch ex As Exception
            ' Up to the final assignment ReturnArray still refers to the caller's list, so on
            ' failure the caller's list is emptied.
            ReturnArray.Clear()
            Return False
        End Try

    End Function

    '機能：チェック用のテストファイルを作成する
    '返却: True          ：変換成功 
    '      False         ：変換失敗
    Public Function F_MakeTestInFile(ByVal FileName As String) As Boolean


        Try

            'インプットファイルの位置
            Dim objWrite1 As New System.IO.StreamWriter(FileName, False, System.Text.Encoding.Default)

            ' The sample covers hiragana, katakana, and full-width and half-width Latin letters,
            ' so test rules run against a mix of character kinds. It is written in the ANSI
            ' default encoding, the same encoding the converted tables and generated programs use.
            ' The last line has no line break.
            objWrite1.Write("あいうえおかきくけこさしすせそたちつてとなにぬねのはひふへほまみむめもやゆよらりるれろわをん" & vbNewLine)
            objWrite1.Write("アイウエオカキクケコサシスセソタチツテトナニヌネノハヒフヘホマミムメモヤユヨラリルレロワヲン" & vbNewLine)
            objWrite1.Write("ＡＢＣＤＥＦＧＨＩＪＫＬＭＮＯＰＱＲＳＴＵＶＷＸＹＺ" & vbNewLine)
            objWrite1.Write("ａｂｃｄｅｆｇｈｉｊｋｌｍｎｏｐｑｒｓｔｕｖｗｘｙｚ" & vbNewLine)
            objWrite1.Write("ABCDEFGHIJKLMNOPQRSTUVWXYZ" & vbNewLine)
            objWrite1.Write("abcdefghijklmnopqrstuvwxyz")

            objWrite1.Close()

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    '機能：１行ずつ分析する
    'KekkaFile        結果ファイル
    'TableFile        変換テーブル
    '戻り値 エラーの数
    '        -1     エラー
    Public Function F_CheckTable(ByRef KekkaFile As String,
                                 ByVal TableFile As String,
                                 ByVal TempDefaultFolder As String,
                                 Optional ByVal AddTitle As Boolean = False) As Long
        ' Tests each rule line of TableFile on its own: the line is written alone to a temporary
        ' table and run through F_WordRepExecutePerl on the sample text. A failing line is
        ' recorded in KekkaFile as an ini entry whose section is the table name, key the line
        ' number and value the line. Returns the failure count, or -1 on a read error or when the
        ' table cannot be converted.
        Dim ErrCnt As Integer = 0
        Dim ErrMessage As String = ""
        Dim i As Integer = 0
        Dim CheckInFile As String = ""
        Dim CheckOutFile As String = ""
        Dim CheckOutFile2 As String = ""
        Dim TempTableFile As String = ""
        ' Three temporary files: the sample input, the table converted to ANSI, and the one-rule
        ' table.
        F_GetTempFile(TempDefaultFolder & "TempCheckInFile.text", CheckInFile)
        F_GetTempFile(TempDefaultFolder & "TempCheckTableFile.text", CheckOutFile)
        F_GetTempFile(TempDefaultFolder & "TempCheckTableFile.text", TempTableFile)

        F_MakeTestInFile(CheckInFile)

        If AddTitle Then
            Try
                ' KekkaFile is ByRef through F_WriteFile: if it is empty, a temp file is created
                ' and its name reaches the caller.
                F_WriteFile(KekkaFile, "■" & Today & " " & TimeOfDay & " のチェック結果", True)
                F_WriteFile(KekkaFile, "[変換テーブル名]", True)
                F_WriteFile(KekkaFile, "エラー位置=エラー内容", True)
                F_WriteFile(KekkaFile, "-----------------------------------------------------------", True)
            Catch ex As Exception
            End Try
        End If

        '変換テーブルのコードをANSIに変更
        If F_CodeConvert(TableFile, CheckOutFile, 2, True, ErrMessage) = False Then
            ' Mode 2 with CopyMode True copies ANSI input and converts Unicode input, so the
            ' reader below can always use the default encoding.
            Return -1
        End If
        ' From here TableFile holds only the file name, which is used as the ini section name.
        TableFile = F_GetFileName(TableFile)

        Try
            Dim r As New System.IO.StreamReader(CheckOutFile, System.Text.Encoding.Default)
            Dim readLine As String = r.ReadLine

            Try
                While Not readLine Is Nothing
                    ' i counts every physical line, blank and comment lines included, so the
                    ' recorded key matches the line number in the original file.
                    i += 1
                    Dim sCount As String = i.ToString
                    '空行を除く

                    If Not readLine = "" And
                        Not Left(readLine, 1) = "#" Then
                        '１行ずつテンポラリファイルに作成
                        F_WriteFile(TempTableFile, readLine, True)
                        ' Each rule gets a fresh output name, created empty by F_GetTempFile.
                        ' Since F_ExistFile ignores empty files, the output check in
                        ' F_WordRepExecutePerl passes only when the generated program wrote
                        ' something.
                        F_GetTempFile(TempDefaultFolder & "TempCheckOutFile.text", CheckOutFile2)
                        '一発置換実行
                        If F_WordRepExecutePerl(CheckInFile, CheckOutFile2, TempTableFile, False, ErrMessage) = False Then
                            ' The key is the 1-based line number as text and the value is the rule
                            ' line itself, written into KekkaFile through the ini API.
                            F_WriteIniFileValue(KekkaFile, TableFile, sCount, readLine)
                            ErrCnt += 1
                        End If
                    End If
                    ' Both per-rule temporaries are deleted, so the next rule starts from an empty
                    ' table; F_WriteFile would otherwise append to it.
                    F_DeleteFile(TempTableFile)
                    F_DeleteFile(CheckOutFile2)
                    readLine = r.ReadLine
                End While
            Catch Ex As Exception
                ' On an exception inside the loop, the count so far is replaced by -1, and Finally
                ' still closes the reader.
                ErrCnt = -1
            Finally
                r.Close()
            End Try
        Catch Ex As Exception
            ' Reached when the converted table cannot be opened.
            ErrCnt = -1
        End Try

        Return ErrCnt

    End Function

    '機能：１００行ずつグループ分けしながら分析する
    'KekkaFile        結果ファイル
    'TableFile        変換テーブル
    '戻り値 エラーの数
    '        -1     エラー
    Public Function F_CheckTable2(ByRef KekkaFile As String,
                                  ByVal TableFile As String,
                                  ByVal TempDefaultFolder As String,
                                  ByRef frmProgBar As frmProgress,
                                  Optional ByVal AddTitle As Boolean = False) As Long
        ' Checks rules in groups of up to 100 when the table has more than 100 lines. Each group
        ' runs as one generated Perl program, and only when a group fails is each of its lines
        ' retried alone. frmProgBar shows progress. Returns the failure count, or -1 when reading
        ' the table or a test run throws.
        Dim ErrCnt As Integer = 0
        Dim RetVal As Long = 0
        Dim ErrMessage As String = ""
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim CheckInFile As String = ""
        Dim CheckOutFile As String = ""
        Dim PerlFile As String = ""
        Dim TempTableFile As String = ""
        F_GetTempFile(TempDefaultFolder & "TempCheckInFile.text", CheckInFile)
        F_GetTempFile(TempDefaultFolder & "TempCheckPerlFile.text", PerlFile)
        F_GetTempFile(TempDefaultFolder & "TempCheckTableFile.text", TempTableFile)
        F_GetTempFile(TempDefaultFolder & "TempCheckOutFile.text", CheckOutFile)

        F_MakeTestInFile(CheckInFile)

        If AddTitle Then
            F_WriteFile(KekkaFile, "■" & Today & " " & TimeOfDay & " のチェック結果", True)
            F_WriteFile(KekkaFile, "[変換テーブル名]", True)
            F_WriteFile(KekkaFile, "エラー位置=エラー内容", True)
            F_WriteFile(KekkaFile, "-----------------------------------------------------------", True)
        End If

        '変換テーブルのコードをANSIに変更
        Dim TempFile As String = TableFile
        ' The conversion result is not checked here. TempTableFile already exists, because
        ' F_GetTempFile created it empty.
        F_CodeConvert(TableFile, TempTableFile, 2, True, ErrMessage)
        TableFile = F_GetFileName(TableFile)

        '行数を数える
        Dim totalLines As Integer = 0
        ' Lines are counted on the original file, before conversion, by F_GetFileLines.
        Call F_GetFileLines(TempFile, totalLines)
        ' New String(n) gives indexes 0 to n. Index 0 stays unused, and lines are stored 1-based
        ' so that array indexes equal the reported line numbers.
        Dim Tables() As String = New String(totalLines) {}

        Try
            '一旦配列にデータをコピー
            Dim r As New System.IO.StreamReader(TempTableFile, System.Text.Encoding.Default)
            Dim j2 As String = r.ReadLine

            While Not j2 Is Nothing
                j = j + 1
                Tables(j) = j2
                j2 = r.ReadLine
            End While
            r.Close()
        Catch Ex As Exception
            RetVal = -1
            ' GoTo EndExit returns RetVal (-1) instead of the running count.
            GoTo EndExit
        End Try


        Dim NewTable As Boolean
        With frmProgBar
            ' The bar's maximum is the line count, and its value is set to the current line below.
            .ProgBar.Maximum = totalLines
            .ProgBar.Step = 1
            .ProgBar.Value = 0
            ' The bar is drawn before the first check starts.
            System.Windows.Forms.Application.DoEvents() 'プログレスバーを今すぐ表示

            For j = 1 To totalLines
                .ProgBar.Value = j
                .Label_InFile.Text = "チェック中の行：［" & j & "／" & totalLines & "］"
                ' DoEvents lets the form repaint between checks, since all the work runs on the UI
                ' thread.
                Application.DoEvents()
                ' The test is on the size of the whole table, so a table of 100 lines or fewer is
                ' checked one line at a time.
                If totalLines > 100 Then
                    '１００行以上ある時は還元してみる。
                    NewTable = False
                    Try
                        ' F_MakeTestFile clamps EndLine to the array's last index, so the last
                        ' group may be shorter. Example: with 250 lines, groups start at 1, 101
                        ' and 201, and the last one covers 201 to 250.
                        If F_MakeTestFile(PerlFile, j, j + 99, Tables) Then
                            ' Output from the previous run is removed, so its existence afterwards
                            ' shows that this run wrote it.
                            F_DeleteFile(CheckOutFile)
                            ' The generated program takes the sample input and the output path as
                            ' $ARGV[0] and $ARGV[1], the order F_MakeTestFile's script reads them.
                            If (F_ExecutePerl(m_process.g_PerlPath, PerlFile, """" & CheckInFile & """" & " " &
                                                   """" & CheckOutFile & """", ErrMessage)) Then
                                If (F_ExistFile(CheckOutFile)) Then
                                    ' The group passed: j jumps to the group's last line, and Next
                                    ' moves it to the first line of the following group.
                                    j = j + 99
                                Else
                                    ' An empty or missing output means at least one rule in the
                                    ' group failed, so its lines are retried one by one.
                                    NewTable = True
                                End If
                            Else
                                NewTable = True
                            End If
                        Else
                            NewTable = True
                        End If
                    Catch Ex As Exception
                        RetVal = -1
                        GoTo EndExit
                    End Try

                    ' The retry covers the same 100 lines as the group, stopping at the end of the
                    ' table.
                    If NewTable Then
                        Try
                            '新しく調べる。
                            For i = j To j + 99
                                ' Stops the retry past the last table line; the last group can be
                                ' shorter than 100.
                                If totalLines < i Then
                                    Exit For
                                End If
                                ' If the one-line program cannot be written, for example because
                                ' the line has no separator, that line is neither counted nor
                                ' reported.
                                If F_MakeTestFile(PerlFile, i, i, Tables) Then
                                    F_DeleteFile(CheckOutFile)
                                    If F_ExecutePerl(m_process.g_PerlPath, PerlFile, """" & CheckInFile & """" & " " & """" & CheckOutFile & """", ErrMessage) Then
                                        If (Not F_ExistFile(CheckOutFile)) Then
                                            ' A run that completes without output counts as a rule
                                            ' error.
                                            F_WriteIniFileValue(KekkaFile, TableFile, i.ToString, Tables(i))
                                            ErrCnt = ErrCnt + 1
                                        End If
                                    Else
                                        'エラー
                                        F_WriteIniFileValue(KekkaFile, TableFile, i.ToString, Tables(i))
                                        ErrCnt = ErrCnt + 1
                                    End If
                                End If
                            Next i
                            ' Same advance as for a passed group: after Next, j starts the
                            ' following group.
                            j = j + 99
                        Catch Ex As Exception
                            RetVal = -1
                            GoTo EndExit
                        End Try
                    End If
                Else

                    Try

                        '１行ずつ調べる。
                        If F_MakeTestFile(PerlFile, j, j, Tables) Then
                            ' Clears the old output so that only this run's result is tested.
                            F_DeleteFile(CheckOutFile)
                            If F_ExecutePerl(m_process.g_PerlPath, PerlFile, """" & CheckInFile & """" & " " & """" & CheckOutFile & """", ErrMessage) Then
                                If (Not F_ExistFile(CheckOutFile)) Then
                                    F_WriteIniFileValue(KekkaFile, TableFile, j.ToString, Tables(j))
                                    ErrCnt = ErrCnt + 1
                                End If
                            Else
                                'エラー？
                                F_WriteIniFileValue(KekkaFile, TableFile, j.ToString, Tables(j))
                                ErrCnt = ErrCnt + 1
                            End If
                        End If
                    Catch Ex As Exception
                        RetVal = -1
                        GoTo EndExit
                    End Try

                End If
            Next j
        End With


        Return ErrCnt
' Reached only through GoTo; a normal finish returns ErrCnt above.
EndExit:
        Return RetVal
    End Function

    '機能：１行ずつ分析する(MaxSize限定)
    'KekkaFile        結果ファイル
    'TableFile        変換テーブル
    '戻り値 エラーの数
    '        -1     エラー
    Public Function F_CheckTable3(ByRef KekkaFile As String,
                                  ByVal TableFile As String,
                                  ByVal TempDefaultFolder As String,
                                  Optional ByVal AddTitle As Boolean = False) As Long
        ' Same grouped check as F_CheckTable2, without a progress form, so it can run where no
        ' form exists; F_MakeFilter calls it this way.
        Dim ErrCnt As Integer = 0
        Dim RetVal As Long = 0
        Dim ErrMessage As String = ""
        Dim i As Integer = 0
        Dim j As Integer = 0
        Dim CheckInFile As String = ""
        Dim CheckOutFile As String = ""
        Dim PerlFile As String = ""
        Dim TempTableFile As String = ""
        F_GetTempFile(TempDefaultFolder & "TempCheckInFile.text", CheckInFile)
        F_GetTempFile(TempDefaultFolder & "TempCheckPerlFile.text", PerlFile)
        F_GetTempFile(TempDefaultFolder & "TempCheckTableFile.text", TempTableFile)
        F_GetTempFile(TempDefaultFolder & "TempCheckOutFile.text", CheckOutFile)

        F_MakeTestInFile(CheckInFile)

        If AddTitle Then
            F_WriteFile(KekkaFile, "■" & Today & " " & TimeOfDay & " のチェック結果", True)
            F_WriteFile(KekkaFile, "[変換テーブル名]", True)
            F_WriteFile(KekkaFile, "エラー位置=エラー内容", True)
            F_WriteFile(KekkaFile, "-----------------------------------------------------------", True)
        End If

        '変換テーブルのコードをANSIに変更
        Dim TempFile As String = TableFile
        F_CodeConvert(TableFile, TempTableFile, 2, True, ErrMessage)
        TableFile = F_GetFileName(TableFile)

        '行数を数える
        Dim totalLines As Integer = 0
        ' Sizes the array from the unconverted file; F_GetFileLines reports at least as many lines
        ' as ReadLine returns, so indexes 1 to totalLines are enough.
        Call F_GetFileLines(TempFile, totalLines)
        Dim Tables() As String = New String(totalLines) {}

        Try
            '一旦配列にデータをコピー
            Dim r As New System.IO.StreamReader(TempTableFile, System.Text.Encoding.Default)
            Dim j2 As String = r.ReadLine

            While Not j2 Is Nothing
                j = j + 1
                Tables(j) = j2
                j2 = r.ReadLine
            End While
            r.Close()
        Catch Ex As Exception
            RetVal = -1
            GoTo EndExit
        End Try


        Dim NewTable As Boolean

        ' The loop variable is advanced by 99 inside the body to skip groups that passed, as in
        ' F_CheckTable2.
        For j = 1 To totalLines
            If totalLines > 100 Then
                '１００行以上ある時は還元してみる。
                NewTable = False
                Try
                    ' Group of up to 100 rules starting at j; EndLine is clamped in
                    ' F_MakeTestFile.
                    If F_MakeTestFile(PerlFile, j, j + 99, Tables) Then
                        F_DeleteFile(CheckOutFile)
                        If (F_ExecutePerl(m_process.g_PerlPath, PerlFile, """" & CheckInFile & """" & " " &
                                               """" & CheckOutFile & """", ErrMessage)) Then
                            If (F_ExistFile(CheckOutFile)) Then
                                ' After Next, j points to the first line of the next group.
                                j = j + 99
                            Else
                                NewTable = True
                            End If
                        Else
                            NewTable = True
                        End If
                    Else
                        NewTable = True
                    End If
                Catch Ex As Exception
                    RetVal = -1
                    GoTo EndExit
                End Try

                If NewTable Then
                    Try
                        '新しく調べる。
                        For i = j To j + 99
                            If totalLines < i Then
                                Exit For
                            End If
                            If F_MakeTestFile(PerlFile, i, i, Tables) Then
                                F_DeleteFile(CheckOutFile)
                                If F_ExecutePerl(m_process.g_PerlPath, PerlFile, """" & CheckInFile & """" & " " & """" & CheckOutFile & """", ErrMessage) Then
                                    If (Not F_ExistFile(CheckOutFile)) Then
                                        F_WriteIniFileValue(KekkaFile, TableFile, i.ToString, Tables(i))
                                        ErrCnt = ErrCnt + 1
                                    End If
                                Else
                                    'エラー
                                    F_WriteIniFileValue(KekkaFile, TableFile, i.ToString, Tables(i))
                                    ErrCnt = ErrCnt + 1
                                End If
                            End If
                        Next i
                        ' Moves j to the end of the retried group so that Next starts the
                        ' following group.
                        j = j + 99
                    Catch Ex As Exception
                        RetVal = -1
                        GoTo EndExit
                    End Try
                End If
            Else

                Try

                    '１行ずつ調べる。
                    If F_MakeTestFile(PerlFile, j, j, Tables) Then
                        F_DeleteFile(CheckOutFile)
                        If F_ExecutePerl(m_process.g_PerlPath, PerlFile, """" & CheckInFile & """" & " " & """" & CheckOutFile & """", ErrMessage) Then
                            If (Not F_ExistFile(CheckOutFile)) Then
                                F_WriteIniFileValue(KekkaFile, TableFile, j.ToString, Tables(j))
                                ErrCnt = ErrCnt + 1
                            End If
                        Else
                            'エラー？
                            F_WriteIniFileValue(KekkaFile, TableFile, j.ToString, Tables(j))
                            ErrCnt = ErrCnt + 1
                        End If
                    End If
                Catch Ex As Exception
                    RetVal = -1
                    GoTo EndExit
                End Try

            End If
        Next j

        ' A normal finish returns the error count; the label below is reached only through GoTo.
        Return ErrCnt
EndExit:
        Return RetVal
    End Function

    '戻り値 ファイルの行数を返す。
    '       True      引数MaxLine参照
    '       False     取得失敗
    '                 引数MaxLine=0
    Public Function F_GetFileLines(ByVal FileName As String,
                                   ByRef MaxLine As Integer) As Boolean
        ' MaxLine is reset first, so any failure leaves 0.
        MaxLine = 0
        Try
            Dim zFile As String = ""
            ' The file is copied into the per-process temp folder under the same name and counted
            ' there, so the original is neither locked nor changed by the append-mode open.
            F_GetTempFolder(g_DefaultTempPath, zFile)
            zFile = zFile & F_GetFileName(FileName)
            Call F_CopyFile(FileName, zFile, True)
            FileName = zFile

            ' The read-only flag is cleared on the copy, because opening for append needs write
            ' access.
            F_SetFileNormal(FileName, 1)

            ' 8 is the FileSystemObject's ForAppending mode. Opening for append puts the stream at
            ' the end, so its Line property gives the line number of the end. Example: three lines
            ' ending with CRLF report 4; without the final line break, 3.
            Dim ForAppending As Long = 8

            Dim zObj As Object
            'インスタンスの作成
            zObj = CreateObject("Scripting.FileSystemObject")

            'オブジェクト変数を用いてメソッドを呼び出し
            Dim objT As Object
            ' Late-bound COM call; OpenTextFile throws if the copy is missing, which leads to the
            ' Catch and MaxLine 0.
            objT = zObj.OpenTextFile(FileName, ForAppending)

            '行数をカウント
            MaxLine = objT.Line

            objT.Close()

            ' Setting the variables to Nothing drops the late-bound COM references; the objects
            ' are released when the runtime collects them.
            zObj = Nothing
            objT = Nothing

        Catch ex As Exception
            MaxLine = 0
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Keeps a most-recently-used list of at most five names. An existing entry is moved to the
    ''' end, a new one is appended, and the oldest at index 0 is dropped once a sixth is added.
    ''' Example: [a,b,c,d,e] plus c gives [a,b,d,e,c]; plus f gives [b,c,d,e,f].
    ''' </summary>
    Public Function F_UsedFile(ByVal FileName As String, ByRef UsedFileList As ArrayList) As Boolean
        Try
            Dim i As Integer
            For i = 0 To UsedFileList.Count - 1
                If FileName = UsedFileList.Item(i).ToString Then
                    UsedFileList.RemoveAt(i)
                    Exit For
                End If
            Next
            UsedFileList.Add(FileName)
            If UsedFileList.Count > 5 Then
                UsedFileList.RemoveAt(0)
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Maps each input path to an output path by removing InFolder and putting OutFolder in front.
    ''' Example: InFolder C:\in\, file C:\in\sub\a.txt and OutFolder D:\out\ give D:\out\sub\a.txt.
    ''' Replace removes every occurrence of InFolder, not only the leading one.
    ''' </summary>
    Public Function F_SetFolderOutFile(ByVal InFolder As String,
                                       ByVal inFileList As ArrayList,
                                       ByVal OutFolder As String) As ArrayList
        Dim i As Integer
        Dim Target As String
        Dim RepList As New ArrayList
        RepList.Clear()
        Try
            For i = 0 To inFileList.Count - 1
                Target = ""
                Target = Replace(inFileList.Item(i).ToString, InFolder, "")
                RepList.Add(OutFolder & Target)
            Next
            Return RepList
        Catch ex As Exception
            ' On failure the entries mapped so far are returned, so the result can be shorter than
            ' inFileList.
            Return RepList
        End Try
    End Function


    '機能：半角数字かチェックする
    '返却: True          ：半角数字です。
    '      False         ：半角数字ではありません。
    Public Function F_CheckHanSuuji(ByVal CheckString As String,
                                     ByRef ErrMessage As String) As Boolean
        ErrMessage = ""
        Try
            ' CChar takes only the first character, so only that one is tested with Char.IsNumber.
            ' The round trip through CInt then rejects any form other than the plain one.
            ' Examples: "12" passes; "012" becomes 12, which differs, so it fails; "1.5" rounds to
            ' 2 and fails; "-1" fails at the first test.
            If Char.IsNumber(CChar(CheckString)) Then
                Dim CheckNum As String = CInt(CheckString).ToString
                If CheckString = CheckNum Then
                    Return True
                Else
                    ErrMessage = "正の整数の半角数字ではありませんでした。"
                    Return False
                End If
            Else
                ErrMessage = "数字ではありませんでした。"
                Return False
            End If
        Catch ex As Exception
            ErrMessage = "チェックが行えませんでした。"
            Return False
        End Try
    End Function
    '機能： 柱Perlマクロの段落置換をする。
    '           引数:PerlPath
    '               :hashira3.pl
    '               :replace3.pl
    '               :入力ファイル
    '               :出力ファイル
    '               :PerlParaFile
    '               :Perl条件ファイル
    '               :Sub.Perl
    '返却: True          ：成功
    '      False         ：失敗
    Public Function F_Hashira3ExecutePerl(ByVal PerlPath As String,
                                          ByVal inFileName As String,
                                          ByVal outFileName As String,
                                          ByVal ParaFileName As String,
                                          ByRef ErrMessage As String) As Boolean


        'テンポラリファイルを作成
        Dim TempTFile As String = ""
        ' The temp file carries the intermediate result from hashira3.pl to replace3.pl. If no
        ' temp file can be made, a fixed file in the program folder is used instead.
        If F_GetTempFile("", TempTFile) = False Then
            '一応
            TempTFile = Application.StartupPath & "\reptemp.txt"
        End If

        '引数をまとめる
        Dim app_qx As String

        '拡張子hrの時はhr3とする。最終的に置換のトリガーになるので上書きされないため。
        Dim NewParaFile As String = ""

        ' The parameter file is moved to the same name with extension hr3, and the new name is
        ' used from here on; the results of both calls are not checked.
        F_ChangeExtension(ParaFileName, "hr3", NewParaFile)
        F_MoveFile(ParaFileName, NewParaFile)
        ParaFileName = NewParaFile

        inFileName = F_GetDosShortPathName(inFileName)
        outFileName = F_GetDosShortPathName(outFileName)
        ParaFileName = F_GetDosShortPathName(ParaFileName)

        ' hashira3.pl gets the parameter file, the input and the intermediate file, in that order.
        app_qx = """" & ParaFileName & """" & " " & """" & inFileName & """" & " " & """" _
                 & TempTFile & """"

        '引数でParaファイルを作成する処理
        If F_ExecutePerl(PerlPath, Application.StartupPath & "\" & "hashira3.pl", app_qx, ErrMessage) = False Then
            Return False
        End If

        ' replace3.pl reads the same parameter file and the intermediate file and writes
        ' outFileName.
        app_qx = """" & ParaFileName & """" & " " & """" & TempTFile & """" & " " & """" & outFileName & """"
        If F_ExecutePerl(PerlPath, Application.StartupPath & "\" & "replace3.pl", app_qx, ErrMessage) = False Then
            Return False
        End If

        '主に字下げ用proc
        If F_ExistFile(Application.StartupPath & "\" & "sub.pl") Then
            ' When sub.pl is present in the program folder, it is run with no arguments and then
            ' deleted along with temp.txt, so a later run does not pick up an old sub.pl.
            If F_ExecutePerl(PerlPath, Application.StartupPath & "\" & "sub.pl", "", ErrMessage) = False Then
                Return False
            End If
            F_DeleteFile(Application.StartupPath & "\" & "sub.pl")
            '他に作られるテンポラリもここで消す
            F_DeleteFile(Application.StartupPath & "\" & "temp.txt")
        End If

        ' The intermediate file is removed whether or not sub.pl ran.
        F_DeleteFile(TempTFile)

        '出力ファイルの存在チェック
        If F_ExistFile(outFileName) = False Then
            ' Success is judged only by an output file with non-zero size.
            ErrMessage = "出力ファイルは作成されませんでした。"
            Return False
        End If

        Return True
    End Function
    '機能： 見出しテーブルを使用した柱Perlマクロの段落置換をする。
    '           引数:PerlPath
    '               :hashira3.pl
    '               :replace3.pl
    '               :入力ファイル
    '               :出力ファイル
    '               :PerlParaFile
    '               :Perl条件ファイル
    '               :Sub.Perl
    '返却: True          ：成功
    '      False         ：失敗
    Public Function F_Hashira3ExecutePerl2(ByVal PerlPath As String,
                                          ByVal inFileName As String,
                                          ByVal outFileName As String,
                                          ByVal ParaFileName As String,
                                          ByVal TableFileName As String,
                                          ByRef ErrMessage As String) As Boolean


        'テンポラリファイルを作成
        Dim TempTFile As String = ""
        ' Unlike F_Hashira3ExecutePerl, the parameter file is not renamed, and the result of
        ' F_GetTempFile is not tested; on failure its default name in the program folder is used.
        F_GetTempFile(Application.StartupPath & "\" & "reptemp.txt", TempTFile)

        '引数をまとめる
        Dim app_qx As String

        inFileName = F_GetDosShortPathName(inFileName)
        outFileName = F_GetDosShortPathName(outFileName)
        ParaFileName = F_GetDosShortPathName(ParaFileName)
        TableFileName = F_GetDosShortPathName(TableFileName)

        app_qx = """" & ParaFileName & """" & " " & """" & inFileName & """" & " " & """" _
                 & TempTFile & """"

        '引数でParaファイルを作成する処理
        If F_ExecutePerl(PerlPath, Application.StartupPath & "\" & "hashira3.pl", app_qx, ErrMessage) = False Then
            Return False
        End If

        ' replace3.pl gets a fourth argument here, the heading table, after the parameter,
        ' intermediate and output files.
        app_qx = """" & ParaFileName & """" & " " & """" & TempTFile & """" & " " & """" & outFileName & """" _
                 & " " & """" & TableFileName & """"
        If F_ExecutePerl(PerlPath, Application.StartupPath & "\" & "replace3.pl", app_qx, ErrMessage) = False Then
            Return False
        End If

        '主に字下げ用proc
        If F_ExistFile(Application.StartupPath & "\" & "sub.pl") Then
            If F_ExecutePerl(PerlPath, Application.StartupPath & "\" & "sub.pl", "", ErrMessage) = False Then
                Return False
            End If
            F_DeleteFile(Application.StartupPath & "\" & "sub.pl")
            '他に作られるテンポラリもここで消す
            F_DeleteFile(Application.StartupPath & "\" & "temp.txt")
        End If

        F_DeleteFile(TempTFile)

        '出力ファイルの存在チェック
        If F_ExistFile(outFileName) = False Then
            ErrMessage = "出力ファイルは作成されませんでした。"
            Return False
        End If

        Return True
    End Function

    'ヘッダー内のファイルタイプを確認する。
    Public Function F_FindMimeFromData(ByVal FileName As String, ByRef ErrMessage As String, ByRef FileType As String) As Boolean
        ErrMessage = ""
        FileType = ""
        Return True
    End Function
    '拡張子を変更する。
    Public Function F_ChangeExtension(ByVal OrgFileName As String,
                                      ByVal NewExtenstion As String,
                                      ByRef AfterName As String) As Boolean
        Try
            ' Example: a.hr with "hr3" gives a.hr3 and True. When the name already has that exact
            ' extension nothing changes, so False comes back with AfterName equal to the original.
            ' The comparison is case-sensitive, so A.HR3 with "hr3" gives A.hr3 and True.
            AfterName = System.IO.Path.ChangeExtension(OrgFileName, NewExtenstion)
            If OrgFileName <> AfterName Then
                Return True
            End If
        Catch ex As Exception
        End Try
        AfterName = OrgFileName
        Return False
    End Function
    'ファイルを移動する。
    Public Function F_MoveFile(ByVal sourceFileName As String, ByVal destFileName As String) As Boolean
        Try
            ' File.Move throws if the destination exists, so an existing target gives False
            ' instead of being replaced. Success also requires the moved file to be non-empty.
            System.IO.File.Move(sourceFileName, destFileName)
            If Not F_ExistFile(destFileName) Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    '指定した行番号のデータで一発置換プログラムを作る(s/だけの行）
    'Function MakeTestFile
    ' 　　　   ＜引数＞
    'PerlFile              ストーリーボードファイル
    'StartLine      開始行（２行目から）
    'EndLine      終了行
    'DataArray      変換テーブル項目
    Public Function F_MakeTestFile(ByVal PerlFile As String,
                                   ByVal StartLine As Integer,
                                   ByVal EndLine As Integer,
                                   ByVal DataArray() As String) As Boolean

        Dim i As Integer
        Dim Data() As String
        Dim NowLineData As String

        ' Any existing program file is removed first, and the stream below rewrites it from
        ' scratch.
        F_DeleteFile(PerlFile)
        Dim objWrite As System.IO.StreamWriter = Nothing

        Try

            '変換処理用 datファイル
            Dim zObj As Object

            Dim RegOpt As String
            Dim RegOpt2 As String
            ' VBScript.RegExp is created late-bound through COM for the escape rewrites below.
            zObj = CreateObject("VBScript.RegExp")
            RegOpt = "([^\\]*)\\[uU]([0-9a-fA-F])"
            RegOpt2 = "([^\\]*)\\_([a-zA-Z])"

            objWrite = New System.IO.StreamWriter(PerlFile, False, System.Text.Encoding.Default)

            '行の先頭に「#」はコメントなので無視する
            '"\"はperlモードで不都合  エスケープする必要あり
            '<DATA>使用で２バイトコード対応追加

            objWrite.Write("$\ = ""\n"";" & vbNewLine)
            ' The generated script reads all of $ARGV[0] into memory, calls REPSUB for each line
            ' and prints it to $ARGV[1].
            objWrite.Write("$outfile = $ARGV[1];" & vbNewLine)
            objWrite.Write("$infile = $ARGV[0];" & vbNewLine)
            objWrite.Write("open(INFILE, ""$infile"");" & vbNewLine)
            objWrite.Write("@InData=<INFILE>;" & vbNewLine)
            objWrite.Write("close(INFILE);" & vbNewLine)
            objWrite.Write("$DMax = @InData;" & vbNewLine)
            objWrite.Write("open(OUTFILE, '>'.""$outfile"");" & vbNewLine)
            objWrite.Write("for($i = 0; $i < $DMax; $i++){;" & vbNewLine)
            objWrite.Write("&REPSUB;" & vbNewLine)
            objWrite.Write("printf OUTFILE ""%s"",""$InData[$i]"";" & vbNewLine)
            objWrite.Write("};" & vbNewLine)
            objWrite.Write("close(OUTFILE);" & vbNewLine)
            ' Everything written from here up to the closing brace is the body of REPSUB: one
            ' s///g per selected table line, applied to $InData[$i].
            objWrite.Write("sub REPSUB{" & vbNewLine)

            ' EndLine is clamped to the array's last index; StartLine is used as given. Example:
            ' with UBound 250, the range 201 to 300 becomes 201 to 250.
            If UBound(DataArray) < EndLine Then
                EndLine = UBound(DataArray)
            End If
            For i = StartLine To EndLine
                With objWrite
                    NowLineData = DataArray(i)
                    ' Blank lines and lines starting with # are skipped, so a range holding only
                    ' comments gives an empty REPSUB that copies the input unchanged.
                    If Not Left(NowLineData, 1) = "#" And
                    Not NowLineData = "" Then
                        '定義\[改行]だった物を\nに
                        NowLineData = Replace(NowLineData, "【改行】", "\n")
                        With zObj
                            .Global = True
                            .Pattern = RegOpt
                            NowLineData = .Replace(NowLineData, "$1\\u$2").ToString

                            .Pattern = RegOpt2
                            NowLineData = .Replace(NowLineData, "$1\\_$2").ToString
                        End With
                        ' Rules are split on the full-width slash when it is present, otherwise on
                        ' a tab; Data(0) is the pattern and Data(1) the replacement. A line with
                        ' neither separator has no Data(1), so indexing it throws and the method
                        ' returns False.
                        If InStr(NowLineData, "／") > 0 Then
                            Data = Split(NowLineData, "／")
                        Else
                            Data = Split(NowLineData, vbTab)
                        End If
                        objWrite.Write("$InData[$i] =~ s/" &
                                    Data(0) & "/" &
                                    Data(1) & "/g;" & vbNewLine)
                    End If
                End With
            Next i
            ' Closes the REPSUB body.
            objWrite.Write("}" & vbNewLine)
            objWrite.Close()

            Return True

        Catch ex As Exception
            ' The writer is closed on failure, so the partly written program can be deleted or
            ' overwritten by the next call.
            If objWrite IsNot Nothing Then objWrite.Close()
            Return False
        End Try
    End Function

    '機能：ファイルを作成します。無ければフォルダーも作ります。
    '返却: True          ：変換成功 
    '      False         ：変換失敗
    Public Function F_MakeFile(ByVal FileName As String) As Boolean
        Try
            ' Missing parent folders are created first. File.Create then makes or truncates the
            ' file, so calling this on an existing file empties it.
            If F_ExistDirectory(F_GetFolderPath(FileName)) = False Then
                F_MakeFolder(F_GetFolderPath(FileName))
            End If

            System.IO.File.Create(FileName).Close()

            ' Existence is checked with SizeMode False, because the new file is always empty.
            If F_ExistFile(FileName, False) = False Then
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function


    '機能： ファイル実行
    '            引数:PerlPath,sakuin.pl,入力ファイル,出力ファイル
    '返却: True          ：成功
    '      False         ：失敗
    Public Function F_PickUp3SakuinPerl(ByVal PerlPath As String,
                                        ByVal inFileName As String,
                                        ByVal outFileName As String,
                                        ByRef ErrMessage As String) As Boolean

        ErrMessage = ""


        inFileName = F_GetDosShortPathName(inFileName)
        outFileName = F_GetDosShortPathName(outFileName)

        ' Runs sakuin.pl with the quoted short input and output paths; success requires a
        ' non-empty output afterwards.
        Dim app_qx As String = """" & inFileName & """" & " " & """" & outFileName & """"
        If F_ExecutePerl(PerlPath, Application.StartupPath & "\sakuin.pl", app_qx, ErrMessage) = False Then
            Return False
        End If

        '出力ファイルの存在チェック
        If F_ExistFile(outFileName) = False Then
            ErrMessage = "出力ファイルは作成されませんでした。"
            Return False
        End If

        Return True
    End Function

    '機能： ファイル実行
    '            引数:PerlPath,mokuji.pl,入力ファイル,出力ファイル,
    '返却: True          ：成功
    '      False         ：失敗
    Public Function F_PickUp3MokujiPerl(ByVal PerlPath As String,
                                        ByVal inFileName As String,
                                        ByVal outFileName As String,
                                        ByRef ErrMessage As String) As Boolean

        ErrMessage = ""


        inFileName = F_GetDosShortPathName(inFileName)
        outFileName = F_GetDosShortPathName(outFileName)

        ' Same calling pattern as the index script, with mokuji.pl.
        Dim app_qx As String = """" & inFileName & """" & " " & """" & outFileName & """"
        If F_ExecutePerl(PerlPath, Application.StartupPath & "\mokuji.pl", app_qx, ErrMessage) = False Then
            Return False
        End If

        '出力ファイルの存在チェック
        If F_ExistFile(outFileName) = False Then
            ErrMessage = "出力ファイルは作成されませんでした。"
            Return False
        End If

        Return True
    End Function

    '機能： ファイル実行
    '            引数:PerlPath,hashira.pl,入力ファイル,出力ファイル,
    '返却: True          ：成功
    '      False         ：失敗
    Public Function F_PickUp3HashiraPerl(ByVal PerlPath As String,
                                         ByVal inFileName As String,
                                         ByVal outFileName As String,
                                         ByVal NumbleCheck As Boolean,
                                         ByRef ErrMessage As String) As Boolean

        ErrMessage = ""


        inFileName = F_GetDosShortPathName(inFileName)
        outFileName = F_GetDosShortPathName(outFileName)

        ' CInt of a Boolean gives -1 for True and 0 for False, so hashira.pl receives "-1" or "0"
        ' as its third argument.
        Dim app_qx As String = """" & inFileName & """" & " " & """" & outFileName & """" & " " & """" & CInt(NumbleCheck) & """"
        If F_ExecutePerl(PerlPath, Application.StartupPath & "\hashira.pl", app_qx, ErrMessage) = False Then
            Return False
        End If

        '出力ファイルの存在チェック
        If F_ExistFile(outFileName) = False Then
            ErrMessage = "出力ファイルは作成されませんでした。"
            Return False
        End If

        Return True
    End Function

    '機能： ファイル実行
    '            引数:PerlPath,dojyo.pl,入力ファイル,出力ファイル,
    '返却: True          ：成功
    '      False         ：失敗
    Public Function F_PickUp3DojyoPerl(ByVal PerlPath As String,
                                       ByVal inFileName As String,
                                       ByVal outFileName As String,
                                       ByVal DojyoMark As String,
                                       ByRef ErrMessage As String) As Boolean

        ErrMessage = ""

        inFileName = F_GetDosShortPathName(inFileName)
        outFileName = F_GetDosShortPathName(outFileName)

        ' DojyoMark is passed verbatim in quotes as the third argument; unlike the paths, it is
        ' not shortened.
        Dim app_qx As String = """" & inFileName & """" & " " & """" & outFileName & """" & " " & """" & DojyoMark & """"
        If F_ExecutePerl(PerlPath, Application.StartupPath & "\dojyo.pl", app_qx, ErrMessage) = False Then
            Return False
        End If

        '出力ファイルの存在チェック
        If F_ExistFile(outFileName) = False Then
            ErrMessage = "出力ファイルは作成されませんでした。"
            Return False
        End If

        Return True
    End Function
    '機能： ファイル実行
    '            引数:PerlPath,midashi.pl,入力ファイル,出力ファイル,
    '返却: True          ：成功
    '      False         ：失敗
    Public Function F_PickUp3MidashiPerl(ByVal PerlPath As String,
                                       ByVal inFileName As String,
                                       ByVal outFileName As String,
                                       ByVal MidashiTable As String,
                                       ByRef ErrMessage As String) As Boolean

        ErrMessage = ""

        inFileName = F_GetDosShortPathName(inFileName)
        outFileName = F_GetDosShortPathName(outFileName)
        ' The heading table is a path, so it is shortened like the input and output.
        MidashiTable = F_GetDosShortPathName(MidashiTable)

        Dim app_qx As String = """" & inFileName & """" & " " & """" & outFileName & """" & " " & """" & MidashiTable & """"
        If F_ExecutePerl(PerlPath, Application.StartupPath & "\midashi.pl", app_qx, ErrMessage) = False Then
            Return False
        End If

        '出力ファイルの存在チェック
        If F_ExistFile(outFileName) = False Then
            ErrMessage = "出力ファイルは作成されませんでした。"
            Return False
        End If

        Return True
    End Function
    '機能： ファイル実行
    '            引数:PerlPath,sakuin_matome.pl,入力ファイル,出力ファイル,
    '返却: True          ：成功
    '      False         ：失敗
    Public Function F_PickUp3SakuinMatomePerl(ByVal PerlPath As String,
                                       ByVal inFileName As String,
                                       ByVal outFileName As String,
                                       ByVal SakuinKuran As Boolean,
                                       ByRef ErrMessage As String) As Boolean

        ErrMessage = ""

        inFileName = F_GetDosShortPathName(inFileName)
        outFileName = F_GetDosShortPathName(outFileName)

        ' As for hashira.pl, the Boolean reaches sakuin_matome.pl as "-1" or "0".
        Dim app_qx As String = """" & inFileName & """" & " " & """" & outFileName & """" & " " & """" & CInt(SakuinKuran) & """"
        If F_ExecutePerl(PerlPath, Application.StartupPath & "\sakuin_matome.pl", app_qx, ErrMessage) = False Then
            Return False
        End If

        '出力ファイルの存在チェック
        If F_ExistFile(outFileName) = False Then
            ErrMessage = "出力ファイルは作成されませんでした。"
            Return False
        End If

        Return True
    End Function

    '機能： ファイル実行
    '            引数:PerlPath,gousei.pl,入力ファイル,出力ファイル,
    '返却: True          ：成功
    '      False         ：失敗
    Public Function F_PickUp3KomaPerl(ByVal PerlPath As String,
                                      ByVal inFileName As String,
                                      ByVal outFileName As String,
                                      ByVal KomaDelLine As Boolean,
                                      ByVal KomakanriFile As String,
                                      ByRef ErrMessage As String) As Boolean

        ErrMessage = ""

        Dim argument As String = ""
        Dim ErrMsg As String = ""
        Dim tempFile As String = ""
        Dim tempFolderName As String = ""

        ' All intermediate files go into the per-process temp folder under fixed names, so each
        ' call overwrites the previous call's files.
        F_GetTempFolder(g_DefaultTempPath, tempFolderName)

        '拡張子がMC-B2の時はスタイルファイルを取得
        If LCase(F_GetFileExtension(KomakanriFile, False)) = "mcd" Or
            LCase(F_GetFileExtension(KomakanriFile, False)) = "mct" Then
            ' For extension mcd or mct, a style file is first extracted from the document, and it
            ' replaces the management file.
            tempFile = tempFolderName & "komatemp.sty"
            If F_GetStyleFile(KomakanriFile, tempFile) = False Then
                ErrMessage = "MC-B2ファイルからスタイルファイルを取得できませんでした。"
                Return False
            Else
                KomakanriFile = tempFile
            End If
        End If

        ' A .sty file, given or just extracted, is converted to ANSI and run through style.pl,
        ' whose text output then replaces it. The chain can therefore be document, then sty, then
        ' txt.
        If LCase(F_GetFileExtension(KomakanriFile, False)) = "sty" Then
            'Unicodeの場合はAnsiに変換
            tempFile = tempFolderName & "StyleANSI.sty"

            ' The conversion result is not checked; with CopyMode True, an ANSI style file is
            ' copied unchanged.
            F_CodeConvert(KomakanriFile, tempFile, 2, True, ErrMsg)
            KomakanriFile = tempFile

            'Style.pl実行

            tempFile = tempFolderName & "komatemp.txt"

            argument = """" & KomakanriFile & """" & " " & """" & tempFile & """"

            If (F_ExecutePerl(PerlPath, Application.StartupPath & "\" & "style.pl", argument, ErrMessage)) = False Then
                Return False
            Else
                KomakanriFile = tempFile
            End If
        End If

        '管理ファイルの文字コードを全てANSIに変換
        tempFile = tempFolderName & "KanriANSI.txt"

        ' Every path ends with the management file converted to ANSI under the fixed name
        ' KanriANSI.txt.
        F_CodeConvert(KomakanriFile, tempFile, 2, True, ErrMsg)
        KomakanriFile = tempFile

        inFileName = F_GetDosShortPathName(inFileName)
        outFileName = F_GetDosShortPathName(outFileName)

        'MC-B2 gousei.pl 05/05/17時点の引数　0=入力ファイル名 1=出力ファイル名 2=コマ管理ファイル名 3=DelLine Flg 4=コマ設定専用ログファイル名 5=項目一行ごと処理フラグ 6=目次レベルサイズ設定無効フラグ 7=目次指定項目にレベル番号を入れるか(定義ON時はレベル値のみが入る。)

        'pm,p1tのInfoも活かすようにした(2.00で項目名がinfo)
        '段落の中の空行以降で置換するように変更(3行以上の空行後対応）
        argument = """" & inFileName & """" & " " & """" & outFileName & """" & " " & """" & KomakanriFile & """" & " :" & KomaDelLine
        ' The argument line ends with " :" followed by the Boolean as text, for example " :True",
        ' and that part is not quoted like the paths.
        If F_ExecutePerl(PerlPath, Application.StartupPath & "\" & "gousei.pl", argument, ErrMessage) = False Then
            Return False
        End If

        '出力ファイルの存在チェック
        If F_ExistFile(outFileName) = False Then
            ErrMessage = "出力ファイルは作成されませんでした。"
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Extracts a document's style file through the native GetStyFromDocument. It succeeds only if
    ''' the call returns True and the style file then exists with content.
    ''' </summary>
    Public Function F_GetStyleFile(ByVal DocFileName As String,
                                   ByVal StyleFileName As String) As Boolean

        ' Mono cuts a Declare's string when it copies it back; the parentheses hand it a copy.
        If GetStyFromDocument(DocFileName, (StyleFileName)) = False Then
            Return False
        End If

        If F_ExistFile(StyleFileName) = False Then
            Return False
        End If
        Return True

    End Function

    'ファイル名に語句を追加する。
    Public Function F_SetFileNameAdd(ByVal InName As String, ByVal AddText As String) As String
        Try

            Dim fpath As String
            Dim fname As String
            Dim extension As String
            ' Inserts AddText between the base name and the extension. Example: C:\a\book.txt with
            ' "_out" gives C:\a\book_out.txt. A bare name such as book.txt has an empty folder,
            ' which becomes "\", giving \book_out.txt.
            fpath = F_GetFolderPath(InName)
            fname = F_GetFileNameWithOutE(InName)
            extension = F_GetFileExtension(InName)
            If Right(fpath, 1) <> "\" Then
                fpath = fpath & "\"
            End If
            Return fpath & fname & AddText & extension
        Catch ex As Exception
            Return InName
        End Try
    End Function

    ''' <summary>
    ''' Finds the B2 editor executable. A helper exe beside this program reports the installed
    ''' version as its exit code. That number becomes a dotted version string inside a registry key
    ''' name, and the key's InstallPath gives the editor's folder.
    ''' </summary>
    Public Function F_GetB2EditorPath(ByRef B2EditorPath As String, ByRef ErrMessage As String) As Boolean
        ErrMessage = ""
        B2EditorPath = ""
        Try
            Dim Version As Double
            Dim VersionStr As String
            Dim B2Version As String
            Dim myFolder As String = ""
            F_GetMyFolder(myFolder)

            ' WScript.Shell.Run with wait True returns the process exit code, and that code is the
            ' version number, for example 250.
            Dim obj As Object = CreateObject("WScript.Shell")
            B2Version = obj.Run("""" & myFolder & "B2autoExecVersion.exe"" -G", 1, True).ToString

            ' Zero or a negative value means no version was reported.
            Version = CDbl(B2Version)

            If Version <= 0 Then
                ErrMessage = "MC-B2のバージョンが取得できませんでした。"
                obj = Nothing
                Return False
            End If

            VersionStr = ""
            ' The last two digits become the fraction. Examples: 250 gives 2.50, 1203 gives 12.03,
            ' 5 gives 5.00, and 25 gives 2.50.
            If Len(B2Version) >= 3 Then
                VersionStr = Mid(B2Version, 1, Len(B2Version) - 2) & "." & Right(B2Version, 2)
            ElseIf Len(B2Version) = 1 Then
                VersionStr = B2Version & ".00"
            ElseIf Len(B2Version) = 2 Then
                VersionStr = Left(B2Version, 1) & "." & Right(B2Version, 1) & "0"
            End If
            If VersionStr <> "" Then
                ' The dotted version is part of the key name under HKLM. InstallPath is expected
                ' to end with a backslash, since the editor's file name is appended directly.
                Dim RegTable As String = "SOFTWARE\MORISAWA\MC-B2 " & VersionStr & "\Settings"
                If (GetRegTableValue(RegTable, "InstallPath", B2EditorPath, "") AndAlso B2EditorPath <> "") Then
                    B2EditorPath = B2EditorPath + "Moriedit.exe"
                    If (F_ExistFile(B2EditorPath)) Then
                        Return True
                    End If
                End If
            End If
            ErrMessage = "レジストリからMC-B2のパスが取得できませんでした。"
            Return False
        Catch ex As Exception
            ErrMessage = "B2エディタのパスが取得できませんでした。"
            Return False
        End Try
    End Function

    Public Function F_GetMyFolder(ByRef myFolder As String, Optional ByVal EnFlg As Boolean = True) As Boolean
        myFolder = ""
        Try
            ' EnFlg True, the default, adds a trailing backslash so a file name can be appended
            ' directly.
            myFolder = Application.StartupPath
            If EnFlg Then
                myFolder = myFolder & "\"
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function F_GetProgramFiles(ByRef ProgramFilesPath As String, Optional ByVal EnFlg As Boolean = True) As Boolean
        ProgramFilesPath = ""
        Try
            ' For a 32-bit process on 64-bit Windows, this special folder is the x86 Program Files
            ' folder.
            ProgramFilesPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ProgramFiles)
            If EnFlg Then
                ProgramFilesPath = ProgramFilesPath & "\"
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function F_GetIEPath(ByRef IEPath As String) As Boolean
        IEPath = ""

        Try
            ' Creates the browser automation object late-bound, reads its path property, appends
            ' the executable name and releases the object. The result counts only if that file
            ' exists.
            Dim oIE As Object = CreateObject("InternetExplorer.application")
            IEPath = oIE.path.ToString & "iexplore.exe"
            F_MRComObject(oIE)
            oIE = Nothing
            If F_ExistFile(IEPath) = True Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Sub F_MRComObject(ByRef objCom As Object)
        ' COMオブジェクトの参照を解放
        Try
            ' ReleaseComObject throws for objects that are not COM objects and for Nothing. Those
            ' errors are ignored, and Finally clears the caller's variable, since it is passed
            ' ByRef.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objCom)
        Catch
        Finally
            objCom = Nothing
        End Try
    End Sub
    ' RunMode 1=基本変換　2=逆変換
    ' 返り値 1 つでも必要なファイルがなければ False 
    Public Function F_B2xmlErrCheck(ByVal ActivePerlPath As String,
                                    ByVal TempFolder As String,
                                    ByVal B2xmlPath As String,
                                    ByVal RunMode As Integer,
                                    ByVal InFileName As String,
                                    ByVal PmbB2xFileName As String,
                                    ByVal P2SFileName As String,
                                    ByVal FilterName As String,
                                    ByRef OutFileName As String,
                                    ByRef LogMessage As String) As Boolean
        ' Validates the inputs of a B2-xml run in a fixed order and stops at the first problem.
        ' LogMessage is built as a mode prefix plus an error text, and it is reset to empty on
        ' success.
        LogMessage = ""

        Dim i As Integer
        Dim FileArray() As String

        Dim ModeName As String = ""
        Select Case RunMode
            Case 1
                LogMessage = "基本変換："
                ModeName = "XMLファイル"
            Case 2
                LogMessage = "逆変換　："
                ModeName = "テキストファイル"
            Case Else
                LogMessage = "不明：▲エラー" & vbTab _
                            & "変換モードが「" & RunMode & "」です。" _
                            & "変換モードは 1 または 2 の必要があります。"
                Return False
        End Select


        ' The interpreter must exist with non-zero size.
        If F_ExistFile(ActivePerlPath) = False Then
            LogMessage = LogMessage + "▲エラー" & vbTab _
                            & "実行に必要なActivePerl「" & ActivePerlPath & "」が存在しません。"
            Return False

        End If

        ' B2xmlPath must end with a backslash, because file names are appended directly below;
        ' F_B2xmlExecuteActivePerl adds one before calling.
        If F_ExistDirectory(B2xmlPath) = False Then
            LogMessage = LogMessage + "▲エラー" & vbTab _
                & "指定されているB2-xmlフォルダ「" & B2xmlPath & "」が存在しません。"
            Return False
        End If

        ' ReDim(24) gives 25 slots for the 25 required files. Each must exist with non-zero size
        ' under B2xmlPath.
        ReDim FileArray(24)
        FileArray(0) = "MCB2-conv.pl"
        FileArray(1) = "JepaX.pl"
        FileArray(2) = "P1Export.pl"
        FileArray(3) = "P1Import.pl"
        FileArray(4) = "P2Export.pl"
        FileArray(5) = "P2Import.pl"
        FileArray(6) = "PMmake.pl"
        FileArray(7) = "RepEncoding.pl"
        FileArray(8) = "xmlsplit.pl"
        FileArray(9) = "BASE\BASE.p2s"
        FileArray(10) = "BASE\BASE.pm"
        FileArray(11) = "BASE\BASE.pmb"
        FileArray(12) = "MCB2\Document.pm"
        FileArray(13) = "MCB2\MCB2defs.pm"
        FileArray(14) = "MCB2\P1Export.pm"
        FileArray(15) = "MCB2\P1Import.pm"
        FileArray(16) = "MCB2\P2Export.pm"
        FileArray(17) = "MCB2\P2Import.pm"
        FileArray(18) = "MCB2\Style.pm"
        FileArray(19) = "MCB2\SubstRule.pm"
        FileArray(20) = "MCB2\XMLRef.pm"
        FileArray(21) = "XMLSP\Content.pm"
        FileArray(22) = "XMLSP\Parser.pm"
        FileArray(23) = "XMLSP\XMLdefs.pm"
        FileArray(24) = "CodeConvert.dll"

        For i = 0 To UBound(FileArray)
            If F_ExistFile(B2xmlPath & FileArray(i)) = False Then
                LogMessage = LogMessage & "▲エラー" & vbTab _
                        & "実行に必要なファイル「" & B2xmlPath & FileArray(i) & "」が存在しません。"
                Return False
            End If
        Next

        ' An empty input name gets its own message instead of the not-found message.
        If InFileName = "" Then
            LogMessage = LogMessage & "▲エラー" & vbTab & ModeName & "が指定されていません。"
            Return False
        End If

        If F_ExistFile(InFileName) = False Then
            LogMessage = LogMessage & "▲エラー" & vbTab _
                        & ModeName & "「" & InFileName & "」が存在しません。"
            Return False
        End If

        ' The table is required; the .p2s and the filter below are optional.
        If PmbB2xFileName = "" Then
            LogMessage = LogMessage & "▲エラー" & vbTab & "テーブルファイルが指定されていません。"
            Return False
        End If

        If F_ExistFile(PmbB2xFileName) = False Then
            LogMessage = LogMessage & "▲エラー" & vbTab & "指定されているテーブルファイル「" & PmbB2xFileName & "」が存在しません。"
            Return False
        End If

        If P2SFileName <> "" Then
            If F_ExistFile(P2SFileName) = False Then
                LogMessage = LogMessage & "▲エラー" & vbTab & "指定されているテーブルファイル「" & P2SFileName & "」が存在しません。"
                Return False
            End If
        End If

        ' For a .pmb table without an explicit .p2s, the .p2s with the same folder and base name
        ' must exist. Example: C:\t\x.pmb implies C:\t\x.p2s. P2SFileName is ByVal, so the derived
        ' name stays local.
        If LCase(F_GetFileExtension(PmbB2xFileName, False)) = "pmb" And
            P2SFileName = "" Then
            '拡張子が「.pmb」の時以外はpmb,p2sは同階層、同ファイル名にかわる。
            F_ChangeExtension(PmbB2xFileName, "p2s", P2SFileName)
            If F_ExistFile(P2SFileName) = False Then
                LogMessage = LogMessage & "▲エラー" & vbTab & "テーブルファイル「" & P2SFileName & "」が存在しません。"
                Return False
            End If
        End If

        If FilterName <> "" Then
            If F_ExistFile(FilterName) = False Then
                LogMessage = LogMessage & "▲エラー" & vbTab & "指定されているフィルターファイル「" & FilterName & "」が存在しません。"
                Return False
            End If
        End If

        LogMessage = ""

        Return True
    End Function

    ' RunMode 1=基本変換　2=逆変換
    '
    Public Function F_B2xmlBeforeExecute(ByVal B2xmlPath As String,
                                         ByVal TempFolder As String,
                                         ByVal RunMode As Integer,
                                         ByVal InFileName As String,
                                         ByVal PmbB2xFileName As String,
                                         ByVal P2SFileName As String,
                                         ByVal ProjectName As String,
                                         ByVal LogFileName As String,
                                         ByVal ANSIinFileName As String) As Boolean


        ' Prepares the project folder TempFolder\ProjectName\. It places there the table pair
        ' (.pmb and .p2s), a generated .pm module and an ANSI copy of the input. Each failure
        ' appends one line to the log file.
        Dim LogMessage As String = ""

        Dim ModeName As String = ""
        Select Case RunMode
            Case 1
                ModeName = "変換処理："

            Case 2
                ModeName = "逆変換　："
        End Select

        Try
            ' The old error file is removed, so the later check for b2xml_err.txt in
            ' F_B2xmlBatFileExecute only sees this run's errors.
            F_DeleteFile(TempFolder & "b2xml_err.txt")

            ' A .b2x table holds both parts in one file and is split. Otherwise the .pmb is
            ' copied, and the .p2s comes from P2SFileName or from the same base name.
            If LCase(F_GetFileExtension(PmbB2xFileName, False)) = "b2x" Then
                If F_B2xmlB2Xsplit(PmbB2xFileName, TempFolder & ProjectName & "\" & ProjectName & ".pmb",
                                  TempFolder & ProjectName & "\" & ProjectName & ".p2s") = False Then
                    LogMessage = ModeName & "▲エラー" & vbTab & "前処理のテーブル「" & PmbB2xFileName & "」の分割でエラーが発生しました。"
                    F_WriteFile(LogFileName, LogMessage, False)
                    Return False
                End If
            Else
                ' The project folder TempFolder\RUNTEMP is created by F_B2xmlExecuteActivePerl
                ' before this runs.
                Call F_CopyFile(PmbB2xFileName, TempFolder & ProjectName & "\" & ProjectName & ".pmb", True)
                If P2SFileName = "" Then
                    F_ChangeExtension(PmbB2xFileName, "p2s", P2SFileName)
                End If
                Call F_CopyFile(P2SFileName, TempFolder & ProjectName & "\" & ProjectName & ".p2s", True)
            End If

            '「.pmb」から「.p2s」を取り除いたものから「.pm」を作成する。
            If F_MakeB2xmlPMFile(B2xmlPath, ProjectName, TempFolder, TempFolder & ProjectName & "\" & ProjectName & ".pmb") = False Then
                ' The .pm is built from BASE\base.pm and the .pmb copied into the project folder
                ' just above.
                LogMessage = ModeName & "▲エラー" & vbTab & "前処理のpmファイルを作成でエラーが発生しました。"
                F_WriteFile(LogFileName, LogMessage, False)
                Return False
            End If

            ' Mode 2 with CopyMode True produces ANSI whatever the input encoding. LogMessage
            ' serves as the ErrMessage buffer here and is overwritten on failure.
            If F_CodeConvert(InFileName, ANSIinFileName, 2, True, LogMessage) = False Then
                LogMessage = ModeName & "▲エラー" & vbTab & "前処理の入力ファイルのコード変換でエラーが発生しました。"
                F_WriteFile(LogFileName, LogMessage, False)
                Return False
            End If

            ' Only the forward run rewrites the XML declaration's encoding to Shift_JIS, so it
            ' matches the ANSI bytes just written.
            If RunMode = 1 Then
                If F_B2xmlRepEncoding(ANSIinFileName, 2) = False Then
                    LogMessage = ModeName & "▲エラー" & vbTab & "前処理の入力ファイルのコード変換でエラーが発生しました。"
                    F_WriteFile(LogFileName, LogMessage, False)
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            LogMessage = ModeName & "：▲エラー" & vbTab & "前処理でエラーが発生しました。"
            F_WriteFile(LogFileName, LogMessage, False)
            Return False
        End Try
    End Function

    ' RunMode 1=基本変換　2=逆変換
    Public Function F_B2xmlExecuteActivePerl(ByVal ActivePerlPath As String,
                                             ByVal TempFolder As String,
                                             ByVal B2xmlPath As String,
                                             ByVal RunMode As Integer,
                                             ByVal InFileName As String,
                                             ByVal PmbB2xFileName As String,
                                             ByVal P2SFileName As String,
                                             ByVal EncodeNo As Integer,
                                             ByVal FilterName As String,
                                             ByVal OutFileName As String,
                                             ByVal middleOutFile As String,
                                             ByVal LogFileName As String) As Boolean


        ' The trailing backslash is needed because every script and data path below is built by
        ' plain concatenation onto B2xmlPath.
        If Right(B2xmlPath, 1) <> "\" Then
            B2xmlPath = B2xmlPath & "\"
        End If

        ' Without a log name a temp file is used. Either way the log is deleted and recreated
        ' empty, so each run starts a fresh log.
        If LogFileName = "" Then
            F_GetTempFile(g_DefaultTempPath & "B2xml.log", LogFileName)
        End If
        F_DeleteFile(LogFileName)
        F_MakeFile(LogFileName)

        Dim LogMessage As String = ""

        ' Validation failure writes its message as the only log line and stops before any file is
        ' touched.
        If F_B2xmlErrCheck(ActivePerlPath, TempFolder, B2xmlPath, RunMode, InFileName, PmbB2xFileName,
                           P2SFileName, FilterName, OutFileName, LogMessage) = False Then
            F_WriteFile(LogFileName, LogMessage, False)
            Return False
        End If

        ' Output folders are created before the run, so the final copies have somewhere to go.
        F_MakeFolder(F_GetFolderPath(OutFileName))
        F_MakeFolder(F_GetFolderPath(middleOutFile))

        Dim ModeName As String = ""
        Dim bat1File As String = ""
        Dim ErrMessage As String = ""
        Dim ANSIinFileName As String = ""
        Dim ANSIoutFileName As String = ""
        ' All intermediate files live in TempFolder\RUNTEMP\ and are named after that folder, for
        ' example RUNTEMP_ANSI.xml, RUNTEMP.ot1 and RUNTEMP.txt.
        Dim ExecTempFolderName As String = "RUNTEMP"

        Call F_MakeFolder(TempFolder & ExecTempFolderName)

        If RunMode = 1 Then
            ModeName = "変換処理："
            ANSIinFileName = TempFolder & ExecTempFolderName & "\" & ExecTempFolderName & "_ANSI.xml"
            'MC-B2から受け取るxmlファイルは文字コード３の場合拡張子がpdxとなる。Jepajarが拡張子をxmlと
            '仮定しているためにテンポラリのコピーはxmlにする。
        ElseIf RunMode = 2 Then
            ModeName = "逆変換　："
            ANSIinFileName = TempFolder & ExecTempFolderName & "\" & ExecTempFolderName & "_ANSI.txt"
        End If

        Try
            If F_B2xmlBeforeExecute(B2xmlPath, TempFolder, RunMode,
                                    InFileName, PmbB2xFileName, P2SFileName, ExecTempFolderName, LogFileName, ANSIinFileName) = False Then
                Return False
            End If

            ' Forward run: batch mode 0 turns the ANSI XML into RUNTEMP.ot1, batch mode 1 turns
            ' .ot1 into RUNTEMP.txt, and an optional filter then writes RUNTEMP_Filter.txt. Each
            ' step appends an ok or error line to the log.
            If RunMode = 1 Then

                bat1File = TempFolder & "B2xmlb.bat"

                ANSIoutFileName = TempFolder & ExecTempFolderName & "\" & ExecTempFolderName & ".ot1"
                If F_B2xmlBatFileExecute(ActivePerlPath, bat1File, B2xmlPath, 0, ANSIinFileName, ExecTempFolderName,
                                         TempFolder, ErrMessage) = False Then
                    LogMessage = "基本変換：▲エラー" & vbTab & ErrMessage
                    F_WriteFile(LogFileName, LogMessage, False)
                    Return False
                Else
                    LogMessage = "基本変換：○正常終了" & vbTab
                    F_WriteFile(LogFileName, LogMessage, False)
                End If

                If middleOutFile <> "" Then
                    ' The intermediate .ot1 result is copied to middleOutFile when a name is
                    ' given.
                    F_CopyFile(ANSIoutFileName, middleOutFile, True)
                End If

                bat1File = TempFolder & "B2xmlc.bat"

                ANSIoutFileName = TempFolder & ExecTempFolderName & "\" & ExecTempFolderName & ".txt"
                If F_B2xmlBatFileExecute(ActivePerlPath, bat1File, B2xmlPath, 1, ANSIinFileName, ExecTempFolderName,
                                         TempFolder, ErrMessage) = False Then
                    LogMessage = "追加変換：▲エラー" & vbTab & ErrMessage
                    F_WriteFile(LogFileName, LogMessage, False)
                    Return False
                Else
                    LogMessage = "追加変換：○正常終了" & vbTab
                    F_WriteFile(LogFileName, LogMessage, False)
                End If

                If FilterName <> "" Then
                    'Filter実行
                    ANSIinFileName = ANSIoutFileName
                    ' The filter reads the .txt from the previous step, and ANSIoutFileName moves
                    ' on, so the final output is the filtered file.
                    ANSIoutFileName = TempFolder & ExecTempFolderName & "\" & ExecTempFolderName & "_Filter.txt"
                    ' The filter runs with m_process.g_ActivePerlPath rather than the
                    ' ActivePerlPath argument.
                    If F_FilterExecute(m_process.g_ActivePerlPath, FilterName, ANSIinFileName, ANSIoutFileName, ErrMessage) = False Then
                        LogMessage = "フィルタ：▲エラー" & vbTab & ErrMessage
                        F_WriteFile(LogFileName, LogMessage, False)
                        Return False
                    Else
                        LogMessage = "フィルタ：○正常終了" & vbTab
                        F_WriteFile(LogFileName, LogMessage, False)
                    End If
                End If

            ElseIf RunMode = 2 Then

                '逆変換の処理

                If FilterName <> "" Then
                    'Filter実行
                    ANSIoutFileName = TempFolder & ExecTempFolderName & "\" & ExecTempFolderName & "_Filter.ot3"
                    ' Reverse run: the optional filter runs first on the ANSI text, and its output
                    ' becomes the batch input.
                    If F_FilterExecute(m_process.g_ActivePerlPath, FilterName, ANSIinFileName, ANSIoutFileName, ErrMessage) = False Then
                        LogMessage = "フィルタ：▲エラー" & vbTab & ErrMessage
                        F_WriteFile(LogFileName, LogMessage, False)
                        Return False
                    Else
                        LogMessage = "フィルタ：○正常終了" & vbTab
                        F_WriteFile(LogFileName, LogMessage, False)
                    End If
                    ANSIinFileName = ANSIoutFileName
                End If

                ' Batch mode 2 chains two conversions, .txt to .ot2 and then .ot2 to .ot3;
                ' RUNTEMP.ot3 is the result.
                bat1File = TempFolder & "B2xmlbr.bat"
                ANSIoutFileName = TempFolder & ExecTempFolderName & "\" & ExecTempFolderName & ".ot3"

                If F_B2xmlBatFileExecute(ActivePerlPath, bat1File, B2xmlPath, 2, ANSIinFileName, ExecTempFolderName,
                                         TempFolder, ErrMessage) = False Then
                    LogMessage = "逆変換　：▲エラー" & vbTab & ErrMessage
                    F_WriteFile(LogFileName, LogMessage, False)
                    Return False
                Else
                    LogMessage = "逆変換　：○正常終了" & vbTab
                    F_WriteFile(LogFileName, LogMessage, False)
                End If
            End If

            ' EncodeNo above 2 means the caller wants a Unicode-family code (3 to 6, as
            ' F_GetEncoding maps them). The declaration is switched to UTF-16 and the file
            ' converted with mode 1. Otherwise the ANSI result is copied as it is.
            If EncodeNo > 2 Then

                If F_B2xmlRepEncoding(ANSIoutFileName, 3) = False Then
                    If RunMode = 1 Then
                        LogMessage = "変換　　：▲エラー" & vbTab & "後処理の出力ファイルのコード変換でエラーが発生しました。"
                    ElseIf RunMode = 2 Then
                        LogMessage = "逆変換　：▲エラー" & vbTab & "後処理の出力ファイルのコード変換でエラーが発生しました。"
                    End If
                    F_WriteFile(LogFileName, LogMessage, False)
                    Return False
                End If

                If F_CodeConvert(ANSIoutFileName, OutFileName, 1, True, ErrMessage) = False Then

                    If RunMode = 1 Then
                        LogMessage = "変換　　：▲エラー" & vbTab & "後処理の出力ファイルのコード変換でエラーが発生しました。"
                    ElseIf RunMode = 2 Then
                        LogMessage = "逆変換　：▲エラー" & vbTab & "後処理の出力ファイルのコード変換でエラーが発生しました。"
                    End If
                    F_WriteFile(LogFileName, LogMessage, False)
                    Return False
                End If
            Else

                Call F_CopyFile(ANSIoutFileName, OutFileName, True)
            End If

            Return True
        Catch ex As Exception

            ' Any unexpected exception in the steps above ends up as a single log line.
            ErrMessage = "B2-xml実行に失敗しました。"
            LogMessage = ModeName & "▲エラー" & vbTab & ErrMessage
            F_WriteFile(LogFileName, LogMessage, False)
            Return False
        End Try
    End Function

    Public Function F_B2xmlBatFileExecute(ByVal ActivePerlPath As String,
                                          ByVal BatFileName As String,
                                          ByVal B2xmlPath As String,
                                          ByVal BatMode As Integer,
                                          ByVal ANSIinFileName As String,
                                          ByVal ProjectName As String,
                                          ByVal TempFolder As String,
                                          ByRef LogMessage As String) As Boolean

        Dim ErrLog As System.IO.StreamReader
        Dim BatLog As String


        ' Mode 2 expects its input as TempFolder\ProjectName\ProjectName.txt, the name the
        ' generated batch passes to the P2E step.
        If BatMode = 2 Then
            'Xmlをtxtにリネームしてからコピー
            Call F_CopyFile(ANSIinFileName, TempFolder & ProjectName & "\" & ProjectName & ".txt", True)
        End If


        ' The batch file is rebuilt for every call, so each mode writes its own commands.
        If F_MakeB2xmlBatFile(ActivePerlPath, BatFileName, B2xmlPath, BatMode,
                              ANSIinFileName, ProjectName, TempFolder, LogMessage) = False Then
            Return False
        End If

        ' The message from F_ExecuteBatFile is replaced by a fixed one.
        If F_ExecuteBatFile(BatFileName, LogMessage) = False Then
            LogMessage = "バッチファイル実行時にエラーとなりました。"
            Return False
        End If

        ' A non-empty b2xml_err.txt in TempFolder after the batch counts as failure. Its non-empty
        ' lines are joined with no separator into the message.
        If F_ExistFile(TempFolder & "b2xml_err.txt") = True Then
            LogMessage = ""
            ErrLog = New System.IO.StreamReader(TempFolder & "b2xml_err.txt", System.Text.Encoding.Default)
            BatLog = ErrLog.ReadLine
            While Not BatLog Is Nothing
                If Not BatLog = "" Then
                    LogMessage = LogMessage & BatLog
                End If
                BatLog = ErrLog.ReadLine
            End While
            ErrLog.Close()
            LogMessage = "バッチファイル実行時にエラーとなりました。" & "「" & LogMessage & "」"
            Return False
        End If

        LogMessage = ""

        Return True


    End Function

    Public Function F_MakeB2xmlBatFile(ByVal ActivePerlPath As String,
                                    ByVal BatFileName As String,
                                    ByVal B2xmlPath As String,
                                    ByVal RunMode As Integer,
                                    ByVal XMLFileName As String,
                                    ByVal ProjectName As String,
                                    ByVal TempFolder As String,
                                     ByRef ErrMessage As String) As Boolean
        ' Writes a batch file that switches to TempFolder's drive and folder, runs MCB2-conv.pl
        ' once or twice depending on RunMode, and exits.
        ErrMessage = ""
        Try
            Dim TempData As String
            F_DeleteFile(BatFileName)
            F_MakeFile(BatFileName)

            ' Common prefix: the quoted interpreter, the quoted conversion script under B2xmlPath,
            ' then a space.
            Dim FirstData As String = """" & ActivePerlPath & """ """ & B2xmlPath & "MCB2-conv.pl"" "

            TempData = ""
            '開始ドライブ
            TempData = System.IO.Path.GetPathRoot(TempFolder)
            ' GetPathRoot of C:\work\ is C:\ (3 characters), which is trimmed to C: so the batch
            ' switches drive.
            If Len(TempData) = 3 Then
                TempData = Left(TempData, 2)
            End If
            ' SizeMode False is needed because the file exists but is still empty after
            ' F_MakeFile.
            F_WriteFile(BatFileName, TempData, False)
            '作業フォルダー
            If Len(TempFolder) > 1 Then
                TempData = TempFolder
                If Right(TempData, 1) = "\" Then
                    ' The trailing backslash is dropped before quoting: C:\work\ becomes cd
                    ' "C:\work".
                    TempData = Mid(TempData, 1, Len(TempData) - 1)
                End If

                TempData = "cd """ & TempData & """"
                F_WriteFile(BatFileName, TempData, False)

            End If

            '作業実行
            Select Case RunMode

                Case 0
                    '基本変換
                    'perl MCB2-conv.pl "プロジェクト名" P1I "プロジェクト名" "Xmlデータ名" "出力データ名"
                    TempData = """" & ProjectName & """ P1I """ & ProjectName & """ """ & XMLFileName & """ """ & ProjectName & "\" & ProjectName & ".ot1" & """"
                    ' Mode 0 command: project, P1I, project, XML input, then
                    ' ProjectName\ProjectName.ot1. The relative paths depend on the cd above.
                    F_WriteFile(BatFileName, FirstData & TempData, False)
                Case 1
                    '追加変換
                    ' perl MCB2-conv.pl "プロジェクト名" P2I "プロジェクト名" "入力データ名" "出力データ名"
                    TempData = """" & ProjectName & """ P2I """ & ProjectName & """ """ & ProjectName & "\" & ProjectName & ".ot1" & """ """ & ProjectName & "\" & ProjectName & ".txt" & """"
                    ' Mode 1 command: P2I, reading the .ot1 written by mode 0 and writing
                    ' ProjectName\ProjectName.txt.
                    F_WriteFile(BatFileName, FirstData & TempData, False)

                Case 2

                    ' Mode 2 writes two commands: P2E from .txt to .ot2, then P1E from .ot2 to
                    ' .ot3.
                    TempData = """" & ProjectName & """ P2E """ & ProjectName & """ """ & ProjectName & "\" & ProjectName & ".txt" & """ """ & ProjectName & "\" & ProjectName & ".ot2" & """"
                    F_WriteFile(BatFileName, FirstData & TempData, False)
                    TempData = """" & ProjectName & """ P1E """ & ProjectName & """ """ & ProjectName & "\" & ProjectName & ".ot2" & """ """ & ProjectName & "\" & ProjectName & ".ot3" & """"
                    F_WriteFile(BatFileName, FirstData & TempData, False)

            End Select

            F_WriteFile(BatFileName, "exit", False)

            ' The final check confirms that the file holds the written lines.
            If F_ExistFile(BatFileName) = False Then
                ErrMessage = "実行で使用するバッチファイルが作成できませんでした。"
                Return False
            End If
            Return True
        Catch ex As Exception
            ErrMessage = "実行で使用するバッチファイル作成でエラーが発生しました。"
            Return False
        End Try
    End Function

    Public Function F_ExecuteBatFile(ByVal BatFileName As String,
                                        ByRef ErrMessage As String) As Boolean
        Try
            ErrMessage = ""
            If F_ExistFile(BatFileName) = False Then
                ErrMessage = "バッチファイルが存在しません。"
                Return False
            End If
            ' Runs hidden and waits without a timeout. Shell returns 0 after the wait, so errors
            ' inside the batch show only through files it leaves behind.
            If Shell(BatFileName, AppWinStyle.Hide, True, -1) <> 0 Then
                ErrMessage = "バッチファイルの実行に失敗しました。"
                Return False
            End If
            Return True
        Catch ex As Exception
            ErrMessage = "バッチファイルの実行に失敗しました。"
            Return False
        End Try
    End Function

    Public Function F_MakeB2xmlPMFile(ByVal B2xmlPath As String,
                                    ByVal ProjectName As String,
                                    ByVal TempFolder As String,
                                    ByVal PMBFile As String) As Boolean
        Dim BaseFile As String
        Dim PMFileName As String
        Dim TempStr As String
        Dim i As Integer
        Dim rStr As String

        ' Builds ProjectName.pm from BASE\base.pm. Each template line is copied with every "BASE"
        ' replaced by the project name. The element table from the .pmb is inserted after the
        ' template's element-definition line, and the DTD return line is replaced.
        BaseFile = B2xmlPath & "BASE\base.pm"

        PMFileName = TempFolder & ProjectName & "\" & ProjectName & ".pm"
        TempStr = ""

        i = 0

        ' Output starts empty, because the lines below are appended one at a time.
        F_DeleteFile(PMFileName)
        F_MakeFile(PMFileName)
        Dim objStream As System.IO.StreamReader = Nothing

        Try

            objStream = New System.IO.StreamReader(BaseFile, System.Text.Encoding.Default)


            '読込んだ行を分割入力
            Dim readLine As String = objStream.ReadLine

            Dim Line2() As String

            While readLine IsNot Nothing

                ' The template's DTD return line is not copied as it is; the ElseIf below writes
                ' TempStr in its place.
                If readLine <> "    return ""BASE PUBLIC \""-//JEPA//DTD BASE 0.9//JA\"" \""BASE09.dtd\"""";" Then
                    rStr = Replace(readLine, "BASE", ProjectName)
                    F_WriteFile(PMFileName, rStr, False)
                End If
                ' A Like match on a "... => { type => ..., etag => ..., paratype => ... }," line
                ' marks where the .pmb entries go. The .pmb is read again each time such a line
                ' appears.
                If readLine Like "*=> { type => *, etag => *, paratype => * }," Then
                    Dim MCB2Stream As New System.IO.StreamReader(PMBFile, System.Text.Encoding.Default)
                    Dim pRead As String
                    pRead = MCB2Stream.ReadLine

                    While pRead IsNot Nothing
                        If Not Mid(pRead, 1, 1) = "#" And Not pRead = "" Then

                            ' A rule line is name, tab, p or c, tab, y or n. Example:
                            ' "title<TAB>p<TAB>y" becomes <TAB>'title' => { type => 'para', etag
                            ' => 'yes', paratype => 'CM' },.
                            If pRead Like "*" & vbTab & "[pc]" & vbTab & "[yn]" Then

                                Line2 = Split(pRead, vbTab)
                                Line2(1) = Replace(Line2(1), "p", "para")
                                Line2(1) = Replace(Line2(1), "c", "char")
                                Line2(2) = Replace(Line2(2), "y", "yes")
                                Line2(2) = Replace(Line2(2), "n", "no")

                                TempStr = vbTab & "'" + Line2(0) + "'         => { type => '" + Line2(1) + "', etag => '" + Line2(2) + "', paratype => 'CM' },"
                                F_WriteFile(PMFileName, TempStr, False)
                            ElseIf pRead Like "*.dtd*" Then
                                ' A .pmb line that mentions .dtd is kept as the text of a Perl
                                ' return statement for the DTD line.
                                TempStr = "    return """ & pRead & """;"
                            End If
                        End If
                        pRead = MCB2Stream.ReadLine
                    End While
                    MCB2Stream.Close()
                ElseIf readLine = "    return ""BASE PUBLIC \""-//JEPA//DTD BASE 0.9//JA\"" \""BASE09.dtd\"""";" Then
                    ' Writes TempStr in place of the template's DTD return line.
                    F_WriteFile(PMFileName, TempStr, False)

                End If


                readLine = objStream.ReadLine


            End While
            objStream.Close()

            Return True

        Catch ex As Exception
            If objStream IsNot Nothing Then objStream.Close()
            Return False
        End Try
    End Function

    Public Function F_B2xmlRepEncoding(ByVal XmlFileName As String,
                                       ByVal SetFLG As Int16) As Boolean

        Try
            Dim zObj As Object
            zObj = CreateObject("VBScript.RegExp")
            Dim i As Integer = 0
            ' F_GetFileLines sizes the array. Its count is at least the number of lines ReadLine
            ' returns, so indexes 1 to the count are enough.
            Call F_GetFileLines(XmlFileName, i)

            Dim DataArray() As String = New String(i) {}
            Dim j As Integer = 0
            With zObj
                .Global = True

                Dim objStream As New System.IO.StreamReader(XmlFileName, System.Text.Encoding.Default)
                Dim strbuf As String = objStream.ReadLine

                Do While (Not strbuf Is Nothing)
                    j = j + 1
                    ' i is reset to the number of lines actually read, so the rewrite below writes
                    ' exactly those lines.
                    i = j
                    DataArray(j) = strbuf

                    ' Lines containing encoding=" in any case have the quoted value replaced. The
                    ' non-greedy .*? stops at the first closing quote. Example: encoding="UTF-16"
                    ' with SetFLG 2 becomes encoding="Shift_JIS".
                    If LCase(strbuf) Like "*encoding=""*" Then
                        '                [a-zA-Z] を都合によりUTF-16を組み込む
                        .Pattern = "encoding="".*?"""
                        ' SetFLG 2 gives Shift_JIS and 3 gives UTF-16; any other value leaves the
                        ' line unchanged.
                        If SetFLG = 2 Then
                            strbuf = .Replace(strbuf, "encoding=""Shift_JIS""").ToString
                        ElseIf SetFLG = 3 Then
                            strbuf = .Replace(strbuf, "encoding=""UTF-16""").ToString
                        End If
                        DataArray(j) = strbuf
                    End If

                    ' １行読込み
                    strbuf = objStream.ReadLine
                Loop
                objStream.Close()
            End With
            zObj = Nothing

            ' The file is deleted and rewritten in the default ANSI encoding. WriteLine adds CRLF
            ' after every line, the last one included.
            F_DeleteFile(XmlFileName)
            Dim objWrite As New System.IO.StreamWriter(XmlFileName, True, System.Text.Encoding.Default)
            For j = 1 To i
                objWrite.WriteLine(DataArray(j))
            Next

            objWrite.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function F_B2xmlB2Xsplit(ByVal B2XName As String,
                                 ByVal PMBName As String,
                                 ByVal P2SName As String) As Boolean
        If F_ExistFile(B2XName) = False Then
            Return False
        End If
        Try
            Dim lineCount As Long
            F_DeleteFile(PMBName)
            F_DeleteFile(P2SName)
            ' Para switches from 0 to 1 at the first line containing <para-rule> in any case and
            ' never goes back. Lines before it go to the .pmb; that line and all following lines
            ' go to the .p2s.
            Dim Para As Int16 = 0
            lineCount = 0
            Dim zObj As Object
            zObj = CreateObject("VBScript.RegExp")
            Dim objWriteP As New System.IO.StreamWriter(PMBName, True, System.Text.Encoding.Default)
            Dim objWriteS As New System.IO.StreamWriter(P2SName, True, System.Text.Encoding.Default)

            Dim MCB2Stream As New System.IO.StreamReader(B2XName, System.Text.Encoding.Default)
            Dim pRead As String
            pRead = MCB2Stream.ReadLine

            While pRead IsNot Nothing
                If Para = 0 And InStr(LCase(pRead), "<para-rule>") > 0 Then
                    Para = 1
                End If

                If Para = 0 Then
                    objWriteP.Write(pRead & vbNewLine)
                    lineCount = lineCount + 1
                ElseIf Para = 1 Then

                    ' When the very first line contains <para-rule>, nothing has gone to the .pmb.
                    ' From then on every line has its line breaks normalised and is written to
                    ' both outputs.
                    If lineCount = 0 Then
                        With zObj
                            .Global = True
                            ' The pattern matches the text \x0D\x0A written out literally in the
                            ' data, or a real CR or LF; each becomes CRLF.
                            .Pattern = "\\x0D\\x0A|\x0D|\x0A"
                            pRead = .Replace(pRead, vbNewLine)
                        End With
                        objWriteS.Write(pRead & vbNewLine)
                        objWriteP.Write(pRead & vbNewLine)
                    Else
                        objWriteS.Write(pRead & vbNewLine)
                    End If

                End If
                pRead = MCB2Stream.ReadLine
            End While
            MCB2Stream.Close()
            objWriteP.Close()
            objWriteS.Close()
            zObj = Nothing
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Joins a table in the usual case handled by F_B2xmlB2Xsplit: the .pmb lines, then the .p2s
    ''' lines, written with CRLF into a freshly deleted B2X file. Both parts must exist and be
    ''' non-empty.
    ''' </summary>
    Public Function F_B2xmlB2XJoin(ByVal B2XName As String,
                                 ByVal PMBName As String,
                                 ByVal P2SName As String) As Boolean

        If F_ExistFile(PMBName) = False _
                Or F_ExistFile(P2SName) = False Then
            Return False
        End If

        Try

            F_DeleteFile(B2XName)

            Dim objWriteP As New System.IO.StreamWriter(B2XName, True, System.Text.Encoding.Default)

            Dim PMBStream As New System.IO.StreamReader(PMBName, System.Text.Encoding.Default)

            Dim pRead As String
            pRead = PMBStream.ReadLine

            While pRead IsNot Nothing
                objWriteP.Write(pRead & vbNewLine)
                pRead = PMBStream.ReadLine
            End While
            PMBStream.Close()

            Dim P2SStream As New System.IO.StreamReader(P2SName, System.Text.Encoding.Default)
            pRead = P2SStream.ReadLine

            While pRead IsNot Nothing
                objWriteP.Write(pRead & vbNewLine)
                pRead = P2SStream.ReadLine
            End While
            P2SStream.Close()

            objWriteP.Close()

            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    Public Function F_CopyDirectory(ByVal sourceDirName As String, ByVal destDirName As String) As Boolean
        If F_ExistDirectory(sourceDirName) = False Then
            Return False
        End If

        Dim fileName As String
        Dim fileNames As String()
        Dim dirName As String
        Dim dirNames As String()
        Dim t As Integer
        Try
            'コピー先のディレクトリがないときは作る
            If Not System.IO.Directory.Exists(destDirName) Then
                ' A newly created destination takes the source folder's attributes.
                System.IO.Directory.CreateDirectory(destDirName)
                System.IO.File.SetAttributes( _
                    destDirName, System.IO.File.GetAttributes(sourceDirName))
            End If

            '末尾が\かどうか分かる
            If destDirName(destDirName.Length - 1) <> _
                System.IO.Path.DirectorySeparatorChar Then
                'ディレクトリの構成符を追加
                destDirName = destDirName + System.IO.Path.DirectorySeparatorChar
            End If

            'sourceDirName内のコピー
            fileNames = _
                System.IO.Directory.GetFiles(sourceDirName)
            For Each fileName In fileNames
                ' Existing files of the same name in the destination are overwritten.
                System.IO.File.Copy(fileName, destDirName + System.IO.Path.GetFileName(fileName), True)
            Next

            'sourceDirName内のすべてのディレクトリを取得する
            dirNames = System.IO.Directory.GetDirectories(sourceDirName)
            ' Subfolders are copied recursively. A nested failure returns False to this level,
            ' where it is ignored.
            For Each dirName In dirNames
                'コピー
                F_CopyDirectory(dirName, destDirName + System.IO.Path.GetFileName(dirName))
            Next

            ' Polls up to 1001 times at half-second intervals, about eight minutes, for the
            ' destination to appear. Since the check comes before the sleep, an existing folder
            ' ends the loop at once.
            For t = 0 To 1000
                If F_ExistDirectory(destDirName) Then
                    Exit For
                End If
                System.Threading.Thread.Sleep(500) ' 0.5秒待つ
            Next
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' Adds matching files to the caller's list without clearing it. A missing folder or any error
    ''' leaves the list as it was.
    ''' </summary>
    Public Sub F_GetFiles(ByVal folder As String, ByVal searchPattern As String, ByRef files As ArrayList)
        Try
            'folder内のsearchPatternにマッチするすべてのファイルを取得し、filesに追加する
            If F_ExistDirectory(folder) = False Then
                Exit Sub
            End If
            Dim fs As String() = _
                System.IO.Directory.GetFiles(folder, searchPattern)
            files.AddRange(fs)
        Catch ex As Exception
        End Try
    End Sub

    Public Function F_MoveFolder(ByVal OldFolder As String, ByVal NewFolder As String) As Boolean
        If F_ExistDirectory(OldFolder) = False Then
            Return False
        End If

        Try
            ' An existing destination is deleted with all its contents first, since Directory.Move
            ' requires that the target not exist.
            If F_ExistDirectory(NewFolder) = True Then
                '一応存在していたら消しておく
                F_DeleteDirectory(NewFolder)
            End If

            ' Directory.Move cannot move across volumes; that case throws and leads to the Catch.
            System.IO.Directory.Move(OldFolder, NewFolder)

            ' 移動先のフォルダーができるのを待つ
            Dim i As Integer = 0
            ' Same bounded wait as in F_CopyDirectory, up to 1001 half-second polls. True is
            ' returned after the loop either way.
            Do
                If F_ExistDirectory(NewFolder) Then
                    Exit Do
                End If
                System.Threading.Thread.Sleep(500) ' 0.5秒待つ
                i = i + 1 ' カウントをインクリメントする
            Loop While i <= 1000
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    '機能：ファイルのコードをファイルに基づき、プロパティを返す。
    '返却: Encoding      ：変換成功 
    Public Function F_GetEncoding(ByVal FileName As String) As System.Text.Encoding
        Try
            ' Unlike F_GetFileEncodeNo, there is no existence check and code 0 maps to the default
            ' encoding. Codes 5 and 6 both give UTF8.
            Select Case (GetEncodingType2(FileName))
                Case 0, 1, 2
                    Return System.Text.Encoding.Default
                Case 3
                    Return System.Text.Encoding.Unicode
                Case 4
                    Return System.Text.Encoding.BigEndianUnicode
                Case 5, 6
                    Return System.Text.Encoding.UTF8
                Case Else
            End Select
        Catch ex As Exception
            Return System.Text.Encoding.Default
        End Try
        ' Codes outside 0 to 6 fall through to the default encoding.
        Return System.Text.Encoding.Default
    End Function


    '機能：フィルターを作成する
    '返却: True          ：変換成功 
    '      False         ：変換失敗
    Public Function F_MakeFilter(ByVal RepTableName As String,
                                 ByVal FilterName As String,
                                 ByRef ErrValue As Long,
                                 ByVal CheckKekkaFile As String,
                                 Optional ByVal MultiFlg As Boolean = False,
                                 Optional ByVal ReverseFlg As Boolean = False) As Boolean

        ' Builds a Perl filter from a replacement table. The table is converted to ANSI and
        ' optionally reversed, then checked rule by rule with F_CheckTable3, which logs failures
        ' to CheckKekkaFile and puts the count in ErrValue. F_MakePerlProgram then turns it into
        ' FilterName.
        F_DeleteFile(FilterName)

        If F_ExistDirectory(F_GetFolderPath(FilterName)) = False Then
            F_MakeFolder(F_GetFolderPath(FilterName))
        End If

        Dim ErrMessage As String = ""

        'テンポラリファイル作成
        Dim TempFile As String = ""

        F_GetTempFile(g_DefaultTempPath & "repTable.tmp", TempFile)
        'コード変換
        If F_CodeConvert(RepTableName, TempFile, 2, True, ErrMessage) = False Then
            ' If conversion fails, the original table is used as it is.
            TempFile = RepTableName
        End If


        Dim TempReverseFile As String = ""

        F_GetTempFile(g_DefaultTempPath & "repTable2.tmp", TempReverseFile)

        If ReverseFlg Then
            'リバース作成
            If F_MakeFilterReverse(TempFile, TempReverseFile) = False Then
                ' If reversal fails, the unreversed table is used.
                TempReverseFile = TempFile
            End If
        Else
            TempReverseFile = TempFile
        End If

        ' The check result does not stop filter creation; ErrValue of -1 or a positive count is
        ' left for the caller to act on.
        ErrValue = F_CheckTable3(CheckKekkaFile, TempReverseFile, g_DefaultTempPath, True)

        'フィルタープログラム作成
        If F_MakePerlProgram(F_GetFileName(RepTableName), FilterName, TempReverseFile, MultiFlg, ReverseFlg) = False Then
            ' Only a failure to write the filter program makes this return False.
            Return False
        End If

        Return True
    End Function

    '機能：テンポラリテーブルからフィルタープログラムを作成
    '返却: True          ：成功
    '      False         ：失敗
    'MultiLineがTrueのときは、テキスト全文に対する置換を行う。（置換／が最初の文字列に出現するものとして処理）
    'MultiLineがFalseのときは、行ごとに置換を行う。
    Public Function F_MakePerlProgram(ByVal TitleName As String,
                                      ByVal ProgFile As String,
                                      ByVal TableFile As String,
                                      Optional ByVal MultiLine As Boolean = False,
                                      Optional ByVal ReverseFlg As Boolean = False) As Boolean
        Dim zObj As Object
        Dim RegOpt1 As String
        Dim RegOpt2 As String
        Dim j As Integer
        Dim t As Integer
        ' DataArray1(11) has 12 slots. Indexes 0 to 8 are used for the header and 0 to 2 for the
        ' footer.
        Dim DataArray1(11) As String
        Dim Data() As String

        Dim cntLine As String

        zObj = CreateObject("VBScript.RegExp")

        '. 正規表現の定義
        RegOpt1 = "([^\\])\\u([0-9a-fA-F])"
        RegOpt2 = "([^\\])\\_([a-z])"

        If MultiLine Then
            '全行を対象とした置換
            j = 8
            ' Multi-line header: the whole input is joined into $str, so the rules see line breaks
            ' and are written with the m flag.
            DataArray1(0) = "$outfile = $ARGV[1];" & vbTab & "# 出力ファイル名"
            DataArray1(1) = "$infile = $ARGV[0];" & vbTab & "# 入力ファイル名"
            DataArray1(2) = "$str = """";"
            DataArray1(3) = "open(INFILE, ""$infile"");"
            DataArray1(4) = vbTab & "while (<INFILE>) {"
            DataArray1(5) = vbTab & vbTab & "$str .= $_;"
            DataArray1(6) = vbTab & "}"
            DataArray1(7) = "close(INFILE);" & vbNewLine
            DataArray1(8) = "# 変換テーブルの内容"
        Else
            '行単位を対象とした置換
            j = 8
            ' Per-line header: it opens the for loop over @indata that the footer closes, so
            ' header and footer must stay paired.
            DataArray1(0) = "$outfile = $ARGV[1];" & vbTab & "# 出力ファイル名"
            DataArray1(1) = "$infile = $ARGV[0];" & vbTab & "# 入力ファイル名"
            DataArray1(2) = "open(INFILE, ""$infile"");"
            DataArray1(3) = vbTab & "$inmax = @indata = <INFILE>;"
            DataArray1(4) = "close(INFILE);" & vbNewLine
            DataArray1(5) = "open(OUTFILE, '>'.""$outfile"");"
            DataArray1(6) = vbTab & "for($t = 0; $t < $inmax; $t++){"
            DataArray1(7) = vbTab & vbTab & "$str = $indata[$t];" & vbNewLine
            DataArray1(8) = vbTab & vbTab & "# 変換テーブルの内容"
        End If

        '仮登録ファイル書き込み用
        Dim objWrite As New System.IO.StreamWriter(ProgFile, False, System.Text.Encoding.Default)

        ' A banner naming the table comes first in the generated program.
        objWrite.Write("#===========================================================================" & vbNewLine)
        objWrite.Write("# 変換テーブル「" & TitleName & "」のフィルタープログラム" & vbNewLine)
        objWrite.Write("#===========================================================================" & vbNewLine)

        '置換変換処理
        For t = 0 To j
            objWrite.Write(DataArray1(t) & vbNewLine)
        Next

        '変換テーブルより読込
        Dim objStream As New System.IO.StreamReader(TableFile, System.Text.Encoding.Default)
        ' The table is read in the ANSI default encoding that F_MakeFilter's conversion produced.
        cntLine = objStream.ReadLine

        Try
            Do While Not cntLine Is Nothing
                If Not cntLine = "" And
                   Not Left(cntLine, 1) = "#" Then

                    ' Split on the full-width slash when present, otherwise on a tab.
                    If InStr(1, cntLine, "／") > 0 Then
                        Data = Split(cntLine, "／")
                    Else
                        Data = Split(cntLine, vbTab)
                    End If
                    '２次元目に分割している文字列がない場合はブランクで補う
                    If UBound(Data) = 0 Then
                        ' A line with no separator becomes a deleting rule: the whole line is the
                        ' pattern and the replacement is empty.
                        ReDim Data(1)
                        Data(0) = cntLine
                        Data(1) = ""
                    End If

                    '\p{Open} → \u0028 変換などの対応
                    '本来は[uU]で実装なのだがうまくいかない
                    For t = 0 To 1
                        With zObj
                            .Global = True
                            .Pattern = RegOpt1
                            Data(t) = .Replace(Data(t), "$1\\u$2").ToString
                            .Pattern = RegOpt2
                            Data(t) = .Replace(Data(t), "$1\\_$2").ToString
                        End With
                    Next

                    If MultiLine Then
                        ' Example: the rule "foo／bar" becomes $str =~ s/foo/bar/gm; in multi-line
                        ' mode, and an indented $str =~ s/foo/bar/g; in per-line mode. Table text
                        ' is inserted as a raw regex, so Perl metacharacters in the table act as
                        ' regex syntax.
                        objWrite.Write("$str =~ s/" & Data(0) & "/" & Data(1) & "/gm;" & vbNewLine)
                    Else
                        objWrite.Write(vbTab & vbTab & "$str =~ s/" & Data(0) & "/" & Data(1) & "/g;" & vbNewLine)
                    End If

                End If
                cntLine = objStream.ReadLine
            Loop

            '出力処理
            If MultiLine Then
                '全行を対象とした置換時
                j = 2
                ' The multi-line footer opens the output and writes $str once. The per-line footer
                ' prints each line, closes the loop opened in the header, and closes the output.
                DataArray1(0) = vbNewLine & "open(OUTFILE, '>'.""$outfile"");"
                DataArray1(1) = vbTab & "print OUTFILE ""$str"";"
                DataArray1(2) = "close(OUTFILE);"
            Else
                '行単位を対象とした置換時
                j = 2
                DataArray1(0) = vbNewLine & vbTab & vbTab & "printf OUTFILE ""%s"",""$str"";"
                DataArray1(1) = vbTab & "}"
                DataArray1(2) = "close(OUTFILE);"
            End If

            For t = 0 To j
                objWrite.Write(DataArray1(t) & vbNewLine)
            Next

            Return True
        Catch ex As Exception
            Return False
        Finally
            ' Finally closes both streams even when a table line throws, so a partly written
            ' program is left on disk when False comes back.
            objStream.Close()
            objWrite.Close()
            zObj = Nothing
        End Try
    End Function

    '機能：変換テーブルの置換前と置換後を入れ替えたテーブルを作成
    '返却: True          ：成功
    '      False         ：失敗
    Public Function F_MakeFilterReverse(ByVal TableName As String,
                                        ByVal NewTableName As String) As Boolean
        Try
            Dim Data() As String
            Dim objStream As System.IO.StreamReader
            'リバースファイル名
            Dim objWrite As New System.IO.StreamWriter(NewTableName, False, System.Text.Encoding.Default)
            '変換テーブルより読込
            objStream = New System.IO.StreamReader(TableName, System.Text.Encoding.Default)
            ' The writer is opened before the table is read, so NewTableName is truncated even if
            ' reading then fails.
            Dim cntLine As String = objStream.ReadLine

            Try
                Do While Not cntLine Is Nothing
                    If Not cntLine = "" And
                        Not Left(cntLine, 1) = "#" Then

                        ' Each rule is written back as replacement, tab, pattern, always with a
                        ' tab separator, even when the input used the full-width slash. Example:
                        ' "a／b" becomes "b<TAB>a", and a line without a separator, "abc", becomes
                        ' "<TAB>abc", a rule with an empty pattern.
                        If InStr(1, cntLine, "／") > 0 Then
                            Data = Split(cntLine, "／")
                        Else
                            Data = Split(cntLine, vbTab)
                        End If
                        If UBound(Data) = 0 Then
                            ReDim Data(1)
                            Data(0) = cntLine
                            Data(1) = ""
                        End If
                        objWrite.Write(Data(1) & vbTab & Data(0) & vbNewLine)
                    End If
                    cntLine = objStream.ReadLine
                Loop
            Catch ex As Exception
                ' Return False inside the Try still runs Finally, so both streams are closed.
                Return False
            Finally
                objStream.Close()
                objWrite.Close()
            End Try

        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    '機能：フィルター実行
    '返却: True          ：成功
    '      False         ：失敗
    Public Function F_FilterExecute(ByVal PerlPath As String,
                                    ByVal FilterFile As String,
                                    ByVal InputFile As String,
                                    ByVal outPutFile As String,
                                    ByRef ErrMessage As String) As Boolean

        ErrMessage = ""

        ' The filter program gets input and output as $ARGV[0] and $ARGV[1], the order the header
        ' from F_MakePerlProgram reads them.
        Dim app_qx As String = """" & InputFile & """" & " " & """" & outPutFile & """"
        If F_ExecutePerl(PerlPath, FilterFile, app_qx, ErrMessage) = False Then
            Return False
        End If
        Return True

    End Function

    ''' <summary>
    ''' Kernel32 ini-file entry points used by F_GetIniFileValue and F_WriteIniFileValue. Auto lets
    ''' the runtime choose between the ANSI and Unicode export for the platform.
    ''' </summary>
    Public Class IniApi

        ''' <summary>
        ''' Returns the number of characters copied, not counting the terminator; F_GetIniFileValue
        ''' does not use that value.
        ''' </summary>
        Declare Auto Function GetPrivateProfileString Lib "kernel32" (
            ByVal lpApplicationName As String,
            ByVal lpKeyName As String,
            ByVal lpDefault As String,
            ByVal lpReturnedString As System.Text.StringBuilder,
            ByVal nSize As System.UInt32,
            ByVal lpFileName As String) As System.UInt32

        ''' <summary>
        ''' Returns non-zero on success; F_WriteIniFileValue does not use that value.
        ''' </summary>
        Declare Auto Function WritePrivateProfileString Lib "kernel32" (
            ByVal lpApplicationName As String,
            ByVal lpKeyName As String,
            ByVal lpstring As String,
            ByVal lpFileName As String) As System.UInt32

    End Class

End Module
