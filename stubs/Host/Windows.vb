' Stand-in for the host's Autodesk.AutoCAD.Windows (not the host's own code): context menu
' extensions, which the host's CONTEXTMENU command pops up on the command line.
Namespace Autodesk.AutoCAD.Windows
    Public Class MenuItem
        Public Property Text As String
        Public Property Enabled As Boolean = True
        Public Property Visible As Boolean = True
        Public ReadOnly Property MenuItems As New List(Of MenuItem)
        Public Event Click As EventHandler

        Public Sub New(text As String)
            Me.Text = text
        End Sub

        Friend Sub PerformClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class ContextMenuExtension
        Public ReadOnly Property MenuItems As New List(Of MenuItem)
        Public Event Popup As EventHandler

        Friend Sub OnPopup()
            RaiseEvent Popup(Me, EventArgs.Empty)
        End Sub
    End Class
End Namespace
