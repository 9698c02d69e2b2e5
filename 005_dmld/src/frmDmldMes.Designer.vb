<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmDmldMes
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
    'コード エディタを使って変更しないでください。
    Friend WithEvents txtMesLabel As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtMesLabel = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'txtMesLabel
        '
        Me.txtMesLabel.Location = New System.Drawing.Point(8, 8)
        Me.txtMesLabel.Name = "txtMesLabel"
        Me.txtMesLabel.Size = New System.Drawing.Size(200, 16)
        Me.txtMesLabel.TabIndex = 0
        '
        'frmDmldMes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(216, 32)
        Me.Controls.Add(Me.txtMesLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDmldMes"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DM読み込み"
        Me.ResumeLayout(False)

    End Sub

End Class
