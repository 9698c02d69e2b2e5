' Stand-in for the host's Civil roadway objects, Autodesk.Civil.Roadway.* (not the host's own code):
' corridors with the assemblies applied along their baselines, and subassemblies. They live in the
' one drawing and implement the roadway COM interfaces (Autodesk.AECC.Interop.Roadway).
Imports System.Runtime.InteropServices
Imports System.Xml.Serialization
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AECC.Interop.Roadway

Namespace Autodesk.Civil.Roadway.DatabaseServices
    ''' <summary>A corridor: its baselines, each with the assemblies applied at its stations.</summary>
    Public Class Corridor
        Inherits Entity
        Implements AeccCorridor

        <XmlAttribute("name")>
        Public Property Name As String Implements AeccCorridor.Name
        <XmlElement("Baseline")>
        Public Baselines As New List(Of Baseline)

        Public Overrides ReadOnly Property ObjectName As String
            Get
                Return "AeccDbCorridor"
            End Get
        End Property

        Private ReadOnly Property ComBaselines As AeccBaselines Implements AeccCorridor.Baselines
            Get
                Return New AeccBaselines(Baselines)
            End Get
        End Property
    End Class

    Public Class Baseline
        Implements AeccBaseline

        <XmlElement("AppliedAssembly")>
        Public AppliedAssemblies As New List(Of AppliedAssembly)

        ''' <summary>The stations where assemblies are applied, in order.</summary>
        Public Function GetSortedStations() As Object Implements AeccBaseline.GetSortedStations
            Return AppliedAssemblies.Select(Function(a) a.Station).OrderBy(Function(s) s).ToArray()
        End Function

        ''' <summary>The assembly applied at the station; a station with none raises a COMException.</summary>
        Private Function ComAppliedAssembly(Station As Double) As AeccAppliedAssembly Implements AeccBaseline.AppliedAssembly
            Dim found = AppliedAssemblies.FirstOrDefault(Function(a) a.Station = Station)
            If found Is Nothing Then Throw New COMException("No assembly is applied at station " & Station, &H80070057)
            Return found
        End Function
    End Class

    Public Class AppliedAssembly
        Implements AeccAppliedAssembly

        <XmlAttribute("station")>
        Public Station As Double
        <XmlElement("AppliedSubassembly")>
        Public AppliedSubassemblies As New List(Of AppliedSubassembly)

        Private ReadOnly Property ComAppliedSubassemblies As AeccAppliedSubassemblies Implements AeccAppliedAssembly.AppliedSubassemblies
            Get
                ' In this stub a calculated point knows its station only once its assembly's
                ' subassemblies have been read through this property, so
                ' GetStationOffsetElevationToBaseline gives station 0 for a point reached before
                ' that; in the real Civil 3D API, a calculated point always reports the station of
                ' its applied assembly.
                For Each point In AppliedSubassemblies.SelectMany(Function(a) a.CalculatedPoints)
                    point.Station = Station
                Next
                Return New AeccAppliedSubassemblies(AppliedSubassemblies)
            End Get
        End Property
    End Class

    Public Class AppliedSubassembly
        Implements AeccAppliedSubassembly

        <XmlElement("CalculatedPoint")>
        Public CalculatedPoints As New List(Of CalculatedPoint)

        Private ReadOnly Property ComCalculatedPoints As AeccCalculatedPoints Implements AeccAppliedSubassembly.CalculatedPoints
            Get
                Return New AeccCalculatedPoints(CalculatedPoints)
            End Get
        End Property
    End Class

    ''' <summary>A point of an applied subassembly: its offset and elevation from the baseline, and its codes.</summary>
    Public Class CalculatedPoint
        Implements AeccCalculatedPoint

        <XmlAttribute("offset")>
        Public Offset As Double
        <XmlAttribute("elevation")>
        Public Elevation As Double
        <XmlAttribute("codes")>
        Public Codes As String()
        ''' <summary>The station of the assembly it belongs to.</summary>
        Friend Station As Double

        Private ReadOnly Property CorridorCodes As AeccCorridorCodes Implements AeccCalculatedPoint.CorridorCodes
            Get
                Return New AeccCorridorCodes(If(Codes, New String() {}))
            End Get
        End Property

        ''' <summary>Station, offset and elevation.</summary>
        Public Function GetStationOffsetElevationToBaseline() As Object Implements AeccCalculatedPoint.GetStationOffsetElevationToBaseline
            Return New Double() {Station, Offset, Elevation}
        End Function
    End Class

    ''' <summary>A subassembly: its points (offset and elevation from its origin) and the links joining them.</summary>
    Public Class Subassembly
        Inherits Entity
        Implements AeccSubassembly

        <XmlAttribute("name")>
        Public Property Name As String Implements AeccSubassembly.Name
        <XmlElement("Point")>
        Public Points As New List(Of RoadwayPoint)
        <XmlElement("Link")>
        Public Links As New List(Of RoadwayLink)

        Public Overrides ReadOnly Property ObjectName As String
            Get
                Return "AeccDbSubassembly"
            End Get
        End Property

        Private ReadOnly Property ComPoints As AeccRoadwayPoints Implements AeccSubassembly.Points
            Get
                Return New AeccRoadwayPoints(Points)
            End Get
        End Property

        Private ReadOnly Property ComLinks As AeccRoadwayLinks Implements AeccSubassembly.Links
            Get
                ' In this stub a link finds its points only after the links were read through this
                ' property, which sets Parent; in the real Civil 3D API, a link's Points are
                ' available however the link was reached.
                Links.ForEach(Sub(l) l.Parent = Me)
                Return New AeccRoadwayLinks(Links)
            End Get
        End Property
    End Class

    Public Class RoadwayPoint
        Implements AeccRoadwayPoint

        <XmlAttribute("offset")>
        Public Property Offset As Double Implements AeccRoadwayPoint.Offset
        <XmlAttribute("elevation")>
        Public Property Elevation As Double Implements AeccRoadwayPoint.Elevation
        <XmlAttribute("codes")>
        Public Codes As String()

        Private ReadOnly Property RoadwayCodes As AeccRoadwayCodes Implements AeccRoadwayPoint.RoadwayCodes
            Get
                Return New AeccRoadwayCodes(If(Codes, New String() {}))
            End Get
        End Property
    End Class

    ''' <summary>A link between points of its subassembly, given by their indexes there.</summary>
    Public Class RoadwayLink
        Implements AeccRoadwayLink

        <XmlAttribute("points")>
        Public PointIndexes As Integer()
        <XmlAttribute("codes")>
        Public Codes As String()
        Friend Parent As Subassembly

        Private ReadOnly Property RoadwayCodes As AeccRoadwayCodes Implements AeccRoadwayLink.RoadwayCodes
            Get
                Return New AeccRoadwayCodes(If(Codes, New String() {}))
            End Get
        End Property

        Private ReadOnly Property Points As AeccRoadwayPoints Implements AeccRoadwayLink.Points
            Get
                Return New AeccRoadwayPoints(PointIndexes.Select(Function(i) Parent.Points(i)))
            End Get
        End Property
    End Class
End Namespace
