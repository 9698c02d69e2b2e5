<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Window
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents FileName As System.Windows.Forms.TextBox
    Friend WithEvents SelectButton As System.Windows.Forms.Button
    Friend WithEvents DoButton As System.Windows.Forms.Button
    Friend WithEvents CanButton As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents AlignComboBox As System.Windows.Forms.ComboBox
    'Windows フォーム デザイナを使ってこの方法による変更を行ってください。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.FileName = New System.Windows.Forms.TextBox
        Me.SelectButton = New System.Windows.Forms.Button
        Me.DoButton = New System.Windows.Forms.Button
        Me.CanButton = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.AlignComboBox = New System.Windows.Forms.ComboBox
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'FileName
        '
        Me.FileName.Font = New System.Drawing.Font("MS UI Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FileName.Location = New System.Drawing.Point(21, 131)
        Me.FileName.Name = "FileName"
        Me.FileName.Size = New System.Drawing.Size(431, 21)
        Me.FileName.TabIndex = 1
        Me.FileName.Text = ""
        '
        'SelectButton
        '
        Me.SelectButton.Location = New System.Drawing.Point(441, 28)
        Me.SelectButton.Name = "SelectButton"
        Me.SelectButton.Size = New System.Drawing.Size(37, 21)
        Me.SelectButton.TabIndex = 2
        Me.SelectButton.Text = "参照"
        '
        'DoButton
        '
        Me.DoButton.Location = New System.Drawing.Point(266, 185)
        Me.DoButton.Name = "DoButton"
        Me.DoButton.Size = New System.Drawing.Size(64, 24)
        Me.DoButton.TabIndex = 3
        Me.DoButton.Text = "出力"
        '
        'CanButton
        '
        Me.CanButton.Location = New System.Drawing.Point(339, 185)
        Me.CanButton.Name = "CanButton"
        Me.CanButton.Size = New System.Drawing.Size(64, 24)
        Me.CanButton.TabIndex = 4
        Me.CanButton.Text = "キャンセル"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.SelectButton})
        Me.GroupBox1.Location = New System.Drawing.Point(11, 103)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(490, 72)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "出力ファイル"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.AddRange(New System.Windows.Forms.Control() {Me.AlignComboBox, Me.RadioButton2, Me.RadioButton1})
        Me.GroupBox2.Location = New System.Drawing.Point(11, 9)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(490, 85)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "線形選択"
        '
        'AlignComboBox
        '
        Me.AlignComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.AlignComboBox.Location = New System.Drawing.Point(115, 51)
        Me.AlignComboBox.Name = "AlignComboBox"
        Me.AlignComboBox.Size = New System.Drawing.Size(327, 20)
        Me.AlignComboBox.TabIndex = 2
        '
        'RadioButton2
        '
        Me.RadioButton2.Location = New System.Drawing.Point(20, 50)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(78, 22)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.Text = "個別選択"
        '
        'RadioButton1
        '
        Me.RadioButton1.Location = New System.Drawing.Point(20, 20)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(65, 16)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.Text = "全選択"
        '
        'Window
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(510, 216)
        Me.ControlBox = False
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox2, Me.CanButton, Me.DoButton, Me.FileName, Me.GroupBox1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(518, 243)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(518, 243)
        Me.Name = "Window"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "aaaa"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
