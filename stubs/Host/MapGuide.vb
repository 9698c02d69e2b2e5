' Stand-in for the host's MapGuide platform API, OSGeo.MapGuide (not the host's own code). The
' resource service keeps resources in memory for the session; the feature service reads the SDF
' file named by a feature source's File parameter (OSGeo.FDO.Providers.SdfFile).
Imports System.Xml
Imports OSGeo.FDO.Providers

Namespace OSGeo.MapGuide
    ''' <summary>What the platform raises.</summary>
    Public Class MgException
        Inherits Exception

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public NotInheritable Class MgServiceType
        Public Const ResourceService As Short = 0
        Public Const FeatureService As Short = 2

        Private Sub New()
        End Sub
    End Class

    Public MustInherit Class MgService
    End Class

    ''' <summary>"Library://Folder/Name.Type": Name is the part between the last "/" and the last ".".</summary>
    Public Class MgResourceIdentifier
        Private ReadOnly _id As String

        ''' <summary>
        ''' Any text is kept as the id here, unchecked; the public MgResourceIdentifier checks the
        ''' repository type, path and resource type, and raises for a malformed id.
        ''' </summary>
        Public Sub New(resourceId As String)
            _id = resourceId
        End Sub

        Public ReadOnly Property Name As String
            Get
                Dim last = _id.Substring(_id.LastIndexOf("/"c) + 1)
                Return If(last.Contains("."), last.Remove(last.LastIndexOf("."c)), last)
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return _id
        End Function
    End Class

    Public Class MgByteSource
        Private ReadOnly _bytes As Byte()

        Public Sub New(bytes As Byte(), length As Integer)
            _bytes = bytes.Take(length).ToArray()
        End Sub

        Public Function GetReader() As MgByteReader
            Return New MgByteReader(_bytes)
        End Function
    End Class

    Public Class MgByteReader
        Private ReadOnly _bytes As Byte()

        Friend Sub New(bytes As Byte())
            _bytes = bytes
        End Sub

        ''' <summary>The content as UTF-8 text.</summary>
        Public Overrides Function ToString() As String
            Return Text.Encoding.UTF8.GetString(_bytes)
        End Function
    End Class

    Public Class MgStringCollection
        Inherits Collections.ObjectModel.Collection(Of String)
    End Class

    ''' <summary>Keeps each resource's content, by id, while the session lasts.</summary>
    Public Class MgResourceService
        Inherits MgService

        Private ReadOnly _contents As New Dictionary(Of String, Byte())

        Public Sub SetResource(resource As MgResourceIdentifier, content As MgByteReader, header As MgByteReader)
            ' The header is ignored here and the content is stored without any check; the public
            ' resource service keeps the header and validates the content's XML against the schema
            ' of its resource type.
            _contents(resource.ToString()) = Text.Encoding.UTF8.GetBytes(content.ToString())
        End Sub

        ''' <summary>Raises for a resource that was never set.</summary>
        Public Function GetResourceContent(resource As MgResourceIdentifier) As MgByteReader
            Dim bytes As Byte() = Nothing
            If Not _contents.TryGetValue(resource.ToString(), bytes) Then Throw New MgException("Resource not found: " & resource.ToString())
            Return New MgByteReader(bytes)
        End Function

        ''' <summary>The first element of this name in a resource's XML, Nothing when it has none.</summary>
        Friend Function ElementText(resource As String, name As String) As String
            Dim doc As New XmlDocument()
            doc.LoadXml(GetResourceContent(New MgResourceIdentifier(resource)).ToString())
            Return doc.GetElementsByTagName(name).Cast(Of XmlElement)().FirstOrDefault()?.InnerText
        End Function

        ''' <summary>The SDF file of a feature source: the Value of its Parameter named File.</summary>
        Friend Function FileOf(featureSource As MgResourceIdentifier) As String
            Dim doc As New XmlDocument()
            doc.LoadXml(GetResourceContent(featureSource).ToString())
            For Each p As XmlElement In doc.GetElementsByTagName("Parameter")
                If p("Name")?.InnerText = "File" Then Return p("Value").InnerText
            Next
            Throw New MgException("The feature source has no File parameter.")
        End Function
    End Class

    Public Class MgFeatureService
        Inherits MgService

        Friend Function ClassOf(featureSource As MgResourceIdentifier, className As String) As SdfClass
            Dim resources = DirectCast(Autodesk.Gis.Map.Platform.AcMapServiceFactory.GetService(MgServiceType.ResourceService), MgResourceService)
            Return SdfFile.Load(resources.FileOf(featureSource)).FindClass(className)
        End Function

        ''' <summary>The features of the class ("schema:class" or the class) that the query's filter names.</summary>
        Public Function SelectFeatures(featureSource As MgResourceIdentifier, className As String, options As MgFeatureQueryOptions) As MgFeatureReader
            Dim type = ClassOf(featureSource, className)
            Return New MgFeatureReader(New SdfReader(type, type.Matching(options.Filter)))
        End Function

        Public Function GetClassDefinition(featureSource As MgResourceIdentifier, schemaName As String, className As String) As MgClassDefinition
            Return New MgClassDefinition(ClassOf(featureSource, schemaName & ":" & className))
        End Function
    End Class

    Public Class MgFeatureQueryOptions
        Friend Filter As String = ""

        Public Sub SetFilter(filter As String)
            Me.Filter = filter
        End Sub
    End Class

    Public Class MgFeatureReader
        Private ReadOnly _reader As SdfReader

        Friend Sub New(reader As SdfReader)
            _reader = reader
        End Sub

        Public Function ReadNext() As Boolean
            Return _reader.ReadNext()
        End Function

        Public Function GetString(name As String) As String
            Return _reader.GetString(name)
        End Function

        Public Function GetInt32(name As String) As Integer
            Return _reader.GetInt32(name)
        End Function

        ''' <summary>The class's properties, identity first, in schema order.</summary>
        Public Function GetPropertyCount() As Integer
            Return PropertyNames().Count
        End Function

        Public Function GetPropertyName(index As Integer) As String
            Return PropertyNames()(index)
        End Function

        Private Function PropertyNames() As List(Of String)
            Return _reader.Type.Properties.Select(Function(p) p.Name).ToList()
        End Function

        ''' <summary>
        ''' This does nothing here, so the reader stays usable after Close; the public reader
        ''' releases its underlying resources when it is closed.
        ''' </summary>
        Public Sub Close()
        End Sub
    End Class

    Public Class MgPropertyDefinition
        Public ReadOnly Property Name As String

        Friend Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class MgGeometricPropertyDefinition
        Inherits MgPropertyDefinition

        Public ReadOnly Property GeometryTypes As Integer

        Friend Sub New(name As String, geometryTypes As Integer)
            MyBase.New(name)
            Me.GeometryTypes = geometryTypes
        End Sub
    End Class

    Public Class MgPropertyDefinitionCollection
        Inherits Collections.ObjectModel.Collection(Of MgPropertyDefinition)

        ''' <summary>Raises for an unknown name.</summary>
        Public Function GetItem(name As String) As MgPropertyDefinition
            Dim found = Items.FirstOrDefault(Function(p) p.Name = name)
            If found Is Nothing Then Throw New MgException("Property not found: " & name)
            Return found
        End Function
    End Class

    Public Class MgClassDefinition
        Private ReadOnly _type As SdfClass

        Friend Sub New(type As SdfClass)
            _type = type
        End Sub

        Public ReadOnly Property DefaultGeometryPropertyName As String
            Get
                Return _type.Geometry
            End Get
        End Property

        Public Function GetProperties() As MgPropertyDefinitionCollection
            Dim list As New MgPropertyDefinitionCollection()
            For Each p In _type.Properties
                list.Add(If(p.Type = "Geometry", New MgGeometricPropertyDefinition(p.Name, p.GeometryTypes), New MgPropertyDefinition(p.Name)))
            Next
            Return list
        End Function
    End Class

    ''' <summary>A colour as its ARGB hex text.</summary>
    Public Class MgColor
        Public ReadOnly Property Color As String

        Public Sub New(color As String)
            Me.Color = color
        End Sub
    End Class

    ''' <summary>A layer of a map: a feature class of a feature source, by its layer definition.</summary>
    Public Class MgLayerBase
        Public Property Name As String
        Friend FeatureSourceId As String
        Friend FeatureClassName As String
        Friend Group As MgLayerGroup

        Public Sub SetName(name As String)
            Me.Name = name
        End Sub

        Public Function GetFeatureSourceId() As String
            Return FeatureSourceId
        End Function

        ''' <summary>"schema:class", as the layer definition's FeatureName gives it.</summary>
        Public Function GetFeatureClassName() As String
            Return FeatureClassName
        End Function

        Public Function GetGroup() As MgLayerGroup
            Return Group
        End Function

        Public Sub SetGroup(group As MgLayerGroup)
            Me.Group = group
        End Sub
    End Class

    Public Class MgLayerGroup
        Public Property Name As String

        Public Sub New(name As String)
            Me.Name = name
        End Sub

        Public Function GetName() As String
            Return Name
        End Function
    End Class

    ''' <summary>A map's layers; a layer added to the map shows its features in the drawing.</summary>
    Public Class MgLayerCollection
        Inherits Collections.ObjectModel.Collection(Of MgLayerBase)

        Public Function GetCount() As Integer
            Return Count
        End Function

        ''' <summary>Raises for an unknown name.</summary>
        Public Function GetItem(name As String) As MgLayerBase
            Dim found = Items.FirstOrDefault(Function(l) l.Name = name)
            If found Is Nothing Then Throw New MgException("Layer not found: " & name)
            Return found
        End Function

        Protected Overrides Sub InsertItem(index As Integer, item As MgLayerBase)
            MyBase.InsertItem(index, item)
            Autodesk.Gis.Map.Platform.AcMapMap.GetCurrentMap().ShowFeatures()
        End Sub
    End Class

    Public Class MgLayerGroupCollection
        Inherits Collections.ObjectModel.Collection(Of MgLayerGroup)

        Public Function GetCount() As Integer
            Return Count
        End Function

        Public Function GetItem(index As Integer) As MgLayerGroup
            Return Items(index)
        End Function
    End Class

    ''' <summary>Selected features, each as its layer and identity value.</summary>
    Public Class MgSelectionBase
        Friend ReadOnly Features As New List(Of Autodesk.Gis.Map.Platform.FeatureEntity)

        ''' <summary>"id=N" for each selected feature of the layer, joined by OR; "" for none.</summary>
        Public Function GenerateFilter(layer As MgLayerBase, className As String) As String
            Dim identity = New MgFeatureService().ClassOf(New MgResourceIdentifier(layer.FeatureSourceId), className).Identity
            Return String.Join(" OR ", Features.Where(Function(f) f.LayerName = layer.Name).Select(Function(f) identity & "=" & f.FeatureId))
        End Function
    End Class
End Namespace
