<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainWin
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

    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents FileTextBox As System.Windows.Forms.TextBox
    Friend WithEvents SelectButton As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroundUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PlanUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents HeightUpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Area1UpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Area2UpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Volume1UpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Volume2UpDown As System.Windows.Forms.NumericUpDown
    Friend WithEvents DoButton As System.Windows.Forms.Button
    Friend WithEvents CanButton As System.Windows.Forms.Button
    'Windows フォーム デザイナを使ってこの方法による変更を行ってください。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.FileTextBox = New System.Windows.Forms.TextBox
        Me.SelectButton = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton3 = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroundUpDown = New System.Windows.Forms.NumericUpDown
        Me.Label2 = New System.Windows.Forms.Label
        Me.PlanUpDown = New System.Windows.Forms.NumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.HeightUpDown = New System.Windows.Forms.NumericUpDown
        Me.Label4 = New System.Windows.Forms.Label
        Me.Area1UpDown = New System.Windows.Forms.NumericUpDown
        Me.Label5 = New System.Windows.Forms.Label
        Me.Area2UpDown = New System.Windows.Forms.NumericUpDown
        Me.Label6 = New System.Windows.Forms.Label
        Me.Volume1UpDown = New System.Windows.Forms.NumericUpDown
        Me.Label7 = New System.Windows.Forms.Label
        Me.Volume2UpDown = New System.Windows.Forms.NumericUpDown
        Me.DoButton = New System.Windows.Forms.Button
        Me.CanButton = New System.Windows.Forms.Button
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.GroundUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PlanUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HeightUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Area1UpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Area2UpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Volume1UpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Volume2UpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.AddRange(New System.Windows.Forms.Control() {Me.FileTextBox, Me.SelectButton})
        Me.GroupBox3.Location = New System.Drawing.Point(12, 8)
        Me.GroupBox3.Size = New System.Drawing.Size(396, 52)
        Me.GroupBox3.Text = "数量レポート(XML)"
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabIndex = 0
        '
        'FileTextBox
        '
        Me.FileTextBox.Location = New System.Drawing.Point(10, 20)
        Me.FileTextBox.Size = New System.Drawing.Size(330, 19)
        Me.FileTextBox.Name = "FileTextBox"
        Me.FileTextBox.TabIndex = 1
        '
        'SelectButton
        '
        Me.SelectButton.Location = New System.Drawing.Point(346, 18)
        Me.SelectButton.Size = New System.Drawing.Size(40, 23)
        Me.SelectButton.Text = "参照"
        Me.SelectButton.Name = "SelectButton"
        Me.SelectButton.TabIndex = 2
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.RadioButton1, Me.RadioButton2, Me.RadioButton3})
        Me.GroupBox1.Location = New System.Drawing.Point(12, 66)
        Me.GroupBox1.Size = New System.Drawing.Size(396, 48)
        Me.GroupBox1.Text = "数量表タイプ"
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabIndex = 3
        '
        'RadioButton1
        '
        Me.RadioButton1.Location = New System.Drawing.Point(10, 20)
        Me.RadioButton1.Size = New System.Drawing.Size(110, 18)
        Me.RadioButton1.Text = "ＪＨタイプ１"
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.TabIndex = 4
        '
        'RadioButton2
        '
        Me.RadioButton2.Location = New System.Drawing.Point(140, 20)
        Me.RadioButton2.Size = New System.Drawing.Size(110, 18)
        Me.RadioButton2.Text = "ＪＨタイプ２"
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.TabIndex = 5
        '
        'RadioButton3
        '
        Me.RadioButton3.Location = New System.Drawing.Point(270, 20)
        Me.RadioButton3.Size = New System.Drawing.Size(110, 18)
        Me.RadioButton3.Text = "国土交通省"
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.TabIndex = 6
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label1, Me.GroundUpDown, Me.Label2, Me.PlanUpDown, Me.Label3, Me.HeightUpDown, Me.Label4, Me.Area1UpDown, Me.Label5, Me.Area2UpDown, Me.Label6, Me.Volume1UpDown, Me.Label7, Me.Volume2UpDown})
        Me.GroupBox2.Location = New System.Drawing.Point(12, 120)
        Me.GroupBox2.Size = New System.Drawing.Size(396, 134)
        Me.GroupBox2.Text = "小数点以下桁数"
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(10, 22)
        Me.Label1.Size = New System.Drawing.Size(90, 16)
        Me.Label1.Text = "地盤高"
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 8
        '
        'GroundUpDown
        '
        Me.GroundUpDown.Location = New System.Drawing.Point(105, 20)
        Me.GroundUpDown.Size = New System.Drawing.Size(60, 19)
        Me.GroundUpDown.Maximum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.GroundUpDown.Value = New Decimal(New Integer() {3, 0, 0, 0})
        Me.GroundUpDown.Name = "GroundUpDown"
        Me.GroundUpDown.TabIndex = 9
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(10, 50)
        Me.Label2.Size = New System.Drawing.Size(90, 16)
        Me.Label2.Text = "計画高"
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 10
        '
        'PlanUpDown
        '
        Me.PlanUpDown.Location = New System.Drawing.Point(105, 48)
        Me.PlanUpDown.Size = New System.Drawing.Size(60, 19)
        Me.PlanUpDown.Maximum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.PlanUpDown.Value = New Decimal(New Integer() {3, 0, 0, 0})
        Me.PlanUpDown.Name = "PlanUpDown"
        Me.PlanUpDown.TabIndex = 11
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(10, 78)
        Me.Label3.Size = New System.Drawing.Size(90, 16)
        Me.Label3.Text = "切盛高"
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 12
        '
        'HeightUpDown
        '
        Me.HeightUpDown.Location = New System.Drawing.Point(105, 76)
        Me.HeightUpDown.Size = New System.Drawing.Size(60, 19)
        Me.HeightUpDown.Maximum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.HeightUpDown.Value = New Decimal(New Integer() {3, 0, 0, 0})
        Me.HeightUpDown.Name = "HeightUpDown"
        Me.HeightUpDown.TabIndex = 13
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(205, 22)
        Me.Label4.Size = New System.Drawing.Size(90, 16)
        Me.Label4.Text = "切土面積"
        Me.Label4.Name = "Label4"
        Me.Label4.TabIndex = 14
        '
        'Area1UpDown
        '
        Me.Area1UpDown.Location = New System.Drawing.Point(300, 20)
        Me.Area1UpDown.Size = New System.Drawing.Size(60, 19)
        Me.Area1UpDown.Maximum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.Area1UpDown.Value = New Decimal(New Integer() {3, 0, 0, 0})
        Me.Area1UpDown.Name = "Area1UpDown"
        Me.Area1UpDown.TabIndex = 15
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(205, 50)
        Me.Label5.Size = New System.Drawing.Size(90, 16)
        Me.Label5.Text = "盛土面積"
        Me.Label5.Name = "Label5"
        Me.Label5.TabIndex = 16
        '
        'Area2UpDown
        '
        Me.Area2UpDown.Location = New System.Drawing.Point(300, 48)
        Me.Area2UpDown.Size = New System.Drawing.Size(60, 19)
        Me.Area2UpDown.Maximum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.Area2UpDown.Value = New Decimal(New Integer() {3, 0, 0, 0})
        Me.Area2UpDown.Name = "Area2UpDown"
        Me.Area2UpDown.TabIndex = 17
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(205, 78)
        Me.Label6.Size = New System.Drawing.Size(90, 16)
        Me.Label6.Text = "切土量"
        Me.Label6.Name = "Label6"
        Me.Label6.TabIndex = 18
        '
        'Volume1UpDown
        '
        Me.Volume1UpDown.Location = New System.Drawing.Point(300, 76)
        Me.Volume1UpDown.Size = New System.Drawing.Size(60, 19)
        Me.Volume1UpDown.Maximum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.Volume1UpDown.Value = New Decimal(New Integer() {3, 0, 0, 0})
        Me.Volume1UpDown.Name = "Volume1UpDown"
        Me.Volume1UpDown.TabIndex = 19
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(205, 106)
        Me.Label7.Size = New System.Drawing.Size(90, 16)
        Me.Label7.Text = "盛土量"
        Me.Label7.Name = "Label7"
        Me.Label7.TabIndex = 20
        '
        'Volume2UpDown
        '
        Me.Volume2UpDown.Location = New System.Drawing.Point(300, 104)
        Me.Volume2UpDown.Size = New System.Drawing.Size(60, 19)
        Me.Volume2UpDown.Maximum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.Volume2UpDown.Value = New Decimal(New Integer() {3, 0, 0, 0})
        Me.Volume2UpDown.Name = "Volume2UpDown"
        Me.Volume2UpDown.TabIndex = 21
        '
        'DoButton
        '
        Me.DoButton.Location = New System.Drawing.Point(262, 262)
        Me.DoButton.Size = New System.Drawing.Size(70, 24)
        Me.DoButton.Text = "作成"
        Me.DoButton.Name = "DoButton"
        Me.DoButton.TabIndex = 22
        '
        'CanButton
        '
        Me.CanButton.Location = New System.Drawing.Point(338, 262)
        Me.CanButton.Size = New System.Drawing.Size(70, 24)
        Me.CanButton.Text = "キャンセル"
        Me.CanButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CanButton.Name = "CanButton"
        Me.CanButton.TabIndex = 23
        '
        'MainWin
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(420, 296)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox3, Me.GroupBox1, Me.GroupBox2, Me.DoButton, Me.CanButton})
        Me.AcceptButton = Me.DoButton
        Me.CancelButton = Me.CanButton
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MainWin"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "横断図数量表作成"
        CType(Me.GroundUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PlanUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HeightUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Area1UpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Area2UpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Volume1UpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Volume2UpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
