''' <summary>
''' 横断図数量表作成: the quantity report (XML), the table type and the decimals of each value.
''' The caller reads filename, type (0 = JH type 1, 1 = JH type 2, 2 = MLIT) and doptlist after
''' the dialog closes with OK.
''' </summary>
Public Class MainWin

    Public filename As String
    Public type As Integer
    ''' <summary>Decimals of ground, plan, (unused), cut/fill height, area 1, area 2, volume 1, volume 2.</summary>
    Public doptlist As New ArrayList

    Private Sub DoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DoButton.Click
        ' The OK result is held back until the report exists.
        If Not System.IO.File.Exists(FileTextBox.Text) Then
            MsgBox("数量レポート(XML)を選択してください", MsgBoxStyle.Information, Me.Text)
            Exit Sub
        End If
        filename = FileTextBox.Text
        If RadioButton1.Checked Then
            type = 0
        ElseIf RadioButton2.Checked Then
            type = 1
        Else
            type = 2
        End If
        doptlist.Clear()
        doptlist.AddRange(New Integer() {GroundUpDown.Value, PlanUpDown.Value, 3, HeightUpDown.Value, _
                                         Area1UpDown.Value, Area2UpDown.Value, Volume1UpDown.Value, Volume2UpDown.Value})
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub SelectButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectButton.Click
        Dim fileDlg As New System.Windows.Forms.OpenFileDialog()
        fileDlg.Filter = "XML Files (*.xml)|*.xml|All Files (*.*)|*.*"
        If fileDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            FileTextBox.Text = fileDlg.FileName
        End If
    End Sub

End Class
