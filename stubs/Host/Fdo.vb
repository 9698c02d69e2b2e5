' Stand-in for the host's FDO API, OSGeo.FDO.* (not the host's own code). Its one provider, SDF,
' keeps a data store's schemas and features in the file at the connection's File path, as XML
' (SdfFile below); identity properties marked auto-generated get the next id of their class.
Imports System.Xml.Serialization
Imports OSGeo.FDO.Commands
Imports OSGeo.FDO.Commands.DataStore
Imports OSGeo.FDO.Commands.Feature
Imports OSGeo.FDO.Commands.Schema
Imports OSGeo.FDO.Connections
Imports OSGeo.FDO.Expression

Namespace OSGeo.FDO
    Public Interface IConnectionManager
        Function CreateConnection(providerName As String) As IConnection
    End Interface
End Namespace

Namespace OSGeo.FDO.ClientServices
    Public NotInheritable Class FeatureAccessManager
        Private Sub New()
        End Sub

        Public Shared Function GetConnectionManager() As IConnectionManager
            Return New ConnectionManager()
        End Function

        Private Class ConnectionManager
            Implements IConnectionManager

            ''' <summary>Only the SDF provider is registered; another name raises.</summary>
            Public Function CreateConnection(providerName As String) As IConnection Implements IConnectionManager.CreateConnection
                If Not providerName.StartsWith("OSGeo.SDF.") Then Throw New InvalidOperationException("Provider '" & providerName & "' is not registered.")
                Return New Providers.SdfConnection()
            End Function
        End Class
    End Class
End Namespace

Namespace OSGeo.FDO.Connections
    Public Enum ConnectionState
        ConnectionState_Busy
        ConnectionState_Closed
        ConnectionState_Open
        ConnectionState_Pending
    End Enum

    Public Interface IConnectionPropertyDictionary
        Sub SetProperty(name As String, value As String)
    End Interface

    Public Interface IConnectionInfo
        ReadOnly Property ConnectionProperties As IConnectionPropertyDictionary
    End Interface

    Public Interface IConnection
        ReadOnly Property ConnectionInfo As IConnectionInfo
        Function Open() As ConnectionState
        Sub Close()
        Function CreateCommand(commandType As CommandType) As ICommand
    End Interface
End Namespace

Namespace OSGeo.FDO.Commands
    Public Enum CommandType
        CommandType_Select
        CommandType_Insert
        CommandType_Delete
        CommandType_ApplySchema
        CommandType_CreateDataStore
    End Enum

    Public Interface ICommand
    End Interface

    Public Class PropertyValue
        Friend ReadOnly Name As String
        Friend ReadOnly Value As ValueExpression

        Public Sub New(name As String, value As ValueExpression)
            Me.Name = name
            Me.Value = value
        End Sub
    End Class
End Namespace

Namespace OSGeo.FDO.Commands.DataStore
    Public Interface ICreateDataStore
        Inherits ICommand
        ReadOnly Property DataStoreProperties As IConnectionPropertyDictionary
        Sub Execute()
    End Interface
End Namespace

Namespace OSGeo.FDO.Commands.Schema
    Public Interface IApplySchema
        Inherits ICommand
        Property FeatureSchema As FDO.Schema.FeatureSchema
        Sub Execute()
    End Interface
End Namespace

Namespace OSGeo.FDO.Commands.Feature
    Public Interface IFeatureReader
        Function ReadNext() As Boolean
        Function GetString(name As String) As String
        Function GetInt32(name As String) As Integer
        Function GetDouble(name As String) As Double
        Sub Close()
    End Interface

    Public Interface ISelect
        Inherits ICommand
        Sub SetFeatureClassName(value As String)
        Function Execute() As IFeatureReader
    End Interface

    Public Interface IInsert
        Inherits ICommand
        Sub SetFeatureClassName(value As String)
        ReadOnly Property PropertyValues As List(Of PropertyValue)
        Function Execute() As IFeatureReader
    End Interface

    Public Interface IDelete
        Inherits ICommand
        Sub SetFeatureClassName(value As String)
        Function Execute() As Integer
    End Interface
End Namespace

Namespace OSGeo.FDO.Common
    Public Enum GeometricType
        GeometricType_Point = 1
        GeometricType_Curve = 2
        GeometricType_Surface = 4
        GeometricType_Solid = 8
    End Enum
End Namespace

Namespace OSGeo.FDO.Schema
    Public Enum DataType
        DataType_Boolean
        DataType_Byte
        DataType_DateTime
        DataType_Decimal
        DataType_Double
        DataType_Int16
        DataType_Int32
        DataType_Int64
        DataType_Single
        DataType_String
    End Enum

    Public MustInherit Class PropertyDefinition
        Public ReadOnly Property Name As String

        Protected Sub New(name As String)
            Me.Name = name
        End Sub
    End Class

    Public Class DataPropertyDefinition
        Inherits PropertyDefinition

        Public Property DataType As DataType = DataType.DataType_String
        Public Property IsAutoGenerated As Boolean

        Public Sub New(name As String, description As String)
            MyBase.New(name)
        End Sub
    End Class

    Public Class GeometricPropertyDefinition
        Inherits PropertyDefinition

        Public Property GeometryTypes As Integer

        Public Sub New(name As String, description As String)
            MyBase.New(name)
        End Sub
    End Class

    Public Class FeatureClass
        Public ReadOnly Property Name As String
        Public ReadOnly Property Properties As New List(Of PropertyDefinition)
        Public ReadOnly Property IdentityProperties As New List(Of DataPropertyDefinition)
        Public Property GeometryProperty As GeometricPropertyDefinition

        Public Sub New(name As String, description As String)
            Me.Name = name
        End Sub
    End Class

    Public Class FeatureSchema
        Public ReadOnly Property Name As String
        Public ReadOnly Property Classes As New List(Of FeatureClass)

        Public Sub New(name As String, description As String)
            Me.Name = name
        End Sub
    End Class
End Namespace

Namespace OSGeo.FDO.Expression
    ''' <summary>A literal value; Text is how the SDF file keeps it.</summary>
    Public MustInherit Class ValueExpression
        Friend MustOverride ReadOnly Property Text As String
    End Class

    Public Class StringValue
        Inherits ValueExpression

        Public ReadOnly Property [String] As String

        Public Sub New(value As String)
            [String] = value
        End Sub

        Friend Overrides ReadOnly Property Text As String
            Get
                Return [String]
            End Get
        End Property
    End Class

    Public Class Int32Value
        Inherits ValueExpression

        Public ReadOnly Property Int32 As Integer

        Public Sub New(value As Integer)
            Int32 = value
        End Sub

        Friend Overrides ReadOnly Property Text As String
            Get
                Return Int32.ToString(Globalization.CultureInfo.InvariantCulture)
            End Get
        End Property
    End Class

    Public Class DoubleValue
        Inherits ValueExpression

        Public ReadOnly Property [Double] As Double

        Public Sub New(value As Double)
            [Double] = value
        End Sub

        Friend Overrides ReadOnly Property Text As String
            Get
                Return [Double].ToString("R", Globalization.CultureInfo.InvariantCulture)
            End Get
        End Property
    End Class

    ''' <summary>A geometry as FGF bytes.</summary>
    Public Class GeometryValue
        Inherits ValueExpression

        Public ReadOnly Property Geometry As Byte()

        Public Sub New(fgf As Byte())
            Geometry = fgf
        End Sub

        Friend Overrides ReadOnly Property Text As String
            Get
                Return Convert.ToBase64String(Geometry)
            End Get
        End Property
    End Class
End Namespace

Namespace OSGeo.FDO.Geometry
    Public Interface IDirectPosition
        ReadOnly Property X As Double
        ReadOnly Property Y As Double
    End Interface

    Public Interface IGeometry
    End Interface

    Public Interface IPoint
        Inherits IGeometry
        ReadOnly Property Position As IDirectPosition
    End Interface

    Public MustInherit Class GeometryFactoryAbstract
        Public Function CreatePositionXY(x As Double, y As Double) As IDirectPosition
            Return New Point(x, y)
        End Function

        Public Function CreatePoint(position As IDirectPosition) As IPoint
            Return New Point(position.X, position.Y)
        End Function

        Private Class Point
            Implements IDirectPosition, IPoint

            Public ReadOnly Property X As Double Implements IDirectPosition.X
            Public ReadOnly Property Y As Double Implements IDirectPosition.Y

            Public Sub New(x As Double, y As Double)
                Me.X = x
                Me.Y = y
            End Sub

            Public ReadOnly Property Position As IDirectPosition Implements IPoint.Position
                Get
                    Return Me
                End Get
            End Property
        End Class
    End Class

    ''' <summary>FGF: a point is its type (1), its dimensionality (0, XY), then X and Y.</summary>
    Public Class FgfGeometryFactory
        Inherits GeometryFactoryAbstract

        Public Function GetFgf(geometry As IGeometry) As Byte()
            Dim position = DirectCast(geometry, IPoint).Position
            Dim bytes As New List(Of Byte)
            bytes.AddRange(BitConverter.GetBytes(1))
            bytes.AddRange(BitConverter.GetBytes(0))
            bytes.AddRange(BitConverter.GetBytes(position.X))
            bytes.AddRange(BitConverter.GetBytes(position.Y))
            Return bytes.ToArray()
        End Function

        ''' <summary>The X and Y of an FGF point.</summary>
        Friend Shared Function PointOf(fgf As Byte()) As Autodesk.AutoCAD.Geometry.Point3d
            Return New Autodesk.AutoCAD.Geometry.Point3d(BitConverter.ToDouble(fgf, 8), BitConverter.ToDouble(fgf, 16), 0)
        End Function
    End Class
End Namespace

Namespace OSGeo.FDO.Providers
    ''' <summary>An SDF data store as its file holds it.</summary>
    <XmlRoot("Sdf")>
    Public Class SdfFile
        <XmlElement("Schema")>
        Public Schemas As New List(Of SdfSchema)

        Friend Shared Function Load(path As String) As SdfFile
            Using stream = IO.File.OpenRead(path)
                Return DirectCast(New XmlSerializer(GetType(SdfFile)).Deserialize(stream), SdfFile)
            End Using
        End Function

        Friend Sub Save(path As String)
            Using stream = IO.File.Create(path)
                Call New XmlSerializer(GetType(SdfFile)).Serialize(stream, Me)
            End Using
        End Sub

        ''' <summary>A class by "schema:class" or by its name alone; an unknown class raises.</summary>
        Friend Function FindClass(name As String) As SdfClass
            Dim parts = name.Split(":"c)
            Dim found = Schemas.Where(Function(s) parts.Length = 1 OrElse s.Name = parts(0)).SelectMany(Function(s) s.Classes).FirstOrDefault(Function(c) c.Name = parts(parts.Length - 1))
            If found Is Nothing Then Throw New InvalidOperationException("Feature class '" & name & "' was not found.")
            Return found
        End Function
    End Class

    Public Class SdfSchema
        <XmlAttribute("name")>
        Public Name As String
        <XmlElement("Class")>
        Public Classes As New List(Of SdfClass)
    End Class

    Public Class SdfClass
        <XmlAttribute("name")>
        Public Name As String
        ''' <summary>The auto-generated identity property, if any.</summary>
        <XmlAttribute("identity")>
        Public Identity As String
        <XmlAttribute("geometry")>
        Public Geometry As String
        <XmlElement("Property")>
        Public Properties As New List(Of SdfProperty)
        <XmlElement("Feature")>
        Public Features As New List(Of SdfFeature)

        ''' <summary>
        ''' The features that the filter names: "" for all, else identity=value terms (any
        ''' spacing, joined by OR); a feature matches one of them.
        ''' </summary>
        Friend Function Matching(filter As String) As List(Of SdfFeature)
            If String.IsNullOrWhiteSpace(filter) Then Return Features.ToList()
            Dim terms = Text.RegularExpressions.Regex.Matches(filter, "(\w+)\s*=\s*(\d+)").Cast(Of Text.RegularExpressions.Match)()
            Return Features.Where(Function(f) terms.Any(Function(t) f.Item(t.Groups(1).Value) = t.Groups(2).Value)).ToList()
        End Function
    End Class

    Public Class SdfProperty
        <XmlAttribute("name")>
        Public Name As String
        ''' <summary>String, Int32, Double (the data types) or Geometry.</summary>
        <XmlAttribute("type")>
        Public Type As String
        <XmlAttribute("geometryTypes"), ComponentModel.DefaultValue(0)>
        Public GeometryTypes As Integer
    End Class

    Public Class SdfFeature
        <XmlElement("Value")>
        Public Values As New List(Of SdfValue)

        ''' <summary>The value's text ("" read back as an empty element), Nothing when the feature has none.</summary>
        Friend Function Item(name As String) As String
            Dim found = Values.FirstOrDefault(Function(v) v.Name = name)
            Return If(found Is Nothing, Nothing, If(found.Text, ""))
        End Function
    End Class

    Public Class SdfValue
        <XmlAttribute("name")>
        Public Name As String
        <XmlText>
        Public Text As String
    End Class

    ''' <summary>Reads features in turn; a missing value or property raises, as FDO does.</summary>
    Friend Class SdfReader
        Implements IFeatureReader

        Friend ReadOnly Type As SdfClass
        Private ReadOnly _features As List(Of SdfFeature)
        Private _index As Integer = -1

        Friend Sub New(type As SdfClass, features As List(Of SdfFeature))
            Me.Type = type
            _features = features
        End Sub

        Public Function ReadNext() As Boolean Implements IFeatureReader.ReadNext
            _index += 1
            Return _index < _features.Count
        End Function

        Public Function GetString(name As String) As String Implements IFeatureReader.GetString
            Dim text = _features(_index).Item(name)
            If text Is Nothing Then Throw New InvalidOperationException("Property '" & name & "' has no value.")
            Return text
        End Function

        Public Function GetInt32(name As String) As Integer Implements IFeatureReader.GetInt32
            Return Integer.Parse(GetString(name), Globalization.CultureInfo.InvariantCulture)
        End Function

        Public Function GetDouble(name As String) As Double Implements IFeatureReader.GetDouble
            Return Double.Parse(GetString(name), Globalization.CultureInfo.InvariantCulture)
        End Function

        Public Sub Close() Implements IFeatureReader.Close
        End Sub
    End Class

    Friend Class SdfConnection
        Implements IConnection, IConnectionInfo, IConnectionPropertyDictionary

        Friend File As String
        Private _state As ConnectionState = ConnectionState.ConnectionState_Closed

        Public ReadOnly Property ConnectionInfo As IConnectionInfo Implements IConnection.ConnectionInfo
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property ConnectionProperties As IConnectionPropertyDictionary Implements IConnectionInfo.ConnectionProperties
            Get
                Return Me
            End Get
        End Property

        Public Sub SetProperty(name As String, value As String) Implements IConnectionPropertyDictionary.SetProperty
            If name = "File" Then File = value
        End Sub

        ''' <summary>Raises when the file does not exist.</summary>
        Public Function Open() As ConnectionState Implements IConnection.Open
            If Not IO.File.Exists(File) Then Throw New IO.FileNotFoundException("SDF file not found.", File)
            _state = ConnectionState.ConnectionState_Open
            Return _state
        End Function

        Public Sub Close() Implements IConnection.Close
            _state = ConnectionState.ConnectionState_Closed
        End Sub

        Public Function CreateCommand(commandType As CommandType) As ICommand Implements IConnection.CreateCommand
            Select Case commandType
                Case CommandType.CommandType_CreateDataStore
                    Return New CreateDataStore()
                Case CommandType.CommandType_ApplySchema
                    Return New ApplySchema With {.Connection = Me}
                Case Else
                    Return New FeatureCommand With {.Connection = Me}
            End Select
        End Function

        ''' <summary>Loads the file, lets the change act on it and writes it back.</summary>
        Friend Function Change(Of T)(action As Func(Of SdfFile, T)) As T
            Dim data = SdfFile.Load(File)
            Dim result = action(data)
            data.Save(File)
            Return result
        End Function
    End Class

    ''' <summary>Makes an empty store at its File path; raises when the file exists.</summary>
    Friend Class CreateDataStore
        Implements ICreateDataStore, IConnectionPropertyDictionary

        Private _file As String

        Public ReadOnly Property DataStoreProperties As IConnectionPropertyDictionary Implements ICreateDataStore.DataStoreProperties
            Get
                Return Me
            End Get
        End Property

        Public Sub SetProperty(name As String, value As String) Implements IConnectionPropertyDictionary.SetProperty
            If name = "File" Then _file = value
        End Sub

        Public Sub Execute() Implements ICreateDataStore.Execute
            If IO.File.Exists(_file) Then Throw New IO.IOException("The SDF file already exists.")
            Call New SdfFile().Save(_file)
        End Sub
    End Class

    Friend Class ApplySchema
        Implements IApplySchema

        Friend Connection As SdfConnection

        Public Property FeatureSchema As FDO.Schema.FeatureSchema Implements IApplySchema.FeatureSchema

        Public Sub Execute() Implements IApplySchema.Execute
            Dim schema As New SdfSchema With {.Name = FeatureSchema.Name}
            For Each cls In FeatureSchema.Classes
                Dim stored As New SdfClass With {.Name = cls.Name, .Geometry = cls.GeometryProperty?.Name}
                stored.Identity = cls.IdentityProperties.FirstOrDefault(Function(p) p.IsAutoGenerated)?.Name
                For Each p In cls.Properties
                    Dim data = TryCast(p, FDO.Schema.DataPropertyDefinition)
                    Dim geometry = TryCast(p, FDO.Schema.GeometricPropertyDefinition)
                    stored.Properties.Add(New SdfProperty With {.Name = p.Name,
                        .Type = If(data Is Nothing, "Geometry", data.DataType.ToString().Replace("DataType_", "")),
                        .GeometryTypes = If(geometry Is Nothing, 0, geometry.GeometryTypes)})
                Next
                schema.Classes.Add(stored)
            Next
            Connection.Change(Function(f)
                                  f.Schemas.RemoveAll(Function(s) s.Name = schema.Name)
                                  f.Schemas.Add(schema)
                                  Return True
                              End Function)
        End Sub
    End Class

    ''' <summary>Select (every feature), Insert (one feature) and Delete (every feature) on one class.</summary>
    Friend Class FeatureCommand
        Implements ISelect, IInsert, IDelete

        Friend Connection As SdfConnection
        Private _className As String

        Public Sub SetFeatureClassName(value As String) Implements ISelect.SetFeatureClassName, IInsert.SetFeatureClassName, IDelete.SetFeatureClassName
            _className = value
        End Sub

        Public ReadOnly Property PropertyValues As New List(Of PropertyValue) Implements IInsert.PropertyValues

        Private Function SelectAll() As IFeatureReader Implements ISelect.Execute
            Dim type = SdfFile.Load(Connection.File).FindClass(_className)
            Return New SdfReader(type, type.Features)
        End Function

        ''' <summary>An unknown property raises; the identity gets the class's highest id plus one.</summary>
        Private Function Insert() As IFeatureReader Implements IInsert.Execute
            Return Connection.Change(Function(f)
                                         Dim type = f.FindClass(_className)
                                         Dim feature As New SdfFeature()
                                         If type.Identity IsNot Nothing Then
                                             Dim id = type.Features.Select(Function(x) CInt(x.Item(type.Identity))).DefaultIfEmpty(0).Max() + 1
                                             feature.Values.Add(New SdfValue With {.Name = type.Identity, .Text = CStr(id)})
                                         End If
                                         For Each given In PropertyValues
                                             If Not type.Properties.Any(Function(p) p.Name = given.Name) Then Throw New InvalidOperationException("Property '" & given.Name & "' is not in class '" & type.Name & "'.")
                                             feature.Values.Add(New SdfValue With {.Name = given.Name, .Text = given.Value.Text})
                                         Next
                                         type.Features.Add(feature)
                                         Return New SdfReader(type, New List(Of SdfFeature) From {feature})
                                     End Function)
        End Function

        Private Function DeleteAll() As Integer Implements IDelete.Execute
            Return Connection.Change(Function(f)
                                         Dim type = f.FindClass(_className)
                                         Dim count = type.Features.Count
                                         type.Features.Clear()
                                         Return count
                                     End Function)
        End Function
    End Class
End Namespace
