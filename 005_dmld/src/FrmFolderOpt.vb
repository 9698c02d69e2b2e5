''' <summary>
''' Dialog form whose only coded action is closing itself when Button1 is clicked.
''' </summary>
Public Class frmFolderOpt

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
