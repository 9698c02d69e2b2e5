' Stand-in for the host's Autodesk.AutoCAD.Colors (not the host's own code).
Namespace Autodesk.AutoCAD.Colors
    Public Enum ColorMethod
        ByAci = 195
    End Enum

    ''' <summary>A colour by its Color Index, written in the drawing as its index.</summary>
    Public Class Color
        <Xml.Serialization.XmlAttribute("index")>
        Public Property ColorIndex As Short

        Public Shared Function FromColorIndex(method As ColorMethod, colorIndex As Short) As Color
            Return New Color With {.ColorIndex = colorIndex}
        End Function
    End Class
End Namespace
