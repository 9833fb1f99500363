<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Editor_Form
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me._Editor_button_3 = New System.Windows.Forms.Button
        Me._Editor_button_2 = New System.Windows.Forms.Button
        Me._Editor_button_1 = New System.Windows.Forms.Button
        Me._Editor_button_0 = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.Set_Button = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Table1OpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.Table2OpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.HenkanOpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.RevHenkanOpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me._Editor_Text_3 = New System.Windows.Forms.TextBox
        Me._Editor_Text_2 = New System.Windows.Forms.TextBox
        Me._Editor_Text_1 = New System.Windows.Forms.TextBox
        Me._Editor_Text_0 = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        '_Editor_button_3
        '
        Me._Editor_button_3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._Editor_button_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._Editor_button_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Editor_button_3.Location = New System.Drawing.Point(314, 151)
        Me._Editor_button_3.Name = "_Editor_button_3"
        Me._Editor_button_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Editor_button_3.Size = New System.Drawing.Size(49, 25)
        Me._Editor_button_3.TabIndex = 8
        Me._Editor_button_3.Text = "参照"
        '
        '_Editor_button_2
        '
        Me._Editor_button_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._Editor_button_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Editor_button_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Editor_button_2.Location = New System.Drawing.Point(314, 111)
        Me._Editor_button_2.Name = "_Editor_button_2"
        Me._Editor_button_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Editor_button_2.Size = New System.Drawing.Size(49, 25)
        Me._Editor_button_2.TabIndex = 6
        Me._Editor_button_2.Text = "参照"
        '
        '_Editor_button_1
        '
        Me._Editor_button_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._Editor_button_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Editor_button_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Editor_button_1.Location = New System.Drawing.Point(314, 71)
        Me._Editor_button_1.Name = "_Editor_button_1"
        Me._Editor_button_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Editor_button_1.Size = New System.Drawing.Size(49, 25)
        Me._Editor_button_1.TabIndex = 4
        Me._Editor_button_1.Text = "参照"
        '
        '_Editor_button_0
        '
        Me._Editor_button_0.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._Editor_button_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Editor_button_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Editor_button_0.Location = New System.Drawing.Point(314, 31)
        Me._Editor_button_0.Name = "_Editor_button_0"
        Me._Editor_button_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Editor_button_0.Size = New System.Drawing.Size(49, 25)
        Me._Editor_button_0.TabIndex = 2
        Me._Editor_button_0.Text = "参照"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Cancel_Button.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cancel_Button.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Cancel_Button.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cancel_Button.Location = New System.Drawing.Point(282, 195)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cancel_Button.Size = New System.Drawing.Size(73, 33)
        Me.Cancel_Button.TabIndex = 10
        Me.Cancel_Button.Text = "キャンセル"
        '
        'Set_Button
        '
        Me.Set_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Set_Button.Cursor = System.Windows.Forms.Cursors.Default
        Me.Set_Button.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Set_Button.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Set_Button.Location = New System.Drawing.Point(203, 195)
        Me.Set_Button.Name = "Set_Button"
        Me.Set_Button.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Set_Button.Size = New System.Drawing.Size(73, 33)
        Me.Set_Button.TabIndex = 9
        Me.Set_Button.Text = "設定"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(12, 138)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(321, 17)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "逆変換結果(推奨:Internet Explorer等のWebブラウザ)"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(12, 98)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(321, 17)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "変換結果(推奨:B2エディタ,もしくは,市販エディタ）"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(12, 58)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(177, 17)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "テーブル２(推奨：B2エディタ)"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(12, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(193, 17)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "テーブル１(推奨：市販エディタ)"
        '
        'Table1OpenFileDialog
        '
        Me.Table1OpenFileDialog.FileName = "OpenFileDialog1"
        '
        'Table2OpenFileDialog
        '
        Me.Table2OpenFileDialog.FileName = "OpenFileDialog1"
        '
        'HenkanOpenFileDialog
        '
        Me.HenkanOpenFileDialog.FileName = "OpenFileDialog2"
        '
        'RevHenkanOpenFileDialog
        '
        Me.RevHenkanOpenFileDialog.FileName = "OpenFileDialog3"
        '
        '_Editor_Text_3
        '
        Me._Editor_Text_3.AcceptsReturn = True
        Me._Editor_Text_3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._Editor_Text_3.BackColor = System.Drawing.SystemColors.Window
        Me._Editor_Text_3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._Editor_Text_3.DataBindings.Add(New System.Windows.Forms.Binding("Text", My.MySettings.Default, "RevHenkanName", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me._Editor_Text_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me._Editor_Text_3.Location = New System.Drawing.Point(12, 154)
        Me._Editor_Text_3.MaxLength = 0
        Me._Editor_Text_3.Name = "_Editor_Text_3"
        Me._Editor_Text_3.ReadOnly = True
        Me._Editor_Text_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Editor_Text_3.Size = New System.Drawing.Size(295, 19)
        Me._Editor_Text_3.TabIndex = 7
        Me._Editor_Text_3.Text = My.MySettings.Default.RevHenkanName
        '
        '_Editor_Text_2
        '
        Me._Editor_Text_2.AcceptsReturn = True
        Me._Editor_Text_2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._Editor_Text_2.BackColor = System.Drawing.SystemColors.Window
        Me._Editor_Text_2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._Editor_Text_2.DataBindings.Add(New System.Windows.Forms.Binding("Text", My.MySettings.Default, "HenkanName", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me._Editor_Text_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me._Editor_Text_2.Location = New System.Drawing.Point(12, 114)
        Me._Editor_Text_2.MaxLength = 0
        Me._Editor_Text_2.Name = "_Editor_Text_2"
        Me._Editor_Text_2.ReadOnly = True
        Me._Editor_Text_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Editor_Text_2.Size = New System.Drawing.Size(295, 19)
        Me._Editor_Text_2.TabIndex = 5
        Me._Editor_Text_2.Text = My.MySettings.Default.HenkanName
        '
        '_Editor_Text_1
        '
        Me._Editor_Text_1.AcceptsReturn = True
        Me._Editor_Text_1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._Editor_Text_1.BackColor = System.Drawing.SystemColors.Window
        Me._Editor_Text_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._Editor_Text_1.DataBindings.Add(New System.Windows.Forms.Binding("Text", My.MySettings.Default, "Table2Name", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me._Editor_Text_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._Editor_Text_1.Location = New System.Drawing.Point(12, 74)
        Me._Editor_Text_1.MaxLength = 0
        Me._Editor_Text_1.Name = "_Editor_Text_1"
        Me._Editor_Text_1.ReadOnly = True
        Me._Editor_Text_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Editor_Text_1.Size = New System.Drawing.Size(295, 19)
        Me._Editor_Text_1.TabIndex = 3
        Me._Editor_Text_1.Text = My.MySettings.Default.Table2Name
        '
        '_Editor_Text_0
        '
        Me._Editor_Text_0.AcceptsReturn = True
        Me._Editor_Text_0.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me._Editor_Text_0.BackColor = System.Drawing.SystemColors.Window
        Me._Editor_Text_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me._Editor_Text_0.DataBindings.Add(New System.Windows.Forms.Binding("Text", My.MySettings.Default, "Table1Name", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me._Editor_Text_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._Editor_Text_0.Location = New System.Drawing.Point(12, 34)
        Me._Editor_Text_0.MaxLength = 0
        Me._Editor_Text_0.Name = "_Editor_Text_0"
        Me._Editor_Text_0.ReadOnly = True
        Me._Editor_Text_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Editor_Text_0.Size = New System.Drawing.Size(295, 19)
        Me._Editor_Text_0.TabIndex = 1
        Me._Editor_Text_0.Text = My.MySettings.Default.Table1Name
        '
        'Editor_Form
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(379, 240)
        Me.Controls.Add(Me._Editor_button_3)
        Me.Controls.Add(Me._Editor_button_2)
        Me.Controls.Add(Me._Editor_button_1)
        Me.Controls.Add(Me._Editor_Text_3)
        Me.Controls.Add(Me._Editor_Text_2)
        Me.Controls.Add(Me._Editor_Text_1)
        Me.Controls.Add(Me._Editor_button_0)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.Set_Button)
        Me.Controls.Add(Me._Editor_Text_0)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.MaximumSize = New System.Drawing.Size(1280, 274)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(385, 274)
        Me.Name = "Editor_Form"
        Me.ShowIcon = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.Text = "エディタ設定"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents _Editor_button_3 As System.Windows.Forms.Button
    Public WithEvents _Editor_button_2 As System.Windows.Forms.Button
    Public WithEvents _Editor_button_1 As System.Windows.Forms.Button
    Public WithEvents _Editor_Text_3 As System.Windows.Forms.TextBox
    Public WithEvents _Editor_Text_2 As System.Windows.Forms.TextBox
    Public WithEvents _Editor_Text_1 As System.Windows.Forms.TextBox
    Public WithEvents _Editor_button_0 As System.Windows.Forms.Button
    Public WithEvents Cancel_Button As System.Windows.Forms.Button
    Public WithEvents Set_Button As System.Windows.Forms.Button
    Public WithEvents _Editor_Text_0 As System.Windows.Forms.TextBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Table1OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Table2OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents HenkanOpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents RevHenkanOpenFileDialog As System.Windows.Forms.OpenFileDialog

End Class
