' Registers an SDF file as a MapGuide feature source resource and builds vector layers over two of
' its classes in the current AutoCAD Map map. ConnectToSdfFile turns the file path into
' FeatureSource XML, saves a copy to the support folder and stores it in the resource service.
' AddAllToMap then calls AddToMap once per class; each call reads the class's geometry type,
' builds a LayerDefinition through CreateLayerDefinitionObject and the MakeDefaultStyle family,
' stores it, and attaches the layer to a group. CFName must be set before these calls, because it
' names the feature source, both classes and the layer group. GetColor keeps per-geometry color
' counters in module fields, so successive layers get different colors.
Imports System
Imports System.ComponentModel
Imports System.IO
Imports System.Xml

Imports OSGeo.MapGuide
Imports Autodesk.Gis.Map.Platform
Imports GBoringConv.LayerDefinition
Imports GBoringConv.FeatureSource
Imports OSGeo.FDO.Common

Public Module Connection
       Public CFName As String

       ''' <summary>
       ''' Running colors for surface, point and curve layers. GetColor returns the current value
       ''' and then advances it, so these fields change across calls for the life of the process.
       ''' </summary>
       Public _polygonColor As Int32 = -282790
       Public _pointColor As Int32 = -2969
       Public _curveColor As Int32 = 268402688
       ''' <summary>
       ''' Step added to a color counter each time GetColor hands that color out.
       ''' </summary>
       Public _delta As Int32 = &H208040

       '簡易テスト用
       Public Function ConnectToSdfFile(ByVal libraryPath As String, _
           ByVal dataFileRelativePath As String, ByVal sw As Boolean) As OSGeo.MapGuide.MgResourceIdentifier
           ' The full path is libraryPath and dataFileRelativePath joined with no separator, so
           ' libraryPath must already end with one.
           Dim fileInfo As New FileInfo(libraryPath + dataFileRelativePath)
           If Not fileInfo.Exists Then
               Throw New FileNotFoundException( _
                   String.Format("The specified file {0} doesn't exist.", fileInfo.FullName))
           End If
           ' The extension comparison ignores case, so ".SDF" passes as well; the same test is
           ' repeated in CreateSdfFeatureSourceDefinition.
           If String.Compare(fileInfo.Extension, ".sdf", True) <> 0 Then
               Throw New InvalidOperationException("Only SDF files are supported.")
           End If
           Dim featureSourceXml As String = CreateSdfFeatureSourceDefinition(libraryPath + dataFileRelativePath, sw)
           ' PopulateFeatureSourceName builds the id from CFName, so any two files loaded while
           ' CFName is unchanged get the same resource id, and the second SetResource replaces the
           ' first.
           Dim featureSourceId As New MgResourceIdentifier( _
               PopulateFeatureSourceName(dataFileRelativePath))
           'Save the feature source id
           Dim featureBytes As Byte() = Nothing

           '帳票用2007/08/30追加
           Dim strPath As String
           strPath = Set_BaseMap.GetSupportPath
           ' With no support folder the method shows a message and returns Nothing before anything
           ' is saved or registered, so callers must test for Nothing instead of relying on an
           ' exception.
           If strPath = "" Then
               MsgBox("Autodeskサポートフォルダが見つかりません。", MsgBoxStyle.Exclamation, "ファイルエラー")
               Return Nothing
           End If
           ' A copy of the XML is written to disk before the resource is stored; SaveXml catches
           ' its own errors, so a failed write does not stop the registration below.
           SaveXml(strPath + featureSourceId.Name + ".FeatureSource", featureSourceXml)

           featureBytes = StringToBytes(featureSourceXml)
           Dim mfCoreBuff As MgByteSource = New MgByteSource(featureBytes, featureBytes.Length)
           Dim resourceService As MgResourceService = CType(Autodesk.Gis.Map.Platform.AcMapServiceFactory.GetService(MgServiceType.ResourceService), MgResourceService)
           ' Stores the XML under featureSourceId in the resource service; AddToMap later reads
           ' this resource through the feature service, so this call must come first.
           resourceService.SetResource(featureSourceId, mfCoreBuff.GetReader, Nothing)

           Return featureSourceId
       End Function

       Public Function CreateSdfFeatureSourceDefinition(ByVal fileName As String, _
           ByVal sw As Boolean) As String
           ' Builds FeatureSource XML for the SDF provider, with a File parameter holding the full
           ' path and a ReadOnly parameter set from sw ("True" or "False").
           Dim parameters(1) As NameValuePairType
           Dim fileInfo As New FileInfo(fileName)
           Dim fs As New FeatureSourceType
           If String.Compare(fileInfo.Extension, ".sdf", True) = 0 Then
               fs.Provider = "OSGeo.SDF.3.4"
               Dim readonlyParam As New NameValuePairType
               readonlyParam.Name = "ReadOnly"
               readonlyParam.Value = sw.ToString
               Dim fileParam As New NameValuePairType
               fileParam.Name = "File"
               fileParam.Value = fileName
               fs.Parameter = New NameValuePairType() {fileParam, readonlyParam}
           Else
               ' Any other extension breaks into an attached debugger and then throws
               ' NotSupportedException, so no XML is returned.
               Debugger.Break()

               Throw New NotSupportedException("Not supported file type: " + fileInfo.Extension)
           End If
           ' XmlSerializer writes the FeatureSourceType object as XML text; StringWriter yields
           ' the whole document as one string for the caller.
           Using writer As New StringWriter()
               Dim ser As New Xml.Serialization.XmlSerializer(fs.GetType)
               ser.Serialize(writer, fs)
               Return writer.ToString
           End Using
       End Function

       Public Function PopulateFeatureSourceName(ByVal relativePath As String) As String
           Dim trimChars() As Char = New Char(2) {}
           Dim fileInfo As New FileInfo(relativePath)
           trimChars(0) = "."c
           trimChars(1) = "\"c
           trimChars(2) = "/"c

           ' Leading '.', '\' and '/' characters are stripped, so "./data/x.sdf" becomes
           ' "data/x.sdf" before NormalizeResourceName turns it into "data\x.sdf".
           relativePath = relativePath.TrimStart(trimChars)
           relativePath = NormalizeResourceName(relativePath)

           Return "Library://" + CFName + ".FeatureSource"
       End Function

       Public Function NormalizeResourceName(ByVal resourceName As String) As String
           Return resourceName.Replace("/", "\")
       End Function

       Public Function StringToBytes(ByVal buffer As String) As Byte()
           ' Encodes the string as UTF-16 and converts those bytes to UTF-8, which gives the same
           ' bytes as encoding it straight to UTF-8; MgByteSource receives these bytes.
           Dim bytes() As Byte = Text.Encoding.Unicode.GetBytes(buffer)
           bytes = Text.Encoding.Convert(Text.Encoding.Unicode, Text.Encoding.UTF8, bytes)
           Return bytes
       End Function

       ''' <summary>
       ''' Writes the XML string to fileName as indented UTF-8 with four-space indentation after
       ''' parsing it into an XmlDocument, so malformed XML fails at Load.
       ''' </summary>
       Public Sub SaveXml(ByVal fileName As String, ByVal xml As String)
           Try
               Dim reader As XmlReader = System.Xml.XmlReader.Create(New StringReader(xml))
               Dim doc As New XmlDocument
               doc.Load(reader)
               ' writer is declared As Object, so the Formatting, Indentation and IndentChar
               ' assignments are resolved by late binding against XmlTextWriter at run time.
               Using writer As Object = New XmlTextWriter(fileName, System.Text.Encoding.UTF8)
                   writer.Formatting = Formatting.Indented
                   writer.Indentation = 4
                   writer.IndentChar = " "
                   doc.Save(writer)
               End Using
               ' The reader is closed only on success; any exception skips this line and is
               ' reported through Trace only, so the caller never sees the failure.
               reader.Close()
           Catch ex As Exception
               'エラーログの出力
               Trace.WriteLine(ex.Message)
           End Try
       End Sub

       ''' <summary>
       ''' Adds layers for the two classes "ボーリング情報_" + CFName and "電子納品情報_" + CFName from schema
       ''' "スキーマ1", both grouped under CFName, and returns the ids of the layer definitions that
       ''' were created.
       ''' </summary>
       Public Function AddAllToMap(ByVal featureSourceId As MgResourceIdentifier) As MgStringCollection
           Dim layersOnMap As New MgStringCollection
           Dim featService As MgFeatureService = CType(AcMapServiceFactory.GetService(MgServiceType.FeatureService),  _
               MgFeatureService)
           Dim map As AcMapMap = AcMapMap.GetCurrentMap()
           Dim cls As String = "ボーリング情報_" + CFName
           Dim layerAddedResult As MgResourceIdentifier = AddToMap(featureSourceId, "スキーマ1", cls, CFName)
           ' AddToMap returns Nothing when the support folder is missing, so only successful ids
           ' are collected and the result can hold zero, one or two entries.
           If Not IsNothing(layerAddedResult) Then
               layersOnMap.Add(layerAddedResult.ToString)
           End If

           cls = "電子納品情報_" + CFName
           layerAddedResult = AddToMap(featureSourceId, "スキーマ1", cls, CFName)
           If Not IsNothing(layerAddedResult) Then
               layersOnMap.Add(layerAddedResult.ToString)
           End If

           Return layersOnMap
       End Function

       ''' <summary>
       ''' Builds and stores a layer definition for one feature class next to the feature source,
       ''' puts the layer in the current map unless a same-named layer already exists in the same
       ''' group, and attaches it to the named group.
       ''' </summary>
       Public Function AddToMap(ByVal featureSourceId As MgResourceIdentifier, _
           ByVal schemaName As String, ByVal className As String, ByVal groupName As String) As MgResourceIdentifier
           Dim resourceService As MgResourceService = CType(AcMapServiceFactory.GetService(MgServiceType.ResourceService), MgResourceService)
           Dim map As AcMapMap = AcMapMap.GetCurrentMap()
           '↓編集↓
           Dim featureName As String = featureSourceId.ToString
           Dim i As Integer = featureName.LastIndexOf("/")
           Dim libraryPath As String = featureName.Substring(0, i + 1)
           '↑編集↑
           ' Get the layer name.
           Dim layerName As String = PopulateUniqueLayerName(map, className)
           '↓編集↓
           Dim layerDefResourceId As String = libraryPath + layerName + ".LayerDefinition"
           '↑編集↑
           Dim layerDefResourceIdentifier As MgResourceIdentifier = New MgResourceIdentifier(layerDefResourceId)

           Dim layerDefXml As String = Nothing
           Dim geomPropName As String = "ジオメトリ"
           ' The class's geometry type picks both the style shape and the color counter that
           ' GetColor advances.
           Dim geomType As Integer = GetGeometricType(featureSourceId, schemaName, className)

           layerDefXml = CreateLayerDefinitionXml(layerDefResourceId, featureSourceId, schemaName, className, geomPropName, geomType)

           '帳票用2007/08/30追加
           Dim strPath As String
           Dim featureBytes As Byte() = Nothing
           strPath = Set_BaseMap.GetSupportPath
           ' As in ConnectToSdfFile, a missing support folder ends the call with Nothing before
           ' the layer definition is stored or added.
           If strPath = "" Then
               MsgBox("Autodeskサポートフォルダが見つかりません。", MsgBoxStyle.Exclamation, "ファイルエラー")
               Return Nothing
           End If
           SaveXml(strPath + "\" + layerDefResourceIdentifier.Name + ".layer", layerDefXml)

           featureBytes = StringToBytes(layerDefXml)
           Dim mfCoreBuff As MgByteSource = New MgByteSource(featureBytes, featureBytes.Length)
           ' The layer definition resource must exist before AcMapLayer.Create, which builds the
           ' layer from this id.
           resourceService.SetResource(layerDefResourceIdentifier, mfCoreBuff.GetReader, Nothing)

           Dim layer As MgLayerBase = AcMapLayer.Create(layerDefResourceIdentifier, resourceService)

           layer.SetName(layerName)
           layer.Name = layerName

           ' The layer is now defined so we can add it to the map
           Dim layers As MgLayerCollection = map.GetLayers()

           '既に存在してないかチェック
           Dim isLayer As Boolean = False
           ' Scans every existing layer; a match needs a non-null group whose name equals
           ' groupName and a layer name equal to layerName, so the same class can appear once per
           ' group.
           For i = 0 To layers.GetCount - 1
               If Not IsNothing(layers.Item(i).GetGroup) AndAlso layers.Item(i).GetGroup.Name = groupName AndAlso layers.Item(i).Name = layerName Then
                   isLayer = True
               End If
           Next

           '既に存在しない場合レイヤを追加
           If isLayer = False Then
               ' When a match is found the new layer object is not added, but the group assignment
               ' below still runs on it.
               layers.Add(layer)
           End If

           ' Add default layer group
           If (Not String.IsNullOrEmpty(groupName)) Then
               Dim layerGroups As MgLayerGroupCollection = map.GetLayerGroups()
               Dim created As Boolean = False
               Dim group As MgLayerGroup = Nothing

               ' Looks for an existing group with this exact name so repeated calls share one
               ' group instead of creating duplicates.
               For i = 0 To layerGroups.GetCount() - 1
                   group = layerGroups.GetItem(i)
                   If (groupName = group.GetName()) Then
                       created = True
                       Exit For
                   End If
               Next

               If (Not created) Then
                   group = New AcMapLayerGroup(groupName)
                   map.GetLayerGroups().Add(group)
               End If

               ' Assigns the layer to the found or newly created group.
               layer.SetGroup(group)
           End If

           Return layerDefResourceIdentifier
       End Function

       ''' <summary>
       ''' Collects the names of all map layers and returns defaultName unchanged, so AddToMap names
       ''' the layer after the class.
       ''' </summary>
       Public Function PopulateUniqueLayerName(ByVal map As AcMapMap, ByVal defaultName As String) As String
           Dim layerNames As New MgStringCollection()
           For Each layer As MgLayerBase In map.GetLayers()
               layerNames.Add(layer.Name)
           Next

           Dim returnName As String = defaultName

           Return returnName
       End Function

       ''' <summary>
       ''' Asks the feature service for the class definition and returns its default geometry
       ''' property name; GetGeometricType uses this name to find the geometry property.
       ''' </summary>
       Public Function GetDefaultGeometryPropertyName(ByVal featureSourceId As MgResourceIdentifier, ByVal schemaName As String, ByVal className As String) As String
           Dim geomPropName As String
           Dim featService As MgFeatureService = CType(AcMapServiceFactory.GetService(MgServiceType.FeatureService), MgFeatureService)
           Dim clsDef As MgClassDefinition = featService.GetClassDefinition(featureSourceId, schemaName, className)
           geomPropName = clsDef.DefaultGeometryPropertyName
           Return geomPropName
       End Function

       ''' <summary>
       ''' Builds XML for a grid layer: one scale range whose color rule reads band "1", with
       ''' rebuild factor 1.0. The second entry of each two-slot array stays Nothing.
       ''' </summary>
       Public Function CreateRasterLayerDefinitionXml(ByVal featureSourceId As MgResourceIdentifier, ByVal featureName As String) As String
           Dim layerDefinition As New LayerDefinition.LayerDefinitionType
           Dim gridLayerDefinition As New LayerDefinition.GridLayerDefinitionType()
           layerDefinition.Item = gridLayerDefinition
           gridLayerDefinition.ResourceId = featureSourceId.ToString()
           gridLayerDefinition.FeatureName = featureName
           gridLayerDefinition.Geometry = "ジオメトリ"
           gridLayerDefinition.GridScaleRange = New GridScaleRangeType(1) {New GridScaleRangeType(), Nothing}


           gridLayerDefinition.GridScaleRange(0) = New GridScaleRangeType()
           gridLayerDefinition.GridScaleRange(0).ColorStyle() = New GridColorStylizationType
           gridLayerDefinition.GridScaleRange(0).ColorStyle.ColorRule = New GridColorRuleType(1) {New GridColorRuleType(), Nothing}
           gridLayerDefinition.GridScaleRange(0).ColorStyle.ColorRule(0) = New GridColorRuleType()
           gridLayerDefinition.GridScaleRange(0).ColorStyle.ColorRule(0).LegendLabel = ""
           gridLayerDefinition.GridScaleRange(0).ColorStyle.ColorRule(0).Color = New GridColorType()
           gridLayerDefinition.GridScaleRange(0).ColorStyle.ColorRule(0).Color.ItemElementName = ItemChoiceType.Band
           gridLayerDefinition.GridScaleRange(0).ColorStyle.ColorRule(0).Color.Item = "1"
           gridLayerDefinition.GridScaleRange(0).RebuildFactor = 1.0#

           Using writer As New StringWriter()
               Dim ser As New Xml.Serialization.XmlSerializer(layerDefinition.GetType)
               ser.Serialize(writer, layerDefinition)
               Return writer.ToString
           End Using

       End Function

       ''' <summary>
       ''' Looks up the default geometry property of the class and returns its GeometryTypes value;
       ''' the cast fails if that property is not a geometric property definition.
       ''' </summary>
       Public Function GetGeometricType(ByVal featureSourceId As MgResourceIdentifier, ByVal schemaName As String, ByVal className As String) As Integer
           Dim geometricType As Integer
           Dim featService As MgFeatureService = CType(AcMapServiceFactory.GetService(MgServiceType.FeatureService), MgFeatureService)
           Dim clsDef As MgClassDefinition = featService.GetClassDefinition(featureSourceId, schemaName, className)
           Dim props As MgPropertyDefinitionCollection = clsDef.GetProperties
           Dim geomProp As MgGeometricPropertyDefinition = CType(props.GetItem(GetDefaultGeometryPropertyName(featureSourceId, schemaName, className)), MgGeometricPropertyDefinition)

           geometricType = geomProp.GeometryTypes

           Return geometricType
       End Function

       Public Function CreateLayerDefinitionXml(ByVal layerDefName As String, ByVal featureSourceId As MgResourceIdentifier, _
               ByVal schemaName As String, ByVal className As String, _
               ByVal geometryName As String, ByVal geometricType As Integer) As String

           Dim layerDefinition As LayerDefinition.LayerDefinition = CreateLayerDefinitionObject( _
               layerDefName, featureSourceId, schemaName, className, geometryName, geometricType)

           Using writer As New StringWriter()
               Dim ser As New Xml.Serialization.XmlSerializer(layerDefinition.GetType)
               ser.Serialize(writer, layerDefinition)
               Return writer.ToString
           End Using

       End Function

       Public Function CreateLayerDefinitionObject( _
           ByVal layerDefName As String, ByVal featureSourceId As MgResourceIdentifier, ByVal schemaName As String, _
           ByVal className As String, ByVal geometryName As String, ByVal geometricType As Integer) As LayerDefinition.LayerDefinition

           ' The color string from GetColor is wrapped in an MgColor and read back through its
           ' Color property by the style builders.
           Dim vLayerDef As LayerDefinition.VectorLayerDefinitionType = MakeDefaultStyle(geometricType, New MgColor(GetColor(geometricType)))
           vLayerDef.ResourceId = featureSourceId.ToString()
           ' FeatureName takes the form "schema:class", for example "スキーマ1:ボーリング情報_A".
           vLayerDef.FeatureName = schemaName + ":" + className
           vLayerDef.Geometry = geometryName

           Dim layerDef As New LayerDefinition.LayerDefinition
           layerDef.Item = vLayerDef
           layerDef.version = "1.0.0"

           Return layerDef
       End Function

       ''' <summary>
       ''' Returns the current color for the geometry type as an uppercase hex string and advances
       ''' that type's counter by _delta; Or with &amp;HFF000000 then sets the counter's top byte to
       ''' FF.
       ''' </summary>
       Public Function GetColor(ByVal geometricType As Integer) As String
           Dim color As Integer = 0

           Select Case geometricType
               ' Once a counter has been Or'ed with &HFF000000 it is negative, so adding the
               ' positive _delta cannot overflow Int32.
               Case OSGeo.FDO.Common.GeometricType.GeometricType_Point
                   color = _pointColor
                   _pointColor += _delta
                   _pointColor = _pointColor Or &HFF000000

               Case OSGeo.FDO.Common.GeometricType.GeometricType_Curve
                   color = _curveColor
                   _curveColor += _delta
                   _curveColor = _curveColor Or &HFF000000

               Case OSGeo.FDO.Common.GeometricType.GeometricType_Surface
                   color = _polygonColor
                   _polygonColor += _delta
                   _polygonColor = _polygonColor Or &HFF000000

               ' A solid breaks into an attached debugger and leaves color at 0, so the result is
               ' "A0000000", and no counter moves.
               Case OSGeo.FDO.Common.GeometricType.GeometricType_Solid
                   Debugger.Break()

               ' Any other value, including one that matches none of the single types, uses and
               ' advances the surface counter.
               Case Else
                   ' Treat other types as Multi-Geometry
                   color = _polygonColor
                   _polygonColor += _delta
                   _polygonColor = _polygonColor Or &HFF000000
           End Select

           ' Stylize the feature transparency if necessary
           color = color Or &HA0000000
           color = color And &HA0FFFFFF

           Dim result As String = color.ToString("X")
           Return result
       End Function

       ''' <summary>
       ''' Picks a style builder from the geometry type; solids break into the debugger and then
       ''' share the multi-geometry style with every unmatched value.
       ''' </summary>
       Private Function MakeDefaultStyle(ByVal geometricType As Integer, ByVal defaultColor As MgColor) As LayerDefinition.VectorLayerDefinitionType
           Dim vectorLayerDef As LayerDefinition.VectorLayerDefinitionType = Nothing

           Select Case geometricType
               Case OSGeo.FDO.Common.GeometricType.GeometricType_Point
                   'FdoGeometricType_Point:
                   vectorLayerDef = MakeDefaultStyleForPoint(defaultColor)
               Case OSGeo.FDO.Common.GeometricType.GeometricType_Curve
                   'FdoGeometricType_Curve:
                   vectorLayerDef = MakeDefaultStyleForCurve(defaultColor)
               Case OSGeo.FDO.Common.GeometricType.GeometricType_Surface
                   'FdoGeometricType_Surface:
                   vectorLayerDef = MakeDefaultStyleForSurface(defaultColor)
               Case OSGeo.FDO.Common.GeometricType.GeometricType_Solid
                   'FdoGeometricType_Solid:
                   Debugger.Break()
                   vectorLayerDef = MakeDefaultStyleForMultiGeometry(defaultColor)

               Case Else
                   vectorLayerDef = MakeDefaultStyleForMultiGeometry(defaultColor)
           End Select
           Return vectorLayerDef
       End Function

       ' Statically constructs a "hard coded" layer definition for a point
       ' with reasonable default properties.
       Private Function MakeDefaultStyleForPoint(ByVal defaultColor As MgColor) As LayerDefinition.VectorLayerDefinitionType
           ' Each point becomes a 0.3 centimeter square mark filled with defaultColor and edged in
           ' black.
           Dim fill As New LayerDefinition.FillType
           fill.FillPattern = "Solid"
           fill.ForegroundColor = defaultColor.Color
           fill.BackgroundColor = "FF000000"
           Dim stroke As New LayerDefinition.StrokeType
           stroke.LineStyle = "Solid"
           stroke.Thickness = "0.0"
           stroke.Color = "FF000000"
           stroke.Unit = LayerDefinition.LengthUnitType.Centimeters
           Dim maSymbol As New LayerDefinition.MarkSymbolType()
           maSymbol.Unit = LayerDefinition.LengthUnitType.Centimeters
           maSymbol.SizeContext = LayerDefinition.SizeContextType.DeviceUnits
           maSymbol.SizeX = "0.3"
           maSymbol.SizeY = "0.3"
           maSymbol.Rotation = "0"
           maSymbol.Shape = LayerDefinition.ShapeType.Square
           maSymbol.Fill = fill
           maSymbol.Edge = stroke
           Dim pointSym As New LayerDefinition.PointSymbolization2DType()
           pointSym.Item = maSymbol

           Dim pointRule As New LayerDefinition.PointRuleType()
           pointRule.LegendLabel = ""
           pointRule.Item = pointSym

           Dim pointTypeStyle As New LayerDefinition.PointTypeStyleType

           pointTypeStyle.DisplayAsText = False
           pointTypeStyle.AllowOverpost = False
           pointTypeStyle.PointRule = New LayerDefinition.PointRuleType() {pointRule}
           Dim vectorScaleRange As New LayerDefinition.VectorScaleRangeType
           ' Items has two slots; only slot 0 ends up holding pointTypeStyle, and the placeholder
           ' created on the next line is replaced by SetValue.
           vectorScaleRange.Items = New Object(1) {}
           vectorScaleRange.Items(0) = New LayerDefinition.PointTypeStyleType()
           vectorScaleRange.Items.SetValue(pointTypeStyle, 0)

           Dim vectorLayerDef As New LayerDefinition.VectorLayerDefinitionType
           ' The scale range array also has two slots, with only the first filled, so slot 1 stays
           ' Nothing.
           vectorLayerDef.VectorScaleRange = New LayerDefinition.VectorScaleRangeType(1) {}
           vectorLayerDef.VectorScaleRange(0) = New LayerDefinition.VectorScaleRangeType()
           vectorLayerDef.VectorScaleRange.SetValue(vectorScaleRange, 0)

           Return vectorLayerDef

       End Function

       ' Statically constructs a "hard coded" layer definition for a curve
       ' with reasonable default properties.
       Private Function MakeDefaultStyleForCurve(ByVal defaultColor As MgColor) As LayerDefinition.VectorLayerDefinitionType
           ' Curves are drawn with a solid stroke in defaultColor.
           Dim stroke As New LayerDefinition.StrokeType
           stroke.LineStyle = "Solid"
           stroke.Thickness = "0.0"
           stroke.Color = defaultColor.Color
           stroke.Unit = LayerDefinition.LengthUnitType.Centimeters
           Dim lineRule As New LayerDefinition.LineRuleType()
           lineRule.Items = New LayerDefinition.StrokeType() {stroke}
           lineRule.Filter = ""
           Dim lineTypeStyle As New LayerDefinition.LineTypeStyleType
           lineTypeStyle.LineRule = New LayerDefinition.LineRuleType() {lineRule}

           Dim vectorScaleRange As New LayerDefinition.VectorScaleRangeType()
           ' One slot only; the LineRuleType placeholder is replaced by the LineTypeStyleType on
           ' the following line.
           vectorScaleRange.Items = New Object(0) {}
           vectorScaleRange.Items(0) = New LayerDefinition.LineRuleType()
           vectorScaleRange.Items.SetValue(lineTypeStyle, 0)
           ' Scale limits from 0 to Double.MaxValue make the style apply at every scale.
           vectorScaleRange.MinScale = 0
           vectorScaleRange.MaxScale = Double.MaxValue

           Dim vectorLayerDef As New LayerDefinition.VectorLayerDefinitionType()
           vectorLayerDef.VectorScaleRange = New LayerDefinition.VectorScaleRangeType(0) {}
           vectorLayerDef.VectorScaleRange(0) = New LayerDefinition.VectorScaleRangeType()
           vectorLayerDef.VectorScaleRange.SetValue(vectorScaleRange, 0)

           Return vectorLayerDef
       End Function

       ' Statically constructs a "hard coded" layer definition for a surface
       ' with reasonable default properties.
       Private Function MakeDefaultStyleForSurface(ByVal defaultColor As MgColor) As LayerDefinition.VectorLayerDefinitionType
           ' Surfaces use a solid fill in defaultColor with a black outline, inside a single scale
           ' range with no scale limits set.
           Dim fill As New LayerDefinition.FillType
           fill.FillPattern = "Solid"
           fill.ForegroundColor = defaultColor.Color
           fill.BackgroundColor = "FF000000"
           Dim stroke As New LayerDefinition.StrokeType
           stroke.LineStyle = "Solid"
           stroke.Thickness = "0.0"
           stroke.Color = "FF000000"
           stroke.Unit = LayerDefinition.LengthUnitType.Centimeters

           Dim area As New LayerDefinition.AreaSymbolizationFillType()
           area.Fill = fill
           area.Stroke = stroke
           Dim areaRule As New LayerDefinition.AreaRuleType()
           areaRule.Item = area
           areaRule.LegendLabel = ""
           Dim areaTypeStyle As New LayerDefinition.AreaTypeStyleType1
           areaTypeStyle.AreaRule = New LayerDefinition.AreaRuleType() {areaRule}

           Dim vectorScaleRange As New LayerDefinition.VectorScaleRangeType
           vectorScaleRange.Items = New Object(0) {}
           vectorScaleRange.Items.SetValue(areaTypeStyle, 0)

           Dim vectorLayerDef As New LayerDefinition.VectorLayerDefinitionType()
           vectorLayerDef.VectorScaleRange = New LayerDefinition.VectorScaleRangeType(0) {}
           vectorLayerDef.VectorScaleRange.SetValue(vectorScaleRange, 0)
           Return vectorLayerDef
       End Function

       ' Statically constructs a "hard coded" layer definition for a feature
       ' with reasonable default properties.
       Private Function MakeDefaultStyleForMultiGeometry(ByVal defaultColor As MgColor) As LayerDefinition.VectorLayerDefinitionType
           ' The multi-geometry style combines a line rule, an area rule and a point rule, all in
           ' defaultColor, so features of any geometry in the class get drawn.
           Dim stroke As New LayerDefinition.StrokeType
           stroke.LineStyle = "Solid"
           stroke.Thickness = "0.0"
           stroke.Color = defaultColor.Color
           stroke.Unit = LengthUnitType.Centimeters


           Dim lineRule As New LayerDefinition.LineRuleType()
           lineRule.Items = New LayerDefinition.StrokeType() {stroke}
           lineRule.Filter = ""

           Dim fill As New LayerDefinition.FillType
           fill.FillPattern = "Solid"
           fill.ForegroundColor = defaultColor.Color
           fill.BackgroundColor = "FF000000"
           Dim surfaceStroke As New LayerDefinition.StrokeType
           surfaceStroke.LineStyle = "Solid"
           surfaceStroke.Thickness = "0.0"
           surfaceStroke.Color = "FF000000"
           surfaceStroke.Unit = LengthUnitType.Centimeters

           Dim areaSym As New LayerDefinition.AreaSymbolizationFillType
           areaSym.Fill = fill
           areaSym.Stroke = surfaceStroke
           Dim areaRule As New LayerDefinition.AreaRuleType()
           areaRule.Item = areaSym
           areaRule.LegendLabel = ""

           ' Symbology for point geometries
           Dim fill2 As New LayerDefinition.FillType
           fill2.FillPattern = "Solid"
           fill2.ForegroundColor = defaultColor.Color
           fill2.BackgroundColor = "FF000000"
           Dim stroke2 As New LayerDefinition.StrokeType
           stroke2.LineStyle = "Solid"
           stroke2.Thickness = "0.0"
           stroke2.Color = "FF000000"
           stroke2.Unit = LengthUnitType.Centimeters
           Dim maSymbol As New LayerDefinition.MarkSymbolType()
           maSymbol.Unit = LengthUnitType.Centimeters
           maSymbol.SizeContext = SizeContextType.DeviceUnits
           maSymbol.SizeX = "0.3"
           maSymbol.SizeY = "0.3"
           maSymbol.Rotation = "0"
           maSymbol.Shape = ShapeType.Square
           maSymbol.Fill = fill2
           maSymbol.Edge = stroke2
           Dim pointSym As New LayerDefinition.PointSymbolization2DType()
           pointSym.Item = maSymbol

           Dim pointRule As New LayerDefinition.PointRuleType()
           pointRule.LegendLabel = ""
           pointRule.Item = pointSym

           Dim pointTypeStyle As New LayerDefinition.PointTypeStyleType
           pointTypeStyle.DisplayAsText = False
           pointTypeStyle.AllowOverpost = False
           pointTypeStyle.PointRule = New LayerDefinition.PointRuleType() {pointRule}
           Dim lineTypeStyle As New LayerDefinition.LineTypeStyleType
           lineTypeStyle.LineRule = New LayerDefinition.LineRuleType() {lineRule}
           Dim areaTypeStyle As New LayerDefinition.AreaTypeStyleType1
           areaTypeStyle.AreaRule = New LayerDefinition.AreaRuleType() {areaRule}

           Dim vectorScaleRange As New LayerDefinition.VectorScaleRangeType()
           ' Four slots: line style in 0, area style in 1, point style in 2, and slot 3 stays
           ' Nothing; the placeholder in slot 0 is replaced by SetValue.
           vectorScaleRange.Items = New Object(3) {}
           vectorScaleRange.Items(0) = New Object()
           vectorScaleRange.Items.SetValue(lineTypeStyle, 0)
           vectorScaleRange.Items.SetValue(areaTypeStyle, 1)
           vectorScaleRange.Items(2) = pointTypeStyle
           vectorScaleRange.MinScale = 0
           vectorScaleRange.MaxScale = Double.MaxValue

           Dim layerDefinition As New LayerDefinition.VectorLayerDefinitionType()
           ' Two slots, with only the first holding the scale range built above.
           layerDefinition.VectorScaleRange = New LayerDefinition.VectorScaleRangeType(1) {}
           layerDefinition.VectorScaleRange(0) = New LayerDefinition.VectorScaleRangeType()
           layerDefinition.VectorScaleRange.SetValue(vectorScaleRange, 0)
           Return layerDefinition
       End Function

   End Module

''' <summary>
''' Writes a message and a line break to the command line of the active AutoCAD document's editor;
''' this needs an open active document.
''' </summary>
Public Class Response
	Public Shared Sub Write(ByVal msg As String)
		Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage(msg + vbCrLf)
	End Sub
End Class
