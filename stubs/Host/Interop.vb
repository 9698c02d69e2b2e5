' Stand-in for the host's COM API, Autodesk.AutoCAD.Interop and .Common (not the host's own code).
' The COM objects are a second view of the one drawing: documents wrap the host's Document, and
' drawing objects are the DatabaseServices objects through the interfaces below.
Imports System.Runtime.InteropServices
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

Namespace Autodesk.AutoCAD.Interop
    Public Class AcadApplication
        Friend Sub New()
        End Sub

        Public ReadOnly Property ActiveDocument As AcadDocument
            Get
                Return New AcadDocument()
            End Get
        End Property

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
                Return New AcadUtility()
            End Get
        End Property

        Public ReadOnly Property ModelSpace As Common.AcadModelSpace
            Get
                Return New Common.AcadModelSpace()
            End Get
        End Property
    End Class

    Public Class AcadUtility
        Friend Sub New()
        End Sub

        Public Function AngleToString(angle As Double, unit As Common.AcAngleUnits, precision As Integer) As String
            Return Runtime.Converter.AngleToString(angle, CType(unit, Runtime.AngularUnitFormat), precision)
        End Function
    End Class
End Namespace

Namespace Autodesk.AutoCAD.Interop.Common
    Public Enum AcAngleUnits
        acDegrees = 0
        acDegreeMinuteSeconds = 1
        acGrads = 2
        acRadians = 3
    End Enum

    Public Enum AcAttachmentPoint
        acAttachmentPointTopLeft = 1
        acAttachmentPointMiddleCenter = 5
    End Enum

    ''' <summary>The model space of the active drawing: what is added goes to its *Model_Space.</summary>
    Public Class AcadModelSpace
        Friend Sub New()
        End Sub

        Private Shared Function Append(Of T As DatabaseServices.Entity)(entity As T) As T
            Dim db = DatabaseServices.HostApplicationServices.WorkingDatabase
            Dim blocks = DirectCast(db.Find(db.BlockTableId.Number), DatabaseServices.BlockTable)
            DirectCast(db.Find(blocks(DatabaseServices.BlockTableRecord.ModelSpace).Number), DatabaseServices.BlockTableRecord).AppendEntity(entity)
            Return entity
        End Function

        ''' <summary>A COM point (an array of x, y, z) as a Point3d, and back.</summary>
        Friend Shared Function ToPoint(point As Object) As Geometry.Point3d
            Return New Geometry.Point3d(CDbl(point(0)), CDbl(point(1)), CDbl(point(2)))
        End Function

        Friend Shared Function ToArray(point As Geometry.Point3d) As Double()
            Return {point.X, point.Y, point.Z}
        End Function

        Public Function AddLine(startPoint As Object, endPoint As Object) As AcadLine
            Return Append(New DatabaseServices.Line With {.StartPoint = ToPoint(startPoint), .EndPoint = ToPoint(endPoint)})
        End Function

        ''' <summary>The vertices as one flat array, three coordinates a vertex.</summary>
        Public Function AddPolyline(verticesList As Object) As AcadPolyline
            Dim pl As New DatabaseServices.Polyline2d()
            For i = 0 To UBound(verticesList) - 2 Step 3
                pl.Vertices.Add(New Geometry.Point3d(verticesList(i), verticesList(i + 1), verticesList(i + 2)))
            Next
            Return Append(pl)
        End Function

        Public Function AddMText(insertionPoint As Object, width As Double, text As String) As AcadMText
            Return Append(New DatabaseServices.MText With {.Location = ToPoint(insertionPoint), .Width = width, .Contents = text})
        End Function
    End Class

    Public Interface AcadLine
    End Interface

    Public Interface AcadPolyline
        Property Closed As Boolean
    End Interface

    Public Interface AcadMText
        Property InsertionPoint As Object
        Property Height As Double
        Property AttachmentPoint As AcAttachmentPoint
    End Interface
End Namespace
