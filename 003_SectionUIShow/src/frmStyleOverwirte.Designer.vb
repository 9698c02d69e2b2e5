Partial Class frmStyleOverwirte
    Inherits System.Windows.Forms.Form

    'Form は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Rewrite As System.Windows.Forms.Button
    Friend WithEvents kaijyo As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Rewrite = New System.Windows.Forms.Button
        Me.kaijyo = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'ComboBox1
        '
        Me.ComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox1.Location = New System.Drawing.Point(17, 26)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(184, 20)
        Me.ComboBox1.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "コリドー名称："
        '
        'Rewrite
        '
        Me.Rewrite.Location = New System.Drawing.Point(16, 56)
        Me.Rewrite.Name = "Rewrite"
        Me.Rewrite.Size = New System.Drawing.Size(56, 23)
        Me.Rewrite.TabIndex = 2
        Me.Rewrite.Text = "作成"
        '
        'kaijyo
        '
        Me.kaijyo.Location = New System.Drawing.Point(80, 56)
        Me.kaijyo.Name = "kaijyo"
        Me.kaijyo.Size = New System.Drawing.Size(56, 23)
        Me.kaijyo.TabIndex = 3
        Me.kaijyo.Text = "削除"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(144, 56)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(56, 23)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "閉じる"
        '
        'frmStyleOverwirte
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(216, 93)
        Me.ControlBox = False
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.kaijyo)
        Me.Controls.Add(Me.Rewrite)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ComboBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmStyleOverwirte"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "道路横断寸法作成"
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

End Class
