' Stand-in for the host's Map API, Autodesk.Gis.Map.* (not the host's own code). The workspace
' coordinate system is kept by the CoordTrans stand-in (ade_projsetwscode / ade_projgetwscode), so
' what is set here is what 001's Projection reads. The current map lives for the session; each
' feature of its layers shows in model space as a FeatureEntity, which a user selects by handle.
Imports System.Runtime.InteropServices
Imports System.Xml.Serialization
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports OSGeo.FDO.Geometry
Imports OSGeo.MapGuide

Namespace Autodesk.Gis.Map
    ''' <summary>What Map raises.</summary>
    Public Class MapException
        Inherits Exception

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public NotInheritable Class HostMapApplicationServices
        Private Shared _application As MapApplication

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Application As MapApplication
            Get
                Return _application
            End Get
        End Property

        ''' <summary>A new session: no workspace coordinate system, an empty map, no resources.</summary>
        Friend Shared Sub Start()
            _application = New MapApplication()
            _application.ActiveProject.Projection = ""
            Platform.AcMapMap.Start()
        End Sub
    End Class

    Public Class MapApplication
        Public ReadOnly Property ActiveProject As New Project.ProjectModel()

        Friend Sub New()
        End Sub
    End Class
End Namespace

Namespace Autodesk.Gis.Map.Project
    Public Class ProjectModel
        <DllImport("CoordTrans.dll", CharSet:=CharSet.Unicode)>
        Private Shared Function ade_projsetwscode(code As String) As Integer
        End Function

        <DllImport("CoordTrans.dll")>
        Private Shared Function ade_projgetwscode() As IntPtr
        End Function

        Friend Sub New()
        End Sub

        ''' <summary>The workspace coordinate system code ("" for none); an unknown code raises.</summary>
        Public Property Projection As String
            Get
                Return Marshal.PtrToStringUni(ade_projgetwscode())
            End Get
            Set(value As String)
                If ade_projsetwscode(value) <> 0 Then Throw New MapException("Unknown coordinate system code: " & value)
            End Set
        End Property
    End Class
End Namespace

Namespace Autodesk.Gis.Map.Platform
    Public NotInheritable Class AcMapServiceFactory
        Private Shared _resources As MgResourceService
        Private Shared _features As MgFeatureService

        Private Sub New()
        End Sub

        Friend Shared Sub Start()
            _resources = New MgResourceService()
            _features = New MgFeatureService()
        End Sub

        Public Shared Function GetService(serviceType As Integer) As MgService
            If serviceType = MgServiceType.ResourceService Then Return _resources
            If serviceType = MgServiceType.FeatureService Then Return _features
            Throw New MgException("Service not supported: " & serviceType)
        End Function
    End Class

    Public Class AcMapMap
        Private Shared _current As AcMapMap
        Private ReadOnly _layers As New MgLayerCollection()
        Private ReadOnly _groups As New MgLayerGroupCollection()

        Friend Shared Sub Start()
            _current = New AcMapMap()
            AcMapServiceFactory.Start()
        End Sub

        Public Shared Function GetCurrentMap() As AcMapMap
            Return _current
        End Function

        Public Function GetLayers() As MgLayerCollection
            Return _layers
        End Function

        Public Function GetLayerGroups() As MgLayerGroupCollection
            Return _groups
        End Function

        ''' <summary>
        ''' Makes model space hold one FeatureEntity per feature with a point of each layer: new
        ''' features get one, features gone lose theirs, moved ones move.
        ''' </summary>
        Friend Sub ShowFeatures()
            Dim db = HostApplicationServices.WorkingDatabase
            Dim shown = db.Objects.OfType(Of FeatureEntity)().ToList()
            Dim wanted As New List(Of FeatureEntity)
            For Each layer In _layers
                Dim type = New MgFeatureService().ClassOf(New MgResourceIdentifier(layer.GetFeatureSourceId()), layer.GetFeatureClassName())
                If type.Geometry Is Nothing OrElse type.Identity Is Nothing Then Continue For
                For Each f In type.Features.Where(Function(x) x.Item(type.Geometry) IsNot Nothing)
                    wanted.Add(New FeatureEntity With {.LayerName = layer.Name, .FeatureId = f.Item(type.Identity),
                               .Position = FgfGeometryFactory.PointOf(Convert.FromBase64String(f.Item(type.Geometry)))})
                Next
            Next
            For Each e In shown.Where(Function(s) Not wanted.Any(Function(w) w.Shows(s)))
                e.Erase()
            Next
            Dim modelSpace = db.Objects.OfType(Of BlockTableRecord)().First(Function(r) r.Name = BlockTableRecord.ModelSpace)
            For Each w In wanted
                Dim e = shown.FirstOrDefault(Function(s) w.Shows(s))
                If e Is Nothing Then modelSpace.AppendEntity(w) Else e.Position = w.Position
            Next
        End Sub
    End Class

    ''' <summary>A layer made from a layer definition in the resource service.</summary>
    Public Class AcMapLayer
        Inherits MgLayerBase

        Public Shared Function Create(layerDefinition As MgResourceIdentifier, resourceService As MgResourceService) As AcMapLayer
            Dim id = layerDefinition.ToString()
            Return New AcMapLayer With {.Name = layerDefinition.Name,
                .FeatureSourceId = resourceService.ElementText(id, "ResourceId"),
                .FeatureClassName = resourceService.ElementText(id, "FeatureName")}
        End Function
    End Class

    Public Class AcMapLayerGroup
        Inherits MgLayerGroup

        Public Sub New(name As String)
            MyBase.New(name)
        End Sub
    End Class

    ''' <summary>A feature of a map layer shown in the drawing.</summary>
    Public Class FeatureEntity
        Inherits Entity

        <XmlAttribute("mapLayer")>
        Public LayerName As String
        <XmlAttribute("featureId")>
        Public FeatureId As String
        Public Position As Autodesk.AutoCAD.Geometry.Point3d

        Friend Function Shows(other As FeatureEntity) As Boolean
            Return other.LayerName = LayerName AndAlso other.FeatureId = FeatureId
        End Function
    End Class

    Public NotInheritable Class AcMapFeatureEntityService
        Private Sub New()
        End Sub

        ''' <summary>2 for a feature's entity, 0 for any other object.</summary>
        Public Shared Function GetEntityType(id As ObjectId) As Integer
            Return If(TypeOf HostApplicationServices.WorkingDatabase.Find(id.Number) Is FeatureEntity, 2, 0)
        End Function

        ''' <summary>The features whose entities the selected objects are.</summary>
        Public Shared Function GetFeatures(selected As SelectedSubObject()) As MgSelectionBase
            Dim selection As New MgSelectionBase()
            For Each s In selected
                Dim feature = TryCast(HostApplicationServices.WorkingDatabase.Find(s.ObjectId.Number), FeatureEntity)
                If feature IsNot Nothing Then selection.Features.Add(feature)
            Next
            Return selection
        End Function
    End Class
End Namespace
