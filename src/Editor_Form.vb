''' <summary>
''' Lets the user pick four executable paths, one per slot 0 to 3, and keep or discard them through
''' My.Settings. On load the four text boxes are filled from g_UseEditor, which is copied from the
''' four settings unless all four are empty, in which case CheckEditor runs instead. Each browse
''' button uses its own file dialog and writes the chosen path into the text box with the same
''' suffix. The set button saves the settings before closing, while cancel and any close reload
''' them, so unsaved changes are dropped.
''' </summary>
Public Class Editor_Form

#Region " キャンセル "
    ''' <summary>
    ''' キャンセル
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click

        '設定されているレジストリを呼び出す
        My.Settings.Reload()

        'フォームを閉じる
        Me.Close()

    End Sub
#End Region

#Region " エディタ設定 "
    ''' <summary>
    ''' 参照ボタン
    ''' </summary>
    Private Sub _Editor_button_0_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _Editor_button_0.Click

        ' The name is cleared first so the dialog opens with no file preselected, even after an
        ' earlier pick.
        With Table1OpenFileDialog

            'はじめのファイル名を指定する
            .FileName = ""
            ' The part before the bar is the label and the part after is the pattern, so only .exe
            ' files are listed.
            .Filter = _
                "exeﾌｧｲﾙ（*.exe）|*.exe"
            'タイトルを設定する
            .Title = "テキストエディタを指定"

            'ダイアログを表示する
            If .ShowDialog() = DialogResult.OK Then

                'OKボタンがクリックされたとき、選択されたファイル名を表示する
                Me._Editor_Text_0.Text = .FileName

            End If

        End With

    End Sub
    ''' <summary>
    ''' Same steps as button 0, but for slot 1, with its own dialog and text box.
    ''' </summary>
    Private Sub _Editor_button_1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _Editor_button_1.Click

        With Table2OpenFileDialog

            'はじめのファイル名を指定する
            .FileName = ""
            .Filter = _
                "exeﾌｧｲﾙ（*.exe）|*.exe"
            'タイトルを設定する
            .Title = "テキストエディタを指定"

            'ダイアログを表示する
            If .ShowDialog() = DialogResult.OK Then

                'OKボタンがクリックされたとき、選択されたファイル名を表示する
                Me._Editor_Text_1.Text = .FileName

            End If

        End With

    End Sub
    Private Sub _Editor_button_2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _Editor_button_2.Click

        With HenkanOpenFileDialog

            'はじめのファイル名を指定する
            .FileName = ""
            .Filter = _
                "exeﾌｧｲﾙ（*.exe）|*.exe"
            'タイトルを設定する
            .Title = "テキストエディタを指定"

            'ダイアログを表示する
            If .ShowDialog() = DialogResult.OK Then

                'OKボタンがクリックされたとき、選択されたファイル名を表示する
                Me._Editor_Text_2.Text = .FileName

            End If

        End With

    End Sub
    Private Sub _Editor_button_3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _Editor_button_3.Click

        ' If the dialog is cancelled, the text box keeps its current path.
        With RevHenkanOpenFileDialog

            'はじめのファイル名を指定する
            .FileName = ""
            .Filter = _
                "exeﾌｧｲﾙ（*.exe）|*.exe"
            'タイトルを設定する
            .Title = "テキストエディタを指定"

            'ダイアログを表示する
            If .ShowDialog() = DialogResult.OK Then

                'OKボタンがクリックされたとき、選択されたファイル名を表示する
                Me._Editor_Text_3.Text = .FileName

            End If

        End With

    End Sub


    ''' <summary>
    ''' 設定ボタン
    ''' </summary>
    Private Sub Set_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Set_Button.Click

        'レジストリに書き込む
        My.Settings.Save()

        'フォームを閉じる
        Me.Close()

    End Sub

#End Region

    ''' <summary>
    ''' Runs after every close, including after Set_Button. There Reload reads back the values just
    ''' saved, so they survive, while edits left by cancel or the close box are discarded.
    ''' </summary>
    Private Sub Editor_Form_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        '設定されているレジストリを呼び出す
        My.Settings.Reload()

        'フォームを閉じる
        Me.Close()
    End Sub

    Private Sub Editor_Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' And evaluates all four tests, and the branch runs only when every name is empty. If only
        ' HenkanName is set, all four are copied and the three empty ones stay empty.
        If My.Settings.Table1Name = "" And My.Settings.Table2Name = "" And My.Settings.HenkanName = "" And My.Settings.RevHenkanName = "" Then
            CheckEditor()
        Else
            ' Index order 0 to 3 matches the text boxes and buttons.
            g_UseEditor(0) = My.Settings.Table1Name
            g_UseEditor(1) = My.Settings.Table2Name
            g_UseEditor(2) = My.Settings.HenkanName
            g_UseEditor(3) = My.Settings.RevHenkanName
        End If

        ' The text boxes show whatever g_UseEditor holds after either branch.
        Me._Editor_Text_0.Text = g_UseEditor(0)
        Me._Editor_Text_1.Text = g_UseEditor(1)
        Me._Editor_Text_2.Text = g_UseEditor(2)
        Me._Editor_Text_3.Text = g_UseEditor(3)
    End Sub

End Class
