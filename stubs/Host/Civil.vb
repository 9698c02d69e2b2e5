' Stand-in for the host's Civil .NET API, Autodesk.Civil.* (not the host's own code). Civil objects
' live in the one drawing; they implement the Civil COM interfaces (Autodesk.AECC.Interop.*) too.
Imports System.Xml.Serialization
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AECC.Interop.Land

Namespace Autodesk.Civil.ApplicationServices
    Public NotInheritable Class CivilApplication
        Private Sub New()
        End Sub

        Public Shared ReadOnly Property ActiveDocument As CivilDocument
            Get
                Return New CivilDocument(HostApplicationServices.WorkingDatabase)
            End Get
        End Property
    End Class

    Public Class CivilDocument
        Private ReadOnly _db As Database

        Friend Sub New(db As Database)
            _db = db
        End Sub

        ''' <summary>Every alignment of the drawing, sited and siteless, in drawing order.</summary>
        Public Function GetAlignmentIds() As ObjectIdCollection
            Dim ids As New ObjectIdCollection()
            For Each a In _db.Objects.OfType(Of Land.DatabaseServices.Alignment)()
                ids.Add(a.ObjectId)
            Next
            Return ids
        End Function
    End Class
End Namespace

Namespace Autodesk.Civil.Land.DatabaseServices
    ''' <summary>A site; its alignments are the alignments it owns.</summary>
    Public Class Site
        Inherits DBObject
        Implements AeccSite

        <XmlAttribute("name")>
        Public Property Name As String

        Public ReadOnly Property Alignments As AeccAlignments Implements AeccSite.Alignments
            Get
                Return New AeccAlignments(Owned(Of Alignment)())
            End Get
        End Property
    End Class

    Public Enum AlignmentType
        Centerline = 0
        Offset = 1
        CurbReturn = 2
        Miscellaneous = 3
    End Enum

    Public Enum AlignmentEntityType
        Line = 1
        Arc = 2
        Spiral = 3
        SpiralCurveSpiral = 4
    End Enum

    ''' <summary>
    ''' An alignment: a chain of entities from the start point and direction. A site owns it, or
    ''' nothing (siteless). Station label increments of 0 mean no label set.
    ''' </summary>
    Public Class Alignment
        Inherits Entity
        Implements AeccAlignment

        <XmlAttribute("name")>
        Public Property Name As String Implements AeccAlignment.Name
        <XmlAttribute("type")>
        Public Property AlignmentType As AlignmentType = AlignmentType.Centerline
        <XmlAttribute("startingStation")>
        Public Property StartingStation As Double Implements AeccAlignment.StartingStation
        <XmlAttribute("stationIndexIncrement")>
        Public Property StationIndexIncrement As Double = 100.0
        <XmlAttribute("majorStationIncrement")>
        Public MajorStationIncrement As Double
        <XmlAttribute("minorStationIncrement")>
        Public MinorStationIncrement As Double
        ''' <summary>Start point and direction (radians, counter-clockwise from east).</summary>
        <XmlAttribute("x")>
        Public StartX As Double
        <XmlAttribute("y")>
        Public StartY As Double
        <XmlAttribute("direction")>
        Public StartDirection As Double

        <XmlElement(GetType(AlignmentLine)), XmlElement(GetType(AlignmentArc)), XmlElement(GetType(AlignmentSpiral)),
         XmlElement(GetType(AlignmentSCS))>
        Public Segments As New List(Of AlignmentEntity)

        ''' <summary>Lays the chain out: ids, stations, points and directions of every entity.</summary>
        Friend Function Layout() As List(Of AlignmentEntity)
            Dim x = StartX, y = StartY, dir = StartDirection, sta = StartingStation
            For i = 0 To Segments.Count - 1
                Dim seg = Segments(i)
                seg.Id = i + 1
                seg.Before = If(i = 0, 0, i)
                seg.After = If(i = Segments.Count - 1, 0, i + 2)
                seg.PlaceAt(x, y, dir, sta)
                Dim endPoint = seg.PointAt(seg.Length)
                x = endPoint.X : y = endPoint.Y
                dir = seg.DirectionAt(seg.Length)
                sta += seg.Length
            Next
            ' A line passes through the IPs where its extension meets the nearest lines before and
            ' after it through curves; else through its own ends.
            Dim prev As AlignmentLine = Nothing
            For i = 0 To Segments.Count - 1
                Dim line = TryCast(Segments(i), AlignmentLine)
                If line Is Nothing Then Continue For
                line.IP1 = line.StartPoint
                line.IP2 = New Point2d(line.EndX, line.EndY)
                Dim ip = If(prev Is Nothing OrElse Segments(i - 1) Is prev, Nothing, prev.Meet(line))
                If ip.HasValue Then prev.IP2 = ip.Value : line.IP1 = ip.Value
                prev = line
            Next
            Return Segments
        End Function

        Public ReadOnly Property Entities As AlignmentEntityCollection
            Get
                Return New AlignmentEntityCollection(Layout())
            End Get
        End Property

        Private ReadOnly Property ComEntities As AeccAlignmentEntities Implements AeccAlignment.Entities
            Get
                Return New AeccAlignmentEntities(Layout())
            End Get
        End Property

        Public ReadOnly Property Profiles As AeccProfiles Implements AeccAlignment.Profiles
            Get
                Return New AeccProfiles(Owned(Of Profile)())
            End Get
        End Property

        Public ReadOnly Property SampleLineGroups As AeccSampleLineGroups Implements AeccAlignment.SampleLineGroups
            Get
                Return New AeccSampleLineGroups(Owned(Of SampleLineGroup)())
            End Get
        End Property

        Public ReadOnly Property LabelSet As AeccAlignmentLabelSet Implements AeccAlignment.LabelSet
            Get
                Return New AeccAlignmentLabelSet(MajorStationIncrement, MinorStationIncrement)
            End Get
        End Property

        ''' <summary>
        ''' The point at a station, offset to the right; easting first, then northing. A station
        ''' off the alignment raises a COMException, as the host does.
        ''' </summary>
        Public Sub PointLocation(station As Double, offset As Double, ByRef easting As Double, ByRef northing As Double) Implements AeccAlignment.PointLocation
            For Each seg In Layout().SelectMany(Function(s) s.Parts())
                If station >= seg.StartingStation - 0.000001 AndAlso station <= seg.EndingStation + 0.000001 Then
                    Dim s = Math.Min(Math.Max(station - seg.StartingStation, 0.0), seg.Length)
                    Dim p = seg.PointAt(s)
                    Dim dir = seg.DirectionAt(s)
                    easting = p.X + offset * Math.Sin(dir)
                    northing = p.Y - offset * Math.Cos(dir)
                    Return
                End If
            Next
            Throw New Runtime.InteropServices.COMException("The station is not on the alignment.")
        End Sub
    End Class

    Public Class AlignmentEntityCollection
        Private ReadOnly _entities As List(Of AlignmentEntity)

        Friend Sub New(entities As List(Of AlignmentEntity))
            _entities = entities
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _entities.Count
            End Get
        End Property

        ''' <summary>The entity with no entity before it; raises when there is none.</summary>
        Public ReadOnly Property First As AlignmentEntity
            Get
                Return _entities.Single(Function(e) e.Before = 0)
            End Get
        End Property

        Public Function EntityAtId(id As Integer) As AlignmentEntity
            Return _entities.Single(Function(e) e.Id = id)
        End Function
    End Class

    ''' <summary>
    ''' One entity of an alignment. PlaceAt gives it its start; PointAt and DirectionAt follow it
    ''' by the distance along it.
    ''' </summary>
    Public MustInherit Class AlignmentEntity
        Implements AeccAlignmentEntity

        Friend Id, Before, After As Integer
        Friend StartPoint As Point2d
        Friend StartDir, StartSta As Double

        Friend Overridable Sub PlaceAt(x As Double, y As Double, dir As Double, sta As Double)
            StartPoint = New Point2d(x, y)
            StartDir = dir
            StartSta = sta
        End Sub

        Friend MustOverride ReadOnly Property Length As Double
        Friend MustOverride Function PointAt(s As Double) As Point2d
        Friend MustOverride Function DirectionAt(s As Double) As Double
        Public MustOverride ReadOnly Property EntityType As AlignmentEntityType
        Friend MustOverride ReadOnly Property ComType As AeccAlignmentEntityType

        ''' <summary>The simple entities that make this one up, for stations and points.</summary>
        Friend Overridable Function Parts() As IEnumerable(Of AlignmentEntity)
            Return {Me}
        End Function

        Public ReadOnly Property EntityId As Integer
            Get
                Return Id
            End Get
        End Property

        Public ReadOnly Property EntityBefore As Integer Implements AeccAlignmentEntity.EntityBefore
            Get
                Return Before
            End Get
        End Property

        Public ReadOnly Property EntityAfter As Integer Implements AeccAlignmentEntity.EntityAfter
            Get
                Return After
            End Get
        End Property

        Private ReadOnly Property ComId As Integer Implements AeccAlignmentEntity.Id
            Get
                Return Id
            End Get
        End Property

        Private ReadOnly Property ComEntityType As AeccAlignmentEntityType Implements AeccAlignmentEntity.Type
            Get
                Return ComType
            End Get
        End Property

        Public ReadOnly Property StartingStation As Double
            Get
                Return StartSta
            End Get
        End Property

        Public ReadOnly Property EndingStation As Double
            Get
                Return StartSta + Length
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A straight line from the chain's point to its end point, or on along the chain's direction
    ''' for a length when one is given.
    ''' </summary>
    Public Class AlignmentLine
        Inherits AlignmentEntity
        Implements AeccAlignmentTangent

        <XmlAttribute("endX")>
        Public EndX As Double
        <XmlAttribute("endY")>
        Public EndY As Double
        <XmlAttribute("length")>
        Public LineLength As Double

        Friend Overrides Sub PlaceAt(x As Double, y As Double, dir As Double, sta As Double)
            MyBase.PlaceAt(x, y, dir, sta)
            If LineLength > 0 Then
                EndX = x + LineLength * Math.Cos(dir)
                EndY = y + LineLength * Math.Sin(dir)
            End If
        End Sub

        Friend Overrides ReadOnly Property Length As Double
            Get
                Return Math.Sqrt((EndX - StartPoint.X) ^ 2 + (EndY - StartPoint.Y) ^ 2)
            End Get
        End Property

        Public ReadOnly Property Direction As Double Implements AeccAlignmentTangent.Direction
            Get
                Dim a = Math.Atan2(EndY - StartPoint.Y, EndX - StartPoint.X)
                Return If(a < 0, a + 2 * Math.PI, a)
            End Get
        End Property

        Friend Overrides Function PointAt(s As Double) As Point2d
            Return New Point2d(StartPoint.X + s * Math.Cos(Direction), StartPoint.Y + s * Math.Sin(Direction))
        End Function

        Friend Overrides Function DirectionAt(s As Double) As Double
            Return Direction
        End Function

        Friend IP1, IP2 As Point2d

        ''' <summary>Where this line's extension meets the other's; none when they are parallel.</summary>
        Friend Function Meet(other As AlignmentLine) As Point2d?
            Dim a = Direction, b = other.Direction
            If Math.Abs(Math.Sin(b - a)) < 0.000000001 Then Return Nothing
            Return PointAt(((other.StartPoint.X - StartPoint.X) * Math.Sin(b) - (other.StartPoint.Y - StartPoint.Y) * Math.Cos(b)) / Math.Sin(b - a))
        End Function

        Public ReadOnly Property PassThroughPoint1 As Point2d
            Get
                Return IP1
            End Get
        End Property

        Public ReadOnly Property PassThroughPoint2 As Point2d
            Get
                Return IP2
            End Get
        End Property

        Public Overrides ReadOnly Property EntityType As AlignmentEntityType
            Get
                Return AlignmentEntityType.Line
            End Get
        End Property

        Friend Overrides ReadOnly Property ComType As AeccAlignmentEntityType
            Get
                Return AeccAlignmentEntityType.aeccTangent
            End Get
        End Property

        Private ReadOnly Property ComStartingStation As Double Implements AeccAlignmentTangent.StartingStation
            Get
                Return StartingStation
            End Get
        End Property

        Private ReadOnly Property ComEndingStation As Double Implements AeccAlignmentTangent.EndingStation
            Get
                Return EndingStation
            End Get
        End Property

        Private ReadOnly Property ComLength As Double Implements AeccAlignmentTangent.Length
            Get
                Return Length
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A curve whose curvature goes linearly from 1/RadiusIn to 1/RadiusOut over its length:
    ''' a circular arc when both are equal, a clothoid spiral otherwise. Clockwise turns right.
    ''' </summary>
    Public MustInherit Class AlignmentCurve
        Inherits AlignmentEntity

        <XmlAttribute("clockwise")>
        Public Clockwise As Boolean

        Friend MustOverride ReadOnly Property CurvatureIn As Double
        Friend MustOverride ReadOnly Property CurvatureOut As Double

        Friend Overrides Function DirectionAt(s As Double) As Double
            Dim turn = CurvatureIn * s + (CurvatureOut - CurvatureIn) * s * s / (2 * Length)
            Return StartDir + If(Clockwise, -turn, turn)
        End Function

        ''' <summary>Simpson's rule over the direction along the curve.</summary>
        Friend Overrides Function PointAt(s As Double) As Point2d
            ' Each point comes from integrating the direction numerically with Simpson's rule over
            ' 64 steps, and arcs are integrated this way too, so an arc's points can differ
            ' slightly from the exact circle the host draws. Each later entity of the chain starts
            ' from such an approximate end point, because Layout places it there.
            Const n As Integer = 64
            Dim h = s / n, sx = 0.0, sy = 0.0
            For i = 0 To n
                Dim w = If(i = 0 OrElse i = n, 1, If(i Mod 2 = 1, 4, 2))
                Dim a = DirectionAt(i * h)
                sx += w * Math.Cos(a)
                sy += w * Math.Sin(a)
            Next
            Return New Point2d(StartPoint.X + sx * h / 3, StartPoint.Y + sy * h / 3)
        End Function
    End Class

    Public Class AlignmentArc
        Inherits AlignmentCurve
        Implements AeccAlignmentArc

        <XmlAttribute("radius")>
        Public Property Radius As Double Implements AeccAlignmentArc.Radius
        <XmlAttribute("length")>
        Public ArcLength As Double

        Friend Overrides ReadOnly Property Length As Double
            Get
                Return ArcLength
            End Get
        End Property

        Friend Overrides ReadOnly Property CurvatureIn As Double
            Get
                Return 1.0 / Radius
            End Get
        End Property

        Friend Overrides ReadOnly Property CurvatureOut As Double
            Get
                Return 1.0 / Radius
            End Get
        End Property

        Public Overrides ReadOnly Property EntityType As AlignmentEntityType
            Get
                Return AlignmentEntityType.Arc
            End Get
        End Property

        Friend Overrides ReadOnly Property ComType As AeccAlignmentEntityType
            Get
                Return AeccAlignmentEntityType.aeccArc
            End Get
        End Property

        Private ReadOnly Property ComStartingStation As Double Implements AeccAlignmentArc.StartingStation
            Get
                Return StartingStation
            End Get
        End Property

        Private ReadOnly Property ComEndingStation As Double Implements AeccAlignmentArc.EndingStation
            Get
                Return EndingStation
            End Get
        End Property

        Private ReadOnly Property ComLength As Double Implements AeccAlignmentArc.Length
            Get
                Return Length
            End Get
        End Property

        Private ReadOnly Property StartDirection As Double Implements AeccAlignmentArc.StartDirection
            Get
                Return StartDir
            End Get
        End Property
    End Class

    ''' <summary>A clothoid: its length is A² times the change of curvature.</summary>
    Public Class AlignmentSpiral
        Inherits AlignmentCurve
        Implements AeccAlignmentSpiral

        <XmlAttribute("a")>
        Public Property A As Double Implements AeccAlignmentSpiral.A
        <XmlAttribute("radiusIn")>
        Public Property RadiusIn As Double Implements AeccAlignmentSpiral.RadiusIn
        <XmlAttribute("radiusOut")>
        Public Property RadiusOut As Double Implements AeccAlignmentSpiral.RadiusOut
        ''' <summary>
        ''' SpiralType is stored and reported but never read, so the geometry below is always a
        ''' clothoid. The host also draws other spiral definitions, such as Bloss or sinusoidal,
        ''' whose shape differs for the same radii.
        ''' </summary>
        <XmlAttribute("spiralType")>
        Public Property SpiralType As Integer = 1 Implements AeccAlignmentSpiral.SpiralType

        Friend Overrides ReadOnly Property Length As Double
            Get
                Return A * A * Math.Abs(CurvatureOut - CurvatureIn)
            End Get
        End Property

        Friend Overrides ReadOnly Property CurvatureIn As Double
            Get
                Return 1.0 / RadiusIn
            End Get
        End Property

        Friend Overrides ReadOnly Property CurvatureOut As Double
            Get
                Return 1.0 / RadiusOut
            End Get
        End Property

        Public Overrides ReadOnly Property EntityType As AlignmentEntityType
            Get
                Return AlignmentEntityType.Spiral
            End Get
        End Property

        Friend Overrides ReadOnly Property ComType As AeccAlignmentEntityType
            Get
                Return AeccAlignmentEntityType.aeccSpiral
            End Get
        End Property

        Private ReadOnly Property ComStartingStation As Double Implements AeccAlignmentSpiral.StartingStation
            Get
                Return StartingStation
            End Get
        End Property

        Private ReadOnly Property ComEndingStation As Double Implements AeccAlignmentSpiral.EndingStation
            Get
                Return EndingStation
            End Get
        End Property

        Private ReadOnly Property ComLength As Double Implements AeccAlignmentSpiral.Length
            Get
                Return Length
            End Get
        End Property

        Private ReadOnly Property StartDirection As Double Implements AeccAlignmentSpiral.StartDirection
            Get
                Return StartDir
            End Get
        End Property
    End Class

    ''' <summary>A spiral-curve-spiral group: its three entities follow one another.</summary>
    Public Class AlignmentSCS
        Inherits AlignmentEntity
        Implements AeccAlignmentSCSGroup

        Public Property SpiralIn As AlignmentSpiral
        Public Property Arc As AlignmentArc
        Public Property SpiralOut As AlignmentSpiral

        Friend Overrides Sub PlaceAt(x As Double, y As Double, dir As Double, sta As Double)
            MyBase.PlaceAt(x, y, dir, sta)
            For Each part In Parts()
                part.PlaceAt(x, y, dir, sta)
                Dim p = part.PointAt(part.Length)
                x = p.X : y = p.Y
                dir = part.DirectionAt(part.Length)
                sta += part.Length
            Next
        End Sub

        Friend Overrides Function Parts() As IEnumerable(Of AlignmentEntity)
            Return {SpiralIn, Arc, SpiralOut}
        End Function

        Friend Overrides ReadOnly Property Length As Double
            Get
                Return Parts().Sum(Function(p) p.Length)
            End Get
        End Property

        Friend Overrides Function PointAt(s As Double) As Point2d
            Return If(s >= Length, SpiralOut.PointAt(SpiralOut.Length), StartPoint)
        End Function

        Friend Overrides Function DirectionAt(s As Double) As Double
            Return If(s >= Length, SpiralOut.DirectionAt(SpiralOut.Length), StartDir)
        End Function

        Public Overrides ReadOnly Property EntityType As AlignmentEntityType
            Get
                Return AlignmentEntityType.SpiralCurveSpiral
            End Get
        End Property

        Friend Overrides ReadOnly Property ComType As AeccAlignmentEntityType
            Get
                Return AeccAlignmentEntityType.aeccSpiralCurveSpiralGroup
            End Get
        End Property

        Private ReadOnly Property ComSpiralIn As AeccAlignmentSpiral Implements AeccAlignmentSCSGroup.SpiralIn
            Get
                Return SpiralIn
            End Get
        End Property

        Private ReadOnly Property ComArc As AeccAlignmentArc Implements AeccAlignmentSCSGroup.Arc
            Get
                Return Arc
            End Get
        End Property

        Private ReadOnly Property ComSpiralOut As AeccAlignmentSpiral Implements AeccAlignmentSCSGroup.SpiralOut
            Get
                Return SpiralOut
            End Get
        End Property
    End Class

    ''' <summary>A profile of an alignment (its owner): elevations by station through its PVIs.</summary>
    Public Class Profile
        Inherits Entity
        Implements AeccProfile

        <XmlAttribute("name")>
        Public Property Name As String Implements AeccProfile.Name
        <XmlAttribute("type")>
        Public Property Type As AeccProfileType Implements AeccProfile.Type
        <XmlElement("PVI")>
        Public PVIs As New List(Of ProfilePVI)

        Public ReadOnly Property StartingStation As Double Implements AeccProfile.StartingStation
            Get
                Return PVIs.First().Station
            End Get
        End Property

        Public ReadOnly Property EndingStation As Double Implements AeccProfile.EndingStation
            Get
                Return PVIs.Last().Station
            End Get
        End Property

        ''' <summary>Straight between PVIs; a station off the profile raises a COMException.</summary>
        Public Function ElevationAt(station As Double) As Double Implements AeccProfile.ElevationAt
            ' Vertical curves are not modelled here: PVIs carry no curve length, and the elevation
            ' always comes from the straight grade between the two PVIs around the station. The
            ' host's ElevationAt follows the curve set at a PVI, so near a PVI with a curve the
            ' host gives a different elevation.
            For i = 1 To PVIs.Count - 1
                Dim a = PVIs(i - 1), b = PVIs(i)
                If station >= a.Station AndAlso station <= b.Station Then
                    Return a.Elevation + (b.Elevation - a.Elevation) * (station - a.Station) / (b.Station - a.Station)
                End If
            Next
            If PVIs.Count = 1 AndAlso station = StartingStation Then Return PVIs(0).Elevation
            Throw New Runtime.InteropServices.COMException("The station is not on the profile.")
        End Function
    End Class

    Public Class ProfilePVI
        <XmlAttribute("station")>
        Public Station As Double
        <XmlAttribute("elevation")>
        Public Elevation As Double
    End Class

    ''' <summary>A sample line group of an alignment (its owner); its sample lines are the ones it owns.</summary>
    Public Class SampleLineGroup
        Inherits DBObject
        Implements AeccSampleLineGroup

        <XmlAttribute("name")>
        Public Property Name As String Implements AeccSampleLineGroup.Name

        Public ReadOnly Property SampleLines As AeccSampleLines Implements AeccSampleLineGroup.SampleLines
            Get
                Return New AeccSampleLines(Owned(Of SampleLine)())
            End Get
        End Property
    End Class

    ''' <summary>A sample line at a station; its section views are the ones it owns.</summary>
    Public Class SampleLine
        Inherits Entity
        Implements AeccSampleLine

        <XmlAttribute("name")>
        Public Property Name As String Implements AeccSampleLine.Name
        <XmlAttribute("station")>
        Public Property Station As Double Implements AeccSampleLine.Station

        Public ReadOnly Property SectionViews As AeccSectionViews Implements AeccSampleLine.SectionViews
            Get
                Return New AeccSectionViews(Owned(Of SectionView)())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A section view of a sample line (its owner): a graph whose lower-left corner is at x, y,
    ''' one drawing unit an offset across and an elevation up.
    ''' </summary>
    Public Class SectionView
        Inherits Entity
        Implements AeccSectionView

        <XmlAttribute("name")>
        Public Property Name As String Implements AeccSectionView.Name
        <XmlAttribute("x")>
        Public X As Double
        <XmlAttribute("y")>
        Public Y As Double
        <XmlAttribute("offsetMin")>
        Public OffsetMin As Double
        <XmlAttribute("offsetMax")>
        Public OffsetMax As Double
        <XmlAttribute("elevationMin")>
        Public ElevationMin As Double
        <XmlAttribute("elevationMax")>
        Public ElevationMax As Double

        Public Sub GetBoundingBox(ByRef minPoint As Object, ByRef maxPoint As Object) Implements AeccSectionView.GetBoundingBox
            ' Only the graph area is measured here. The host's box for a section view also takes
            ' in the axis labels and title drawn outside the grid, so the host's box is larger
            ' than this one.
            minPoint = New Double() {X, Y, 0}
            maxPoint = New Double() {X + OffsetMax - OffsetMin, Y + ElevationMax - ElevationMin, 0}
        End Sub

        Public Overrides ReadOnly Property ObjectName As String
            Get
                Return "AeccDbGraphSectionView"
            End Get
        End Property

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "AECC_GRAPH_SECTION_VIEW"
            End Get
        End Property

        Private ReadOnly Property Parent As AeccSampleLine Implements AeccSectionView.Parent
            Get
                Return DirectCast(Database.Find(OwnerNumber), SampleLine)
            End Get
        End Property
    End Class
End Namespace
