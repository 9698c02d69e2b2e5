''' <summary>
''' Shows a menu form through dispshow that lets the user choose a DM file path and a folder path,
''' and create or check a layer named in bxLayerName. The chosen paths are kept in public fields for
''' other code to read. Closing only hides the form, so those fields keep their values across later
''' dispshow calls. Each layer button works through a new CAc16Net object and shows any exception in
''' a message box instead of letting it propagate.
''' </summary>
Public Class frmMenu

    'コマンド処理関数から呼び出される表示関数
    Public Sub dispshow()
        Me.Show()
    End Sub

    '閉じるボタンがクリックされました…
    Private Sub btn閉じる_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn閉じる.Click
        '「閉じる」
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Stays Nothing until a file is chosen; cancelling the dialog leaves the earlier value in
    ''' place.
    ''' </summary>
    Public dmFileName As String
    '---------------------------------------------------------------------
    '  btn開く_Click
    '  btn開くボタンがクリックされました
    '---------------------------------------------------------------------
    Private Sub btn開く_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn開く.Click
        If OpenFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            dmFileName = OpenFileDialog1.FileName
            MsgBox(dmFileName, MsgBoxStyle.Information, "DM読み込み")
        End If

    End Sub

    ''' <summary>
    ''' Stays Nothing until a folder is chosen; cancelling keeps the earlier path.
    ''' </summary>
    Public dmFolderName As String
    '---------------------------------------------------------------------
    '  btnSelectFolder_Click
    '  フォルダ選択ボタン…フォルダがクリックされました
    '---------------------------------------------------------------------
    Private Sub btnSelectFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectFolder.Click
        If FolderBrowserDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            dmFolderName = FolderBrowserDialog1.SelectedPath
            MsgBox(dmFolderName, MsgBoxStyle.Information, "DM読み込み")
        End If
    End Sub

    Private Sub btn画層作成_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn画層作成.Click
        Try
            Dim tAc16Net As New CAc16Net
            With tAc16Net
                ' The text box contents are passed as typed, empty text included, and 1 is passed
                ' unchanged as the second argument.
                .NewLayer(bxLayerName.Text, 1)
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "btn画層作成_Click")
        End Try
    End Sub


    Private Sub btn確認_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn確認.Click
        Try
            Dim tAc16Net As New CAc16Net
            With tAc16Net
                ' The ExistLayer result is shown directly as the message text.
                MsgBox(.ExistLayer(bxLayerName.Text), MsgBoxStyle.Information, "DM読み込み")
            End With
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "btn確認_Click")
        End Try
    End Sub

End Class
