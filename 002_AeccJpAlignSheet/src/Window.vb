''' <summary>
''' Dialog that collects an output CSV path and either all alignments or one chosen from the combo.
''' The save button fills the path through a SaveFileDialog; the output button checks that a path
''' exists, stores sFileName and sAlignmentName, sets DialogResult OK and disposes, while cancel
''' disposes without setting a result. The radio buttons toggle the combo, and loading checks
''' RadioButton1 so the default is all alignments. IPSheet.Initialize reads the public fields after
''' the modal dialog returns.
''' </summary>
Public Class Window

    #Region "変数"

    ''' <summary>
    ''' Set by the save button, but the output button overwrites it from the text box, so a typed
    ''' path wins.
    ''' </summary>
    Public sFileName As String
    Public sAlignmentName As String

    #End Region

    #Region "イベントプロシージャ"
    '-------------------------------------------------------------------------------------
    ' キャンセルボタンがクリックされた時に実行されるイベントプロシージャです。
    '-------------------------------------------------------------------------------------
    Private Sub CanButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CanButton.Click

        Me.Dispose()

    End Sub
    '-------------------------------------------------------------------------------------
    ' 出力ボタンがクリックされた時に実行されるイベントプロシージャです。
    '-------------------------------------------------------------------------------------
    Private Sub DoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DoButton.Click

        If FileName.Text = "" Then
            MsgBox("CSVファイルを選択してください", MsgBoxStyle.Information, Me.Text)
            Exit Sub
        End If

        sFileName = FileName.Text
        If RadioButton1.Checked = True Then
            ' "" stands for all centerline alignments in IPSheet.WriteData.
            sAlignmentName = ""
        Else
            sAlignmentName = AlignComboBox.Text
        End If

        ' The result is set before Dispose so the modal caller sees OK; the cancel path leaves the
        ' default, which counts as cancel.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Dispose()
    End Sub
    '-------------------------------------------------------------------------------------
    ' 「ファイル保存」ボタンがクリックされた時に実行されるイベントプロシージャです。
    '-------------------------------------------------------------------------------------
    Private Sub SelectButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectButton.Click

        Dim fileDlg As FileDialog
        fileDlg = New SaveFileDialog()
        fileDlg.Filter = "CSV Files (*.csv)|*.csv|All Files (*.*)|*.*"
        fileDlg.DefaultExt = "csv"

        If fileDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            '選択したファイル名をテキストボックスに表示
            Dim aryFiles() As String = fileDlg.FileNames
            ' A SaveFileDialog returns a single name, so the first entry is the chosen path.
            sFileName = aryFiles(0)
            FileName.Text = sFileName
        End If

    End Sub

    Private Sub Window_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Makes all alignments the default mode and triggers the handler that disables the combo.
        RadioButton1.Checked = True

    End Sub

    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        AlignComboBox.Enabled = False
    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        AlignComboBox.Enabled = True
    End Sub

#End Region

End Class
