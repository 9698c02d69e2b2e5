' Stand-in for the host's Autodesk.AutoCAD.EditorInput (not the host's own code): the editor writes
' to the command line (standard output) and its prompts read the next typed lines.
Namespace Autodesk.AutoCAD.EditorInput
    Public Class Editor
        Friend Sub New()
        End Sub

        Public Sub WriteMessage(message As String, ParamArray parameter() As Object)
            Console.Write(If(parameter.Length = 0, message, String.Format(message, parameter)))
        End Sub
    End Class
End Namespace
