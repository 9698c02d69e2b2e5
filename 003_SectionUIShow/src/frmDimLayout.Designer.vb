Partial Class frmDimLayout
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer
    Friend WithEvents spopt1 As System.Windows.Forms.RadioButton
    Friend WithEvents spopt5 As System.Windows.Forms.RadioButton
    Friend WithEvents spopt2 As System.Windows.Forms.RadioButton
    Friend WithEvents spopt3 As System.Windows.Forms.RadioButton
    Friend WithEvents spopt4 As System.Windows.Forms.RadioButton
    Friend WithEvents btdimset As System.Windows.Forms.Button
    Friend WithEvents btshowcode As System.Windows.Forms.Button
    Friend WithEvents btclose As System.Windows.Forms.Button
    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です。
    '修正には Windows フォーム デザイナを使用してください。
    'コード エディタを使って修正しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.spopt1 = New System.Windows.Forms.RadioButton
        Me.spopt5 = New System.Windows.Forms.RadioButton
        Me.spopt2 = New System.Windows.Forms.RadioButton
        Me.spopt3 = New System.Windows.Forms.RadioButton
        Me.spopt4 = New System.Windows.Forms.RadioButton
        Me.btdimset = New System.Windows.Forms.Button
        Me.btshowcode = New System.Windows.Forms.Button
        Me.btclose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'spopt1
        '
        Me.spopt1.Location = New System.Drawing.Point(11, 12)
        Me.spopt1.Name = "spopt1"
        Me.spopt1.Size = New System.Drawing.Size(58, 19)
        Me.spopt1.TabIndex = 2
        Me.spopt1.Text = "水平"
        '
        'spopt5
        '
        Me.spopt5.Location = New System.Drawing.Point(261, 12)
        Me.spopt5.Name = "spopt5"
        Me.spopt5.Size = New System.Drawing.Size(72, 19)
        Me.spopt5.TabIndex = 3
        Me.spopt5.Text = "法面勾配"
        '
        'spopt2
        '
        Me.spopt2.Location = New System.Drawing.Point(69, 12)
        Me.spopt2.Name = "spopt2"
        Me.spopt2.Size = New System.Drawing.Size(58, 19)
        Me.spopt2.TabIndex = 4
        Me.spopt2.Text = "平行"
        '
        'spopt3
        '
        Me.spopt3.Location = New System.Drawing.Point(127, 12)
        Me.spopt3.Name = "spopt3"
        Me.spopt3.Size = New System.Drawing.Size(58, 19)
        Me.spopt3.TabIndex = 5
        Me.spopt3.Text = "標高"
        '
        'spopt4
        '
        Me.spopt4.Location = New System.Drawing.Point(185, 12)
        Me.spopt4.Name = "spopt4"
        Me.spopt4.Size = New System.Drawing.Size(76, 19)
        Me.spopt4.TabIndex = 6
        Me.spopt4.Text = "道路勾配"
        '
        'btdimset
        '
        Me.btdimset.Location = New System.Drawing.Point(332, 11)
        Me.btdimset.Name = "btdimset"
        Me.btdimset.TabIndex = 7
        Me.btdimset.Text = "寸法配置"
        '
        'btshowcode
        '
        Me.btshowcode.Location = New System.Drawing.Point(413, 11)
        Me.btshowcode.Name = "btshowcode"
        Me.btshowcode.TabIndex = 8
        Me.btshowcode.Text = "コード表示"
        '
        'btclose
        '
        Me.btclose.Location = New System.Drawing.Point(494, 11)
        Me.btclose.Name = "btclose"
        Me.btclose.TabIndex = 9
        Me.btclose.Text = "閉じる"
        '
        'frmDimLayout
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(574, 48)
        Me.ControlBox = False
        Me.Controls.Add(Me.btclose)
        Me.Controls.Add(Me.btshowcode)
        Me.Controls.Add(Me.btdimset)
        Me.Controls.Add(Me.spopt4)
        Me.Controls.Add(Me.spopt3)
        Me.Controls.Add(Me.spopt2)
        Me.Controls.Add(Me.spopt5)
        Me.Controls.Add(Me.spopt1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDimLayout"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = gProjectName
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub

End Class
