Imports Xunit

Namespace Global.B2_XMLu.Tests

    ''' <summary>The editor settings window, shown for real (under Xvfb).</summary>
    Public Class EditorFormTests
        Implements IDisposable

        ''' <summary>
        ''' The default settings instance is shared by the form and every test, so Reset here and in
        ''' Dispose keeps values saved by one test from reaching the next one.
        ''' </summary>
        Private ReadOnly settings As Global.B2_XMLu.My.MySettings = Global.B2_XMLu.My.MySettings.Default

        ''' <summary>
        ''' xUnit builds a new instance for each test, so each test starts from reset settings, and
        ''' SetFilePath has run before any form loads.
        ''' </summary>
        Public Sub New()
            settings.Reset()
            SetFilePath()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            settings.Reset()
        End Sub

        ''' <summary>
        ''' DoEvents lets the Load handler and pending messages run, so the boxes hold their loaded
        ''' values before the caller reads them.
        ''' </summary>
        Private Shared Function Shown() As Editor_Form
            Dim form As New Editor_Form()
            form.Show()
            System.Windows.Forms.Application.DoEvents()
            Return form
        End Function

        ''' <summary>
        ''' The boxes are in the order 0 to 3, which matches Table1Name, Table2Name, HenkanName and
        ''' RevHenkanName in SetButton_StoresTheFourBoxes.
        ''' </summary>
        Private Shared Function Texts(ByVal form As Editor_Form) As String()
            Return {form._Editor_Text_0.Text, form._Editor_Text_1.Text, form._Editor_Text_2.Text, form._Editor_Text_3.Text}
        End Function

        <Fact>
        Public Sub Load_WithEmptySettings_ShowsCheckEditorsChoices()
            Using form As Editor_Form = Shown()
                Assert.Equal("エディタ設定", form.Text)
                ' With nothing saved, the first three boxes expect g_TextEditorPath and the fourth
                ' expects g_IEBrowsa, and that last file must exist.
                Assert.Equal({g_TextEditorPath, g_TextEditorPath, g_TextEditorPath, g_IEBrowsa}, Texts(form))
                Assert.True(F_ExistFile(g_IEBrowsa))
            End Using
        End Sub

        <Fact>
        Public Sub Load_WithSavedSettings_ShowsThem()
            settings.Table1Name = "t1.exe"
            settings.RevHenkanName = "r.exe"
            settings.Save()
            Using form As Editor_Form = Shown()
                ' Slots 1 and 2 were never saved and stay empty; they do not fall back to the
                ' editor paths the way the empty-settings case does.
                Assert.Equal({"t1.exe", "", "", "r.exe"}, Texts(form))
            End Using
        End Sub

        <Fact>
        Public Sub SetButton_StoresTheFourBoxes()
            Dim form As Editor_Form = Shown()
            form._Editor_Text_0.Text = "a.exe"
            form._Editor_Text_1.Text = "b.exe"
            form._Editor_Text_2.Text = "c.exe"
            form._Editor_Text_3.Text = "d.exe"
            ' Reload rereads the stored values, so the assertion proves that Set saved them, not
            ' just that it changed them in memory.
            form.Set_Button.PerformClick()
            Assert.False(form.Visible)
            settings.Reload()
            Assert.Equal({"a.exe", "b.exe", "c.exe", "d.exe"}, {settings.Table1Name, settings.Table2Name, settings.HenkanName, settings.RevHenkanName})
        End Sub

        <Fact>
        Public Sub CancelAndClose_DropUnsavedEdits()
            settings.Table2Name = "saved.exe"
            settings.Save()
            ' Each way of leaving runs in turn, each on a fresh form.
            For Each leave As Action(Of Editor_Form) In {Sub(f) f.Cancel_Button.PerformClick(), Sub(f) f.Close()}
                Dim form As Editor_Form = Shown()
                form._Editor_Text_1.Text = "edited.exe"
                ' An edit reaches the setting at once, so the check after leave shows that Cancel
                ' or Close put back the saved value.
                Assert.Equal("edited.exe", settings.Table2Name)
                leave(form)
                Assert.Equal("saved.exe", settings.Table2Name)
            Next
        End Sub

    End Class

End Namespace
