' Stand-in for the host's COM API, Autodesk.AutoCAD.Interop and .Common (not the host's own code).
' The COM objects are a second view of the one drawing: documents wrap the host's Document, and
' drawing objects are the DatabaseServices objects through the interfaces below.
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop.Common
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

Namespace Autodesk.AutoCAD.Interop
    Public Class AcadApplication
        Public Sub New()
        End Sub

        Public ReadOnly Property ActiveDocument As AcadDocument
            Get
                Return New AcadDocument()
            End Get
        End Property

        ''' <summary>The stand-in's window is always shown; setting this changes nothing.</summary>
        Public Property Visible As Boolean = True

        ''' <summary>The stand-in draws no view, so there is nothing to zoom or redraw.</summary>
        Public Sub ZoomExtents()
        End Sub

        Public Sub Update()
        End Sub

        ''' <summary>
        ''' Makes the object whose class carries the ProgId; an unknown ProgId raises a
        ''' COMException as the host does.
        ''' </summary>
        Public Function GetInterfaceObject(progId As String) As Object
            For Each t In GetType(AcadApplication).Assembly.GetTypes()
                Dim attr = DirectCast(Attribute.GetCustomAttribute(t, GetType(ProgIdAttribute)), ProgIdAttribute)
                If attr IsNot Nothing AndAlso String.Equals(attr.Value, progId, StringComparison.OrdinalIgnoreCase) Then
                    Return Activator.CreateInstance(t, True)
                End If
            Next
            Throw New COMException("Problem in loading application", &H800401F3)
        End Function
    End Class

    ''' <summary>The COM view of the active document.</summary>
    Public Class AcadDocument
        Friend Sub New()
        End Sub

        Public ReadOnly Property Utility As AcadUtility
            Get
                Return New AcadUtilityClass()
            End Get
        End Property

        Public ReadOnly Property ModelSpace As AcadModelSpace
            Get
                Return New AcadModelSpaceClass()
            End Get
        End Property

        ''' <summary>A system variable of the drawing; an unknown name raises as the host does.</summary>
        Public Function GetVariable(name As String) As Object
            Select Case name.ToUpperInvariant()
                Case "TEXTSIZE" : Return HostApplicationServices.WorkingDatabase.Textsize
            End Select
            Throw New COMException("Error getting system variable", &H80020009)
        End Function
    End Class

    Public Class AcadUtility
        Friend Sub New()
        End Sub

        Public Function AngleToString(angle As Double, unit As Common.AcAngleUnits, precision As Integer) As String
            Return Runtime.Converter.AngleToString(angle, CType(unit, Runtime.AngularUnitFormat), precision)
        End Function

        ''' <summary>A point typed on the command line, as x, y, z; a cancel raises as the host does.</summary>
        Public Function GetPoint(Optional point As Object = Nothing, Optional prompt As Object = Nothing) As Object
            Dim p = AcadHost.CommandLine.ReadPoint(If(prompt, "").ToString())
            If p Is Nothing Then Throw New COMException("User input is a keyword", &H80020009)
            Return ComPoint.ToArray(p.Value)
        End Function
    End Class

    Public Class AcadUtilityClass
        Inherits AcadUtility
    End Class
End Namespace

Namespace Autodesk.AutoCAD.Interop.Common
    Public Enum AcAngleUnits
        acDegrees = 0
        acDegreeMinuteSeconds = 1
        acGrads = 2
        acRadians = 3
    End Enum

    Public Enum AcColor
        acByBlock = 0
        acRed = 1
        acYellow = 2
        acGreen = 3
        acCyan = 4
        acBlue = 5
        acMagenta = 6
        acWhite = 7
        acByLayer = 256
    End Enum

    Public Enum AcAlignment
        acAlignmentLeft = 0
        acAlignmentCenter = 1
        acAlignmentRight = 2
        acAlignmentAligned = 3
        acAlignmentMiddle = 4
        acAlignmentFit = 5
        acAlignmentTopLeft = 6
        acAlignmentTopCenter = 7
        acAlignmentTopRight = 8
        acAlignmentMiddleLeft = 9
        acAlignmentMiddleCenter = 10
        acAlignmentMiddleRight = 11
        acAlignmentBottomLeft = 12
        acAlignmentBottomCenter = 13
        acAlignmentBottomRight = 14
    End Enum

    ''' <summary>A colour value; only its index is kept.</summary>
    Public Class AcadAcCmColor
        Public Property ColorIndex As AcColor = AcColor.acByLayer
    End Class

    ''' <summary>The COM view of an entity (DatabaseServices.Entity implements it).</summary>
    Public Interface AcadEntity
        Property Layer As String
        Property TrueColor As AcadAcCmColor
    End Interface

    Public Interface AcadLine
        Inherits AcadEntity
    End Interface

    Public Interface AcadCircle
        Inherits AcadEntity
    End Interface

    Public Interface AcadPoint
        Inherits AcadEntity
    End Interface

    Public Interface AcadBlockReference
        Inherits AcadEntity
    End Interface

    Public Interface AcadText
        Inherits AcadEntity
        Property Alignment As AcAlignment
        Property TextAlignmentPoint As Object
        Property StyleName As String
        Sub Rotate(basePoint As Object, rotationAngle As Double)
    End Interface

    ''' <summary>The COM view of model space: what its Add methods make goes into *Model_Space.</summary>
    Public Class AcadModelSpace
        Friend Sub New()
        End Sub

        Private Shared Function Append(Of T As Entity)(entity As T) As T
            Dim db = HostApplicationServices.WorkingDatabase
            Dim table = DirectCast(db.Find(db.BlockTableId.Number), BlockTable)
            DirectCast(db.Find(table(BlockTableRecord.ModelSpace).Number), BlockTableRecord).AppendEntity(entity)
            Return entity
        End Function

        Public Function AddLine(startPoint As Object, endPoint As Object) As AcadLine
            Return Append(New Line(ComPoint.ToPoint3d(startPoint), ComPoint.ToPoint3d(endPoint)))
        End Function

        Public Function AddCircle(center As Object, radius As Double) As AcadCircle
            Return Append(New Circle With {.Center = ComPoint.ToPoint3d(center), .Radius = radius})
        End Function

        Public Function AddPoint(point As Object) As AcadPoint
            Return Append(New DBPoint With {.Position = ComPoint.ToPoint3d(point)})
        End Function

        Public Function AddText(textString As String, insertionPoint As Object, height As Double) As AcadText
            Return Append(New DBText With {.TextString = textString, .Position = ComPoint.ToPoint3d(insertionPoint), .Height = height})
        End Function

        ''' <summary>Inserts a block of the drawing; a name the drawing lacks raises as the host does.</summary>
        Public Function InsertBlock(insertionPoint As Object, name As String, xScale As Double, yScale As Double,
                                    zScale As Double, rotation As Double, Optional password As Object = Nothing) As AcadBlockReference
            Dim db = HostApplicationServices.WorkingDatabase
            If Not DirectCast(db.Find(db.BlockTableId.Number), BlockTable).Has(name) Then
                Throw New COMException("Filer error", &H80020009)
            End If
            Return Append(New BlockReference With {.Name = name, .Position = ComPoint.ToPoint3d(insertionPoint),
                                                   .ScaleFactors = New Scale3d(xScale, yScale, zScale), .Rotation = rotation})
        End Function
    End Class

    Public Class AcadModelSpaceClass
        Inherits AcadModelSpace
    End Class

    ''' <summary>COM points are arrays of three doubles.</summary>
    Friend Module ComPoint
        Function ToPoint3d(value As Object) As Point3d
            Dim a = DirectCast(value, Double())
            Return New Point3d(a(0), a(1), If(a.Length > 2, a(2), 0.0))
        End Function

        Function ToArray(p As Point3d) As Double()
            Return {p.X, p.Y, p.Z}
        End Function

        Function RotateAbout(p As Point3d, center As Point3d, angle As Double) As Point3d
            Dim dx = p.X - center.X, dy = p.Y - center.Y
            Return New Point3d(center.X + dx * Math.Cos(angle) - dy * Math.Sin(angle),
                               center.Y + dx * Math.Sin(angle) + dy * Math.Cos(angle), p.Z)
        End Function
    End Module
End Namespace
