' Stand-in for the host's Autodesk.AutoCAD.Colors (not the host's own code).
Namespace Autodesk.AutoCAD.Colors
    Public Class Color
    End Class
End Namespace
