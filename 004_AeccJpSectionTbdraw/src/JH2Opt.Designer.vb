<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JH2Opt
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

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents CutLabel1 As System.Windows.Forms.Label
    Friend WithEvents CutCombo1 As System.Windows.Forms.ComboBox
    Friend WithEvents CutLabel2 As System.Windows.Forms.Label
    Friend WithEvents CutCombo2 As System.Windows.Forms.ComboBox
    Friend WithEvents CutLabel3 As System.Windows.Forms.Label
    Friend WithEvents CutCombo3 As System.Windows.Forms.ComboBox
    Friend WithEvents CutLabel4 As System.Windows.Forms.Label
    Friend WithEvents CutCombo4 As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents FillLabel1 As System.Windows.Forms.Label
    Friend WithEvents FillCombo1 As System.Windows.Forms.ComboBox
    Friend WithEvents FillLabel2 As System.Windows.Forms.Label
    Friend WithEvents FillCombo2 As System.Windows.Forms.ComboBox
    Friend WithEvents FillLabel3 As System.Windows.Forms.Label
    Friend WithEvents FillCombo3 As System.Windows.Forms.ComboBox
    Friend WithEvents FillLabel4 As System.Windows.Forms.Label
    Friend WithEvents FillCombo4 As System.Windows.Forms.ComboBox
    Friend WithEvents DoButton As System.Windows.Forms.Button
    Friend WithEvents CanButton As System.Windows.Forms.Button
    'Windows フォーム デザイナを使ってこの方法による変更を行ってください。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.CutLabel1 = New System.Windows.Forms.Label
        Me.CutCombo1 = New System.Windows.Forms.ComboBox
        Me.CutLabel2 = New System.Windows.Forms.Label
        Me.CutCombo2 = New System.Windows.Forms.ComboBox
        Me.CutLabel3 = New System.Windows.Forms.Label
        Me.CutCombo3 = New System.Windows.Forms.ComboBox
        Me.CutLabel4 = New System.Windows.Forms.Label
        Me.CutCombo4 = New System.Windows.Forms.ComboBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.FillLabel1 = New System.Windows.Forms.Label
        Me.FillCombo1 = New System.Windows.Forms.ComboBox
        Me.FillLabel2 = New System.Windows.Forms.Label
        Me.FillCombo2 = New System.Windows.Forms.ComboBox
        Me.FillLabel3 = New System.Windows.Forms.Label
        Me.FillCombo3 = New System.Windows.Forms.ComboBox
        Me.FillLabel4 = New System.Windows.Forms.Label
        Me.FillCombo4 = New System.Windows.Forms.ComboBox
        Me.DoButton = New System.Windows.Forms.Button
        Me.CanButton = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.CutLabel1, Me.CutCombo1, Me.CutLabel2, Me.CutCombo2, Me.CutLabel3, Me.CutCombo3, Me.CutLabel4, Me.CutCombo4})
        Me.GroupBox1.Location = New System.Drawing.Point(12, 8)
        Me.GroupBox1.Size = New System.Drawing.Size(316, 138)
        Me.GroupBox1.Text = "切土"
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabIndex = 0
        '
        'CutLabel1
        '
        Me.CutLabel1.Location = New System.Drawing.Point(10, 24)
        Me.CutLabel1.Size = New System.Drawing.Size(90, 16)
        Me.CutLabel1.Text = "切土面積1"
        Me.CutLabel1.Name = "CutLabel1"
        Me.CutLabel1.TabIndex = 1
        '
        'CutCombo1
        '
        Me.CutCombo1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CutCombo1.Location = New System.Drawing.Point(105, 20)
        Me.CutCombo1.Size = New System.Drawing.Size(200, 20)
        Me.CutCombo1.Name = "CutCombo1"
        Me.CutCombo1.TabIndex = 2
        '
        'CutLabel2
        '
        Me.CutLabel2.Location = New System.Drawing.Point(10, 52)
        Me.CutLabel2.Size = New System.Drawing.Size(90, 16)
        Me.CutLabel2.Text = "切土面積2"
        Me.CutLabel2.Name = "CutLabel2"
        Me.CutLabel2.TabIndex = 3
        '
        'CutCombo2
        '
        Me.CutCombo2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CutCombo2.Location = New System.Drawing.Point(105, 48)
        Me.CutCombo2.Size = New System.Drawing.Size(200, 20)
        Me.CutCombo2.Name = "CutCombo2"
        Me.CutCombo2.TabIndex = 4
        '
        'CutLabel3
        '
        Me.CutLabel3.Location = New System.Drawing.Point(10, 80)
        Me.CutLabel3.Size = New System.Drawing.Size(90, 16)
        Me.CutLabel3.Text = "切土面積3"
        Me.CutLabel3.Name = "CutLabel3"
        Me.CutLabel3.TabIndex = 5
        '
        'CutCombo3
        '
        Me.CutCombo3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CutCombo3.Location = New System.Drawing.Point(105, 76)
        Me.CutCombo3.Size = New System.Drawing.Size(200, 20)
        Me.CutCombo3.Name = "CutCombo3"
        Me.CutCombo3.TabIndex = 6
        '
        'CutLabel4
        '
        Me.CutLabel4.Location = New System.Drawing.Point(10, 108)
        Me.CutLabel4.Size = New System.Drawing.Size(90, 16)
        Me.CutLabel4.Text = "切土面積4"
        Me.CutLabel4.Name = "CutLabel4"
        Me.CutLabel4.TabIndex = 7
        '
        'CutCombo4
        '
        Me.CutCombo4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CutCombo4.Location = New System.Drawing.Point(105, 104)
        Me.CutCombo4.Size = New System.Drawing.Size(200, 20)
        Me.CutCombo4.Name = "CutCombo4"
        Me.CutCombo4.TabIndex = 8
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.AddRange(New System.Windows.Forms.Control() {Me.FillLabel1, Me.FillCombo1, Me.FillLabel2, Me.FillCombo2, Me.FillLabel3, Me.FillCombo3, Me.FillLabel4, Me.FillCombo4})
        Me.GroupBox2.Location = New System.Drawing.Point(12, 152)
        Me.GroupBox2.Size = New System.Drawing.Size(316, 138)
        Me.GroupBox2.Text = "盛土"
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabIndex = 9
        '
        'FillLabel1
        '
        Me.FillLabel1.Location = New System.Drawing.Point(10, 24)
        Me.FillLabel1.Size = New System.Drawing.Size(90, 16)
        Me.FillLabel1.Text = "盛土面積1"
        Me.FillLabel1.Name = "FillLabel1"
        Me.FillLabel1.TabIndex = 10
        '
        'FillCombo1
        '
        Me.FillCombo1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FillCombo1.Location = New System.Drawing.Point(105, 20)
        Me.FillCombo1.Size = New System.Drawing.Size(200, 20)
        Me.FillCombo1.Name = "FillCombo1"
        Me.FillCombo1.TabIndex = 11
        '
        'FillLabel2
        '
        Me.FillLabel2.Location = New System.Drawing.Point(10, 52)
        Me.FillLabel2.Size = New System.Drawing.Size(90, 16)
        Me.FillLabel2.Text = "盛土面積2"
        Me.FillLabel2.Name = "FillLabel2"
        Me.FillLabel2.TabIndex = 12
        '
        'FillCombo2
        '
        Me.FillCombo2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FillCombo2.Location = New System.Drawing.Point(105, 48)
        Me.FillCombo2.Size = New System.Drawing.Size(200, 20)
        Me.FillCombo2.Name = "FillCombo2"
        Me.FillCombo2.TabIndex = 13
        '
        'FillLabel3
        '
        Me.FillLabel3.Location = New System.Drawing.Point(10, 80)
        Me.FillLabel3.Size = New System.Drawing.Size(90, 16)
        Me.FillLabel3.Text = "盛土面積3"
        Me.FillLabel3.Name = "FillLabel3"
        Me.FillLabel3.TabIndex = 14
        '
        'FillCombo3
        '
        Me.FillCombo3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FillCombo3.Location = New System.Drawing.Point(105, 76)
        Me.FillCombo3.Size = New System.Drawing.Size(200, 20)
        Me.FillCombo3.Name = "FillCombo3"
        Me.FillCombo3.TabIndex = 15
        '
        'FillLabel4
        '
        Me.FillLabel4.Location = New System.Drawing.Point(10, 108)
        Me.FillLabel4.Size = New System.Drawing.Size(90, 16)
        Me.FillLabel4.Text = "盛土面積4"
        Me.FillLabel4.Name = "FillLabel4"
        Me.FillLabel4.TabIndex = 16
        '
        'FillCombo4
        '
        Me.FillCombo4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FillCombo4.Location = New System.Drawing.Point(105, 104)
        Me.FillCombo4.Size = New System.Drawing.Size(200, 20)
        Me.FillCombo4.Name = "FillCombo4"
        Me.FillCombo4.TabIndex = 17
        '
        'DoButton
        '
        Me.DoButton.Location = New System.Drawing.Point(182, 300)
        Me.DoButton.Size = New System.Drawing.Size(70, 24)
        Me.DoButton.Text = "作成"
        Me.DoButton.Name = "DoButton"
        Me.DoButton.TabIndex = 18
        '
        'CanButton
        '
        Me.CanButton.Location = New System.Drawing.Point(258, 300)
        Me.CanButton.Size = New System.Drawing.Size(70, 24)
        Me.CanButton.Text = "キャンセル"
        Me.CanButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CanButton.Name = "CanButton"
        Me.CanButton.TabIndex = 19
        '
        'JH2Opt
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(340, 332)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox1, Me.GroupBox2, Me.DoButton, Me.CanButton})
        Me.AcceptButton = Me.DoButton
        Me.CancelButton = Me.CanButton
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "JH2Opt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ＪＨタイプ２ 材料選択"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
