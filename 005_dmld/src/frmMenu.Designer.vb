<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMenu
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

    Friend WithEvents btn閉じる As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btn開く As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents btnSelectFolder As System.Windows.Forms.Button
    Friend WithEvents btn画層作成 As System.Windows.Forms.Button
    Friend WithEvents bxLayerName As System.Windows.Forms.TextBox
    Friend WithEvents btn確認 As System.Windows.Forms.Button


    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btn閉じる = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.btn開く = New System.Windows.Forms.Button
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.btnSelectFolder = New System.Windows.Forms.Button
        Me.btn画層作成 = New System.Windows.Forms.Button
        Me.bxLayerName = New System.Windows.Forms.TextBox
        Me.btn確認 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'btn閉じる
        '
        Me.btn閉じる.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn閉じる.Location = New System.Drawing.Point(307, 152)
        Me.btn閉じる.Name = "btn閉じる"
        Me.btn閉じる.Size = New System.Drawing.Size(112, 24)
        Me.btn閉じる.TabIndex = 0
        Me.btn閉じる.Text = "閉じる"
        '
        'btn開く
        '
        Me.btn開く.Location = New System.Drawing.Point(25, 9)
        Me.btn開く.Name = "btn開く"
        Me.btn開く.Size = New System.Drawing.Size(120, 24)
        Me.btn開く.TabIndex = 1
        Me.btn開く.Text = "ファイル選択..."
        '
        'btnSelectFolder
        '
        Me.btnSelectFolder.Location = New System.Drawing.Point(25, 41)
        Me.btnSelectFolder.Name = "btnSelectFolder"
        Me.btnSelectFolder.Size = New System.Drawing.Size(120, 24)
        Me.btnSelectFolder.TabIndex = 2
        Me.btnSelectFolder.Text = "フォルダ選択..."
        '
        'btn画層作成
        '
        Me.btn画層作成.Location = New System.Drawing.Point(26, 82)
        Me.btn画層作成.Name = "btn画層作成"
        Me.btn画層作成.Size = New System.Drawing.Size(119, 24)
        Me.btn画層作成.TabIndex = 3
        Me.btn画層作成.Text = "新規画層作成"
        '
        'bxLayerName
        '
        Me.bxLayerName.Location = New System.Drawing.Point(152, 99)
        Me.bxLayerName.Name = "bxLayerName"
        Me.bxLayerName.Size = New System.Drawing.Size(263, 19)
        Me.bxLayerName.TabIndex = 4
        Me.bxLayerName.Text = ""
        '
        'btn確認
        '
        Me.btn確認.Location = New System.Drawing.Point(26, 115)
        Me.btn確認.Name = "btn確認"
        Me.btn確認.Size = New System.Drawing.Size(119, 22)
        Me.btn確認.TabIndex = 5
        Me.btn確認.Text = "画層確認"
        '
        'frmMenu
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(435, 198)
        Me.Controls.Add(Me.btn確認)
        Me.Controls.Add(Me.bxLayerName)
        Me.Controls.Add(Me.btn画層作成)
        Me.Controls.Add(Me.btnSelectFolder)
        Me.Controls.Add(Me.btn開く)
        Me.Controls.Add(Me.btn閉じる)
        Me.KeyPreview = True
        Me.Name = "frmMenu"
        Me.Text = "frmMenu"
        Me.ResumeLayout(False)

    End Sub
End Class
