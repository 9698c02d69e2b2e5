' Stand-in for the host's Autodesk.AutoCAD.Geometry (not the host's own code). Points keep public
' fields so that the drawing file can hold them.
Namespace Autodesk.AutoCAD.Geometry
    Public Structure Point2d
        Public X As Double
        Public Y As Double

        Public Sub New(x As Double, y As Double)
            Me.X = x
            Me.Y = y
        End Sub
    End Structure

    Public Structure Point3d
        Public X As Double
        Public Y As Double
        Public Z As Double

        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub
    End Structure
End Namespace
