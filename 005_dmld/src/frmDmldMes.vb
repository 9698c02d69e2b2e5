''' <summary>
''' Form the folder-load test finds open while drawing, reading its txtMesLabel.
''' </summary>
Public Class frmDmldMes

End Class
