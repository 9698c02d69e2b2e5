' Stand-in for the host's Civil COM API, Autodesk.AECC.Interop.* (not the host's own code). The
' Civil objects of the drawing (Autodesk.Civil.*) implement the interfaces below; the applications
' are made by AcadApplication.GetInterfaceObject from their ProgId.
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Civil.Land.DatabaseServices

Namespace Autodesk.AECC.Interop.Land
    Public Enum AeccAlignmentEntityType
        aeccTangent = 1
        aeccArc = 2
        aeccSpiral = 3
        aeccSpiralCurveSpiralGroup = 8
    End Enum

    Public Interface AeccSite
        ReadOnly Property Alignments As AeccAlignments
    End Interface

    Public Class AeccSites
        Inherits AeccItems(Of AeccSite)

        Friend Sub New(items As IEnumerable)
            MyBase.New(items)
        End Sub
    End Class

    Public Class AeccAlignments
        Inherits AeccItems(Of AeccAlignment)

        Friend Sub New(items As IEnumerable)
            MyBase.New(items)
        End Sub

        ''' <summary>By index, or by name (an unknown name raises a COMException).</summary>
        Default Public Shadows ReadOnly Property Item(index As Object) As AeccAlignment
            Get
                If TypeOf index Is String Then
                    For Each a As AeccAlignment In Me
                        If a.Name = CStr(index) Then Return a
                    Next
                    Throw New COMException("No alignment named " & CStr(index))
                End If
                Return MyBase.Item(index)
            End Get
        End Property
    End Class

    Public Interface AeccAlignment
        Property Name As String
        Property StartingStation As Double
        ReadOnly Property LabelSet As AeccAlignmentLabelSet
        ReadOnly Property Entities As AeccAlignmentEntities
        ReadOnly Property Profiles As AeccProfiles
        ReadOnly Property SampleLineGroups As AeccSampleLineGroups
        Sub PointLocation(station As Double, offset As Double, ByRef easting As Double, ByRef northing As Double)
    End Interface

    Public Class AeccAlignmentLabelSet
        Private ReadOnly _major, _minor As Double

        Friend Sub New(major As Double, minor As Double)
            _major = major
            _minor = minor
        End Sub

        Public ReadOnly Property MajorStationLabelSet As AeccLabelMajorStationSet
            Get
                Return New AeccLabelMajorStationSet(_major)
            End Get
        End Property

        Public ReadOnly Property MinorStationLabelSet As AeccLabelMinorStationSet
            Get
                Return New AeccLabelMinorStationSet(_minor)
            End Get
        End Property
    End Class

    ''' <summary>The major station labels: one item when an increment is set, none otherwise.</summary>
    Public Class AeccLabelMajorStationSet
        Inherits AeccItems(Of AeccLabelMajorStationSetItem)

        Friend Sub New(increment As Double)
            MyBase.New(If(increment > 0, {New AeccLabelMajorStationSetItem With {.Increment = increment}}, {}))
        End Sub
    End Class

    Public Class AeccLabelMajorStationSetItem
        Public Property Increment As Double
    End Class

    ''' <summary>The minor station labels: one item when an increment is set, none otherwise.</summary>
    Public Class AeccLabelMinorStationSet
        Inherits AeccItems(Of AeccLabelMinorStationSetItem)

        Friend Sub New(increment As Double)
            MyBase.New(If(increment > 0, {New AeccLabelMinorStationSetItem With {.Increment = increment}}, {}))
        End Sub
    End Class

    Public Class AeccLabelMinorStationSetItem
        Public Property Increment As Double
    End Class

    Public Class AeccAlignmentEntities
        Inherits AeccItems(Of AeccAlignmentEntity)

        Friend Sub New(items As IEnumerable)
            MyBase.New(items)
        End Sub

        ''' <summary>An unknown id raises a COMException.</summary>
        Public Function EntityAtId(id As Integer) As AeccAlignmentEntity
            For Each e As AeccAlignmentEntity In Me
                If e.Id = id Then Return e
            Next
            Throw New COMException("No entity " & id)
        End Function
    End Class

    Public Interface AeccAlignmentEntity
        ReadOnly Property Id As Integer
        ReadOnly Property EntityBefore As Integer
        ReadOnly Property EntityAfter As Integer
        ReadOnly Property Type As AeccAlignmentEntityType
    End Interface

    Public Interface AeccAlignmentTangent
        Inherits AeccAlignmentEntity
        ReadOnly Property StartingStation As Double
        ReadOnly Property EndingStation As Double
        ReadOnly Property Direction As Double
        ReadOnly Property Length As Double
    End Interface

    Public Interface AeccAlignmentArc
        Inherits AeccAlignmentEntity
        ReadOnly Property StartingStation As Double
        ReadOnly Property EndingStation As Double
        ReadOnly Property StartDirection As Double
        ReadOnly Property Radius As Double
        ReadOnly Property Length As Double
    End Interface

    Public Interface AeccAlignmentSpiral
        Inherits AeccAlignmentEntity
        ReadOnly Property StartingStation As Double
        ReadOnly Property EndingStation As Double
        ReadOnly Property StartDirection As Double
        ReadOnly Property RadiusIn As Double
        ReadOnly Property RadiusOut As Double
        ReadOnly Property A As Double
        ReadOnly Property Length As Double
        ReadOnly Property SpiralType As Integer
    End Interface

    Public Interface AeccAlignmentSCSGroup
        Inherits AeccAlignmentEntity
        ReadOnly Property SpiralIn As AeccAlignmentSpiral
        ReadOnly Property Arc As AeccAlignmentArc
        ReadOnly Property SpiralOut As AeccAlignmentSpiral
    End Interface

    Public Enum AeccProfileType
        aeccExistingGround = 0
        aeccFinishedGround = 1
        aeccFile = 2
    End Enum

    Public Interface AeccProfile
        Property Name As String
        Property Type As AeccProfileType
        ReadOnly Property StartingStation As Double
        ReadOnly Property EndingStation As Double
        Function ElevationAt(station As Double) As Double
    End Interface

    Public Interface AeccSampleLineGroup
        Property Name As String
        ReadOnly Property SampleLines As AeccSampleLines
    End Interface

    Public Interface AeccSampleLine
        Property Name As String
        Property Station As Double
        ReadOnly Property SectionViews As AeccSectionViews
    End Interface

    Public Interface AeccSectionView
        Inherits AutoCAD.Interop.Common.AcadEntity
        Property Name As String
        ReadOnly Property Parent As AeccSampleLine
        Sub GetBoundingBox(ByRef minPoint As Object, ByRef maxPoint As Object)
    End Interface

    ''' <summary>A COM collection: Count, Item by index, For Each.</summary>
    Public MustInherit Class AeccItems(Of T)
        Private ReadOnly _items As List(Of T)

        Friend Sub New(items As IEnumerable)
            _items = items.Cast(Of T)().ToList()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Object) As T
            Get
                If CInt(index) < 0 OrElse CInt(index) >= _items.Count Then Throw New COMException("Index out of range")
                Return _items(CInt(index))
            End Get
        End Property

        ''' <summary>
        ''' For Each reaches these items only through this public method, because the class does not
        ''' implement IEnumerable. Collections imported from the host's COM type library do
        ''' implement IEnumerable, but this stub cannot be passed where an IEnumerable is expected
        ''' or queried with LINQ.
        ''' </summary>
        Public Function GetEnumerator() As IEnumerator
            Return _items.GetEnumerator()
        End Function
    End Class

    Public Class AeccProfiles
        Inherits AeccItems(Of AeccProfile)

        Friend Sub New(items As IEnumerable)
            MyBase.New(items)
        End Sub
    End Class

    Public Class AeccSampleLineGroups
        Inherits AeccItems(Of AeccSampleLineGroup)

        Friend Sub New(items As IEnumerable)
            MyBase.New(items)
        End Sub
    End Class

    Public Class AeccSampleLines
        Inherits AeccItems(Of AeccSampleLine)

        Friend Sub New(items As IEnumerable)
            MyBase.New(items)
        End Sub
    End Class

    Public Class AeccSectionViews
        Inherits AeccItems(Of AeccSectionView)

        Friend Sub New(items As IEnumerable)
            MyBase.New(items)
        End Sub
    End Class
End Namespace

Namespace Autodesk.AECC.Interop.UiLand
    <ProgId("AeccXUiLand.AeccApplication.7.0")>
    Public Class AeccApplication
        Friend Sub New()
        End Sub

        Public ReadOnly Property ActiveDocument As AeccDocument
            Get
                Return New AeccDocument()
            End Get
        End Property
    End Class

    ''' <summary>The Civil COM view of the active document, over the one drawing.</summary>
    Public Class AeccDocument
        Inherits AutoCAD.Interop.AcadDocument

        Friend Sub New()
        End Sub

        Public ReadOnly Property Sites As Land.AeccSites
            Get
                Return New Land.AeccSites(HostApplicationServices.WorkingDatabase.Objects.OfType(Of Site)())
            End Get
        End Property

        Public ReadOnly Property AlignmentsSiteless As Land.AeccAlignments
            Get
                Return New Land.AeccAlignments(HostApplicationServices.WorkingDatabase.Objects.OfType(Of Alignment)().Where(Function(a) a.OwnerNumber = 0))
            End Get
        End Property

        Public ReadOnly Property Settings As New Land.AeccSettingsRoot()
    End Class
End Namespace
