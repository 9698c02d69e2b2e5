<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MlitOpt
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
    Friend WithEvents CutAreaLabel As System.Windows.Forms.Label
    Friend WithEvents CutAreaCombo As System.Windows.Forms.ComboBox
    Friend WithEvents CutVolumeLabel As System.Windows.Forms.Label
    Friend WithEvents CutVolumeCombo As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents FillAreaLabel As System.Windows.Forms.Label
    Friend WithEvents FillAreaCombo As System.Windows.Forms.ComboBox
    Friend WithEvents FillVolumeLabel As System.Windows.Forms.Label
    Friend WithEvents FillVolumeCombo As System.Windows.Forms.ComboBox
    Friend WithEvents DoButton As System.Windows.Forms.Button
    Friend WithEvents CanButton As System.Windows.Forms.Button
    'Windows フォーム デザイナを使ってこの方法による変更を行ってください。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.CutAreaLabel = New System.Windows.Forms.Label
        Me.CutAreaCombo = New System.Windows.Forms.ComboBox
        Me.CutVolumeLabel = New System.Windows.Forms.Label
        Me.CutVolumeCombo = New System.Windows.Forms.ComboBox
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.FillAreaLabel = New System.Windows.Forms.Label
        Me.FillAreaCombo = New System.Windows.Forms.ComboBox
        Me.FillVolumeLabel = New System.Windows.Forms.Label
        Me.FillVolumeCombo = New System.Windows.Forms.ComboBox
        Me.DoButton = New System.Windows.Forms.Button
        Me.CanButton = New System.Windows.Forms.Button
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.CutAreaLabel, Me.CutAreaCombo, Me.CutVolumeLabel, Me.CutVolumeCombo})
        Me.GroupBox1.Location = New System.Drawing.Point(12, 8)
        Me.GroupBox1.Size = New System.Drawing.Size(316, 82)
        Me.GroupBox1.Text = "切土"
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabIndex = 0
        '
        'CutAreaLabel
        '
        Me.CutAreaLabel.Location = New System.Drawing.Point(10, 24)
        Me.CutAreaLabel.Size = New System.Drawing.Size(90, 16)
        Me.CutAreaLabel.Text = "切土面積"
        Me.CutAreaLabel.Name = "CutAreaLabel"
        Me.CutAreaLabel.TabIndex = 1
        '
        'CutAreaCombo
        '
        Me.CutAreaCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CutAreaCombo.Location = New System.Drawing.Point(105, 20)
        Me.CutAreaCombo.Size = New System.Drawing.Size(200, 20)
        Me.CutAreaCombo.Name = "CutAreaCombo"
        Me.CutAreaCombo.TabIndex = 2
        '
        'CutVolumeLabel
        '
        Me.CutVolumeLabel.Location = New System.Drawing.Point(10, 52)
        Me.CutVolumeLabel.Size = New System.Drawing.Size(90, 16)
        Me.CutVolumeLabel.Text = "切土量"
        Me.CutVolumeLabel.Name = "CutVolumeLabel"
        Me.CutVolumeLabel.TabIndex = 3
        '
        'CutVolumeCombo
        '
        Me.CutVolumeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CutVolumeCombo.Location = New System.Drawing.Point(105, 48)
        Me.CutVolumeCombo.Size = New System.Drawing.Size(200, 20)
        Me.CutVolumeCombo.Name = "CutVolumeCombo"
        Me.CutVolumeCombo.TabIndex = 4
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.AddRange(New System.Windows.Forms.Control() {Me.FillAreaLabel, Me.FillAreaCombo, Me.FillVolumeLabel, Me.FillVolumeCombo})
        Me.GroupBox2.Location = New System.Drawing.Point(12, 96)
        Me.GroupBox2.Size = New System.Drawing.Size(316, 82)
        Me.GroupBox2.Text = "盛土"
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabIndex = 5
        '
        'FillAreaLabel
        '
        Me.FillAreaLabel.Location = New System.Drawing.Point(10, 24)
        Me.FillAreaLabel.Size = New System.Drawing.Size(90, 16)
        Me.FillAreaLabel.Text = "盛土面積"
        Me.FillAreaLabel.Name = "FillAreaLabel"
        Me.FillAreaLabel.TabIndex = 6
        '
        'FillAreaCombo
        '
        Me.FillAreaCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FillAreaCombo.Location = New System.Drawing.Point(105, 20)
        Me.FillAreaCombo.Size = New System.Drawing.Size(200, 20)
        Me.FillAreaCombo.Name = "FillAreaCombo"
        Me.FillAreaCombo.TabIndex = 7
        '
        'FillVolumeLabel
        '
        Me.FillVolumeLabel.Location = New System.Drawing.Point(10, 52)
        Me.FillVolumeLabel.Size = New System.Drawing.Size(90, 16)
        Me.FillVolumeLabel.Text = "盛土量"
        Me.FillVolumeLabel.Name = "FillVolumeLabel"
        Me.FillVolumeLabel.TabIndex = 8
        '
        'FillVolumeCombo
        '
        Me.FillVolumeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.FillVolumeCombo.Location = New System.Drawing.Point(105, 48)
        Me.FillVolumeCombo.Size = New System.Drawing.Size(200, 20)
        Me.FillVolumeCombo.Name = "FillVolumeCombo"
        Me.FillVolumeCombo.TabIndex = 9
        '
        'DoButton
        '
        Me.DoButton.Location = New System.Drawing.Point(182, 188)
        Me.DoButton.Size = New System.Drawing.Size(70, 24)
        Me.DoButton.Text = "作成"
        Me.DoButton.Name = "DoButton"
        Me.DoButton.TabIndex = 10
        '
        'CanButton
        '
        Me.CanButton.Location = New System.Drawing.Point(258, 188)
        Me.CanButton.Size = New System.Drawing.Size(70, 24)
        Me.CanButton.Text = "キャンセル"
        Me.CanButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CanButton.Name = "CanButton"
        Me.CanButton.TabIndex = 11
        '
        'MlitOpt
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(340, 220)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox1, Me.GroupBox2, Me.DoButton, Me.CanButton})
        Me.AcceptButton = Me.DoButton
        Me.CancelButton = Me.CanButton
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MlitOpt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "国土交通省 材料選択"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
