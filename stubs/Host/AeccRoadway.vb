' Stand-in for the host's Civil roadway COM API, Autodesk.AECC.Interop.Roadway and .UiRoadway (not
' the host's own code). Corridors and subassemblies of the drawing (Autodesk.Civil.Roadway.*)
' implement the interfaces below; the collections are the plain Land.AeccItems.
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.Civil.Roadway.DatabaseServices

Namespace Autodesk.AECC.Interop.Roadway
    Public Interface AeccCorridor
        Inherits AcadEntity
        Property Name As String
        ReadOnly Property Baselines As AeccBaselines
    End Interface

    Public Interface AeccBaseline
        Function GetSortedStations() As Object
        Function AppliedAssembly(Station As Double) As AeccAppliedAssembly
    End Interface

    Public Interface AeccAppliedAssembly
        ReadOnly Property AppliedSubassemblies As AeccAppliedSubassemblies
    End Interface

    Public Interface AeccAppliedSubassembly
        ReadOnly Property CalculatedPoints As AeccCalculatedPoints
    End Interface

    Public Interface AeccCalculatedPoint
        ReadOnly Property CorridorCodes As AeccCorridorCodes
        Function GetStationOffsetElevationToBaseline() As Object
    End Interface

    Public Interface AeccSubassembly
        Inherits AcadEntity
        Property Name As String
        ReadOnly Property Links As AeccRoadwayLinks
        ReadOnly Property Points As AeccRoadwayPoints
    End Interface

    Public Interface AeccRoadwayLink
        ReadOnly Property RoadwayCodes As AeccRoadwayCodes
        ReadOnly Property Points As AeccRoadwayPoints
    End Interface

    Public Interface AeccRoadwayPoint
        ReadOnly Property RoadwayCodes As AeccRoadwayCodes
        ReadOnly Property Offset As Double
        ReadOnly Property Elevation As Double
    End Interface

    Public Class AeccCorridors
        Inherits Land.AeccItems(Of AeccCorridor)

        Friend Sub New(items As IEnumerable)
            MyBase.New(items)
        End Sub
    End Class

    Public Class AeccBaselines
        Inherits Land.AeccItems(Of AeccBaseline)

        Friend Sub New(items As IEnumerable)
            MyBase.New(items)
        End Sub
    End Class

    Public Class AeccAppliedSubassemblies
        Inherits Land.AeccItems(Of AeccAppliedSubassembly)

        Friend Sub New(items As IEnumerable)
            MyBase.New(items)
        End Sub
    End Class

    Public Class AeccCalculatedPoints
        Inherits Land.AeccItems(Of AeccCalculatedPoint)

        Friend Sub New(items As IEnumerable)
            MyBase.New(items)
        End Sub
    End Class

    Public Class AeccCorridorCodes
        Inherits Land.AeccItems(Of String)

        Friend Sub New(items As IEnumerable)
            MyBase.New(items)
        End Sub
    End Class

    Public Class AeccRoadwayLinks
        Inherits Land.AeccItems(Of AeccRoadwayLink)

        Friend Sub New(items As IEnumerable)
            MyBase.New(items)
        End Sub
    End Class

    Public Class AeccRoadwayPoints
        Inherits Land.AeccItems(Of AeccRoadwayPoint)

        Friend Sub New(items As IEnumerable)
            MyBase.New(items)
        End Sub
    End Class

    Public Class AeccRoadwayCodes
        Inherits Land.AeccItems(Of String)

        Friend Sub New(items As IEnumerable)
            MyBase.New(items)
        End Sub
    End Class
End Namespace

Namespace Autodesk.AECC.Interop.UiRoadway
    <ProgId("AeccXUiRoadway.AeccRoadwayApplication.7.0")>
    Public Class AeccRoadwayApplication
        Inherits UiLand.AeccApplication

        Friend Sub New()
        End Sub

        Public Shadows ReadOnly Property ActiveDocument As AeccRoadwayDocument
            Get
                Return New AeccRoadwayDocument()
            End Get
        End Property
    End Class

    ''' <summary>The Civil roadway COM view of the active document, over the one drawing.</summary>
    Public Class AeccRoadwayDocument
        Inherits UiLand.AeccDocument

        Friend Sub New()
        End Sub

        Public ReadOnly Property Corridors As Roadway.AeccCorridors
            Get
                Return New Roadway.AeccCorridors(HostApplicationServices.WorkingDatabase.Objects.OfType(Of Corridor)())
            End Get
        End Property
    End Class
End Namespace
