Namespace My

    Partial Friend Class MyApplication

        Protected Overrides Sub OnCreateMainForm()
            SetFilePath()
            Me.MainForm = Global.B2_XMLu.Editor_Form
        End Sub

    End Class

End Namespace
