' Stand-in for the host's Autodesk.AutoCAD.DatabaseServices (not the host's own code). One drawing
' is one Database of objects with handles; it is read from and written to a plain XML file by
' XmlSerializer over these classes. The COM API (Autodesk.AutoCAD.Interop) is a second view of the
' same objects: the classes here implement its interfaces.
Imports System.Globalization
Imports System.Xml.Serialization
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.Civil.Land.DatabaseServices
Imports Autodesk.Civil.Roadway.DatabaseServices

Namespace Autodesk.AutoCAD.DatabaseServices
    Public Enum OpenMode
        ForRead = 0
        ForWrite = 1
    End Enum

    Public Structure Handle
        Private ReadOnly _value As Long

        Friend Sub New(value As Long)
            _value = value
        End Sub

        Public ReadOnly Property Value As Long
            Get
                Return _value
            End Get
        End Property

        ''' <summary>Hexadecimal, as the host writes handles.</summary>
        Public Overrides Function ToString() As String
            Return _value.ToString("X")
        End Function
    End Structure

    ''' <summary>Names an object of the working database by its handle.</summary>
    Public Structure ObjectId
        Friend ReadOnly Number As Long

        Friend Sub New(number As Long)
            Me.Number = number
        End Sub

        Public ReadOnly Property Handle As Handle
            Get
                Return New Handle(Number)
            End Get
        End Property

        Public Shared Operator =(a As ObjectId, b As ObjectId) As Boolean
            Return a.Number = b.Number
        End Operator

        Public Shared Operator <>(a As ObjectId, b As ObjectId) As Boolean
            Return a.Number <> b.Number
        End Operator

        Public Overrides Function ToString() As String
            Return "(" & Number & ")"
        End Function
    End Structure

    Public Delegate Sub ObjectEventHandler(sender As Object, e As ObjectEventArgs)
    Public Delegate Sub ObjectErasedEventHandler(sender As Object, e As ObjectErasedEventArgs)

    Public Class ObjectEventArgs
        Inherits EventArgs

        Public ReadOnly Property DBObject As DBObject

        Friend Sub New(obj As DBObject)
            DBObject = obj
        End Sub
    End Class

    Public Class ObjectErasedEventArgs
        Inherits ObjectEventArgs

        Public ReadOnly Property Erased As Boolean

        Friend Sub New(obj As DBObject, erased As Boolean)
            MyBase.New(obj)
            Me.Erased = erased
        End Sub
    End Class

    Public Class ObjectIdCollection
        Inherits System.Collections.ObjectModel.Collection(Of ObjectId)
    End Class

    Public NotInheritable Class HostApplicationServices
        Private Shared _working As Database

        Public Shared Property WorkingDatabase As Database
            Get
                Return _working
            End Get
            Set(value As Database)
                _working = value
            End Set
        End Property
    End Class

    <XmlRoot("Drawing")>
    Public Class Database
        ''' <summary>Every object of the drawing, each written as an element named by its class.</summary>
        <XmlElement(GetType(BlockTable)), XmlElement(GetType(BlockTableRecord)),
         XmlElement(GetType(LayerTable)), XmlElement(GetType(LayerTableRecord)),
         XmlElement(GetType(DimStyleTable)), XmlElement(GetType(DimStyleTableRecord)), XmlElement(GetType(TableStyle)),
         XmlElement(GetType(Line)), XmlElement(GetType(DBText)), XmlElement(GetType(MText)), XmlElement(GetType(Leader)),
         XmlElement(GetType(RotatedDimension)), XmlElement(GetType(AlignedDimension)), XmlElement(GetType(Table)),
         XmlElement(GetType(Polyline2d)),
         XmlElement(GetType(TextStyleTable)), XmlElement(GetType(TextStyleTableRecord)),
         XmlElement(GetType(Polyline)), XmlElement(GetType(Polyline3d)), XmlElement(GetType(BlockReference)),
         XmlElement(GetType(Circle)), XmlElement(GetType(DBPoint)),
         XmlElement(GetType(Site)), XmlElement(GetType(Alignment)),
         XmlElement(GetType(Profile)), XmlElement(GetType(SampleLineGroup)), XmlElement(GetType(SampleLine)),
         XmlElement(GetType(SectionView)),
         XmlElement(GetType(Corridor)), XmlElement(GetType(Subassembly)),
         XmlElement(GetType(Autodesk.Civil.Settings.SettingsDrawing)),
         XmlElement(GetType(Autodesk.Gis.Map.Platform.FeatureEntity))>
        Public Objects As New List(Of DBObject)

        ''' <summary>The system variables this drawing sets; the others keep the host's defaults.</summary>
        <XmlElement("Variable")>
        Public Variables As New List(Of SystemVariable)

        ''' <summary>The named selection sets of the open drawing (not saved).</summary>
        Friend ReadOnly SelectionSets As New Dictionary(Of String, Interop.AcadSelectionSet)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>The system variables the host knows, with their values in a new (metric) drawing.</summary>
        Private Shared ReadOnly VariableDefaults As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase) From {
            {"DIMTXT", 2.5}, {"DIMSCALE", 1.0}, {"DIMASZ", 2.5}, {"DIMGAP", 0.625}, {"CTABLESTYLE", "Standard"}, {"OSMODE", CShort(4133)},
            {"TEXTSIZE", 2.5}}

        Private ReadOnly _byHandle As New Dictionary(Of Long, DBObject)
        Private _nextHandle As Long = 1

        Friend Shared Function Load(path As String) As Database
            Dim db As New Database()
            If path IsNot Nothing AndAlso IO.File.Exists(path) Then
                Using stream = IO.File.OpenRead(path)
                    db = DirectCast(New XmlSerializer(GetType(Database)).Deserialize(stream), Database)
                End Using
            End If
            For Each obj In db.Objects
                db._byHandle(obj.Number) = obj
                db._nextHandle = Math.Max(db._nextHandle, obj.Number + 1)
            Next
            db.Objects.ForEach(Sub(obj) obj.Database = db)
            db.BlockTableId = db.EnsureTable(Of BlockTable)(BlockTableRecord.ModelSpace)
            db.LayerTableId = db.EnsureTable(Of LayerTable)("0")
            db.DimStyleTableId = db.EnsureTable(Of DimStyleTable)("Standard")
            db.TextStyleTableId = db.EnsureTable(Of TextStyleTable)("Standard")
            If Not db.Objects.OfType(Of TableStyle)().Any() Then db.Add(New TableStyle With {.Name = "Standard"})
            Return db
        End Function

        ''' <summary>A system variable's value, of its default's type; Nothing for a name the host does not know.</summary>
        Friend Function GetVariable(name As String) As Object
            ' Only the names in VariableDefaults exist here, so any other name gives Nothing,
            ' where AutoCAD knows several hundred system variables.
            Dim value As Object = Nothing
            If Not VariableDefaults.TryGetValue(name, value) Then Return Nothing
            Dim stored = Variables.FirstOrDefault(Function(v) String.Equals(v.Name, name, StringComparison.OrdinalIgnoreCase))
            If stored Is Nothing Then Return value
            Return Convert.ChangeType(stored.Value, value.GetType(), CultureInfo.InvariantCulture)
        End Function

        ''' <summary>Sets a system variable; False for a name the host does not know.</summary>
        Friend Function SetVariable(name As String, value As Object) As Boolean
            Dim current = GetVariable(name)
            If current Is Nothing Then Return False
            Dim text = Convert.ToString(Convert.ChangeType(value, current.GetType(), CultureInfo.InvariantCulture), CultureInfo.InvariantCulture)
            Variables.RemoveAll(Function(v) String.Equals(v.Name, name, StringComparison.OrdinalIgnoreCase))
            Variables.Add(New SystemVariable With {.Name = name.ToUpperInvariant(), .Value = text})
            Return True
        End Function

        Friend Sub Save(path As String)
            Using stream = IO.File.Create(path)
                Dim serializer As New XmlSerializer(GetType(Database))
                serializer.Serialize(stream, Me)
            End Using
        End Sub

        ''' <summary>The table of type T, made with its one default record when the file has none.</summary>
        Private Function EnsureTable(Of T As {SymbolTable, New})(defaultRecord As String) As ObjectId
            Dim table = Objects.OfType(Of T)().FirstOrDefault()
            If table Is Nothing Then
                table = New T()
                Add(table)
            End If
            If Not table.Has(defaultRecord) Then table.Add(table.NewRecord(defaultRecord))
            Return table.ObjectId
        End Function

        ''' <summary>Gives the object a handle and puts it in the drawing (once).</summary>
        Friend Function Add(obj As DBObject) As ObjectId
            If obj.Number = 0 Then
                obj.Number = _nextHandle
                _nextHandle += 1
                Objects.Add(obj)
                _byHandle(obj.Number) = obj
                obj.Database = Me
                RaiseEvent ObjectAppended(Me, New ObjectEventArgs(obj))
            End If
            Return obj.ObjectId
        End Function

        Friend Sub Remove(obj As DBObject)
            Objects.Remove(obj)
            _byHandle.Remove(obj.Number)
            RaiseEvent ObjectErased(Me, New ObjectErasedEventArgs(obj, True))
        End Sub

        Public Event ObjectAppended As ObjectEventHandler
        Public Event ObjectErased As ObjectErasedEventHandler

        Friend Function Find(number As Long) As DBObject
            Dim obj As DBObject = Nothing
            _byHandle.TryGetValue(number, obj)
            Return obj
        End Function

        ''' <summary>The object with a handle as the host writes it (hexadecimal), or Nothing.</summary>
        Friend Function Find(handle As String) As DBObject
            Dim number As Long
            If Not Long.TryParse(handle, Globalization.NumberStyles.HexNumber, Nothing, number) Then Return Nothing
            Return Find(number)
        End Function

        ''' <summary>The DIMSCALE system variable.</summary>
        <XmlIgnore>
        Public Property Dimscale As Double
            Get
                Return CDbl(GetVariable("DIMSCALE"))
            End Get
            Set(value As Double)
                SetVariable("DIMSCALE", value)
            End Set
        End Property

        <XmlIgnore>
        Public Property BlockTableId As ObjectId

        <XmlIgnore>
        Public Property LayerTableId As ObjectId

        <XmlIgnore>
        Public Property DimStyleTableId As ObjectId

        <XmlIgnore>
        Public Property TextStyleTableId As ObjectId

        <XmlIgnore>
        Public ReadOnly Property TransactionManager As TransactionManager
            Get
                Return New TransactionManager(Me)
            End Get
        End Property
    End Class

    Public Class TransactionManager
        Private ReadOnly _db As Database

        Friend Sub New(db As Database)
            _db = db
        End Sub

        Public Function StartTransaction() As Transaction
            Return New Transaction(_db)
        End Function

        Public Function StartOpenCloseTransaction() As Transaction
            Return New OpenCloseTransaction(_db)
        End Function

        ''' <summary>Opens the object in the top transaction, as Transaction.GetObject does.</summary>
        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            ' This works with no transaction started and opens through a throwaway one of its own;
            ' in AutoCAD this call needs an active top transaction and throws
            ' eNoActiveTransactions without one.
            Return New Transaction(_db).GetObject(id, mode)
        End Function

        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean) As DBObject
            Return GetObject(id, mode)
        End Function

        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            If add Then _db.Add(obj)
        End Sub
    End Class

    ''' <summary>Objects are changed in place; Commit only ends the transaction.</summary>
    Public Class Transaction
        Implements IDisposable

        Private ReadOnly _db As Database

        Friend Sub New(db As Database)
            _db = db
        End Sub

        ''' <summary>Raises eWasErased for an id that names no object, as the host does.</summary>
        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            ' The open mode is ignored, so an object opened ForRead can be changed freely here,
            ' while AutoCAD throws eNotOpenForWrite on a change to an object opened for read.
            Dim obj = _db.Find(id.Number)
            If obj Is Nothing Then Throw New Runtime.Exception(Runtime.ErrorStatus.WasErased)
            Return obj
        End Function

        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean) As DBObject
            ' openErased is ignored, and an erased object can never be found because Erase takes
            ' it out of the drawing; AutoCAD opens an erased object when openErased is True.
            Return GetObject(id, mode)
        End Function

        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            If add Then _db.Add(obj)
        End Sub

        ''' <summary>
        ''' Objects are already changed in place, so nothing is kept or undone here; in AutoCAD,
        ''' disposing a transaction that was not committed aborts it and rolls back every change
        ''' made through it, while here those changes stay.
        ''' </summary>
        Public Sub Commit()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Class OpenCloseTransaction
        Inherits Transaction

        Friend Sub New(db As Database)
            MyBase.New(db)
        End Sub
    End Class

    Public MustInherit Class DBObject
        Implements IDisposable

        Friend Number As Long
        Friend OwnerNumber As Long
        Friend Database As Database

        ''' <summary>The handle as written in the drawing file (hexadecimal).</summary>
        <XmlAttribute("handle")>
        Public Property HandleText As String
            Get
                Return Number.ToString("X")
            End Get
            Set(value As String)
                Number = Convert.ToInt64(value, 16)
            End Set
        End Property

        ''' <summary>The owner's handle in the drawing file, empty for none.</summary>
        <XmlAttribute("owner"), ComponentModel.DefaultValue("")>
        Public Property OwnerText As String
            Get
                Return If(OwnerNumber = 0, "", OwnerNumber.ToString("X"))
            End Get
            Set(value As String)
                OwnerNumber = If(value = "", 0, Convert.ToInt64(value, 16))
            End Set
        End Property

        Public ReadOnly Property ObjectId As ObjectId
            Get
                Return New ObjectId(Number)
            End Get
        End Property

        Public ReadOnly Property Id As ObjectId
            Get
                Return New ObjectId(Number)
            End Get
        End Property

        ''' <summary>The objects of type T that this object owns, in drawing order.</summary>
        Friend Function Owned(Of T As DBObject)() As IEnumerable(Of T)
            Return Database.Objects.OfType(Of T)().Where(Function(o) o.OwnerNumber = Number)
        End Function

        Public ReadOnly Property Handle As Handle
            Get
                Return New Handle(Number)
            End Get
        End Property

        Public Sub [Erase]()
            ' The object leaves the drawing's list and handle index for good, so its handle no
            ' longer resolves and it is not saved; AutoCAD only marks an erased object (IsErased),
            ' keeps its handle and can unerase it.
            Database?.Remove(Me)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>A system variable set in the drawing: its name and its value as text.</summary>
    Public Class SystemVariable
        <XmlAttribute("name")>
        Public Name As String
        <XmlAttribute("value")>
        Public Value As String
    End Class

    ''' <summary>One extended-data value: its group code and its value as text (a point as x,y,z).</summary>
    Public Class XDataItem
        <XmlAttribute("code")>
        Public Code As Short
        <XmlAttribute("value")>
        Public Value As String
    End Class

    Public MustInherit Class Entity
        Inherits DBObject
        Implements AcadEntity

        <XmlAttribute("layer"), ComponentModel.DefaultValue("0")>
        Public Property Layer As String = "0" Implements AcadEntity.Layer

        ''' <summary>The colour number: 0 by block, 256 by layer.</summary>
        <XmlAttribute("color"), ComponentModel.DefaultValue(256)>
        Public Property ColorIndex As Integer = 256

        <XmlIgnore>
        Public Property TrueColor As AcadAcCmColor Implements AcadEntity.TrueColor
            Get
                Return New AcadAcCmColor With {.ColorIndex = CType(ColorIndex, AcColor)}
            End Get
            Set(value As AcadAcCmColor)
                ColorIndex = value.ColorIndex
            End Set
        End Property

        ''' <summary>Extended data: each application's values follow its name (code 1001).</summary>
        <XmlElement("XData")>
        Public XData As New List(Of XDataItem)

        Public Overridable ReadOnly Property ObjectName As String Implements AcadEntity.ObjectName
            Get
                ' Classes whose names differ from AutoCAD's report other names here: DBPoint gives
                ' AcDbDBPoint, Polyline2d gives AcDbPolyline2d and Polyline3d gives
                ' AcDbPolyline3d, where AutoCAD reports AcDbPoint, AcDb2dPolyline and
                ' AcDb3dPolyline; of this file's classes only DBText overrides this.
                Return "AcDb" & Me.GetType().Name
            End Get
        End Property

        ''' <summary>The name selection filters match (group code 0).</summary>
        Friend Overridable ReadOnly Property DxfName As String
            Get
                ' Filters written with AutoCAD's DXF names miss types whose class name differs:
                ' BlockReference gives BLOCKREFERENCE, not INSERT; Polyline gives POLYLINE, not
                ' LWPOLYLINE; DBPoint gives DBPOINT, not POINT; the two dimension classes give
                ' ROTATEDDIMENSION and ALIGNEDDIMENSION, not DIMENSION; Polyline2d and Polyline3d
                ' give POLYLINE2D and POLYLINE3D, not POLYLINE. Of this file's classes only DBText
                ' overrides it.
                Return Me.GetType().Name.ToUpperInvariant()
            End Get
        End Property

        Private ReadOnly Property ComHandle As String Implements AcadEntity.Handle
            Get
                Return HandleText
            End Get
        End Property

        Private Property ComColor As ACAD_COLOR Implements AcadEntity.color
            Get
                Return CType(ColorIndex, ACAD_COLOR)
            End Get
            Set(value As ACAD_COLOR)
                ColorIndex = value
            End Set
        End Property

        ''' <summary>Where the application's values start in XData and how many there are (0 when none).</summary>
        Private Function XDataRange(appName As String, ByRef count As Integer) As Integer
            Dim start = XData.FindIndex(Function(x) x.Code = 1001 AndAlso String.Equals(x.Value, appName, StringComparison.OrdinalIgnoreCase))
            count = 0
            If start < 0 Then Return 0
            Dim [end] = XData.FindIndex(start + 1, Function(x) x.Code = 1001)
            count = If([end] < 0, XData.Count, [end]) - start
            Return start
        End Function

        ''' <summary>The application's codes and values (its name first); both Nothing when it has none.</summary>
        Public Sub GetXData(AppName As String, ByRef XDataType As Object, ByRef XDataValue As Object) Implements AcadEntity.GetXData
            Dim count As Integer
            Dim start = XDataRange(AppName, count)
            Dim items = XData.GetRange(start, count)
            If count = 0 Then
                XDataType = Nothing
                XDataValue = Nothing
                Return
            End If
            XDataType = items.Select(Function(x) x.Code).ToArray()
            XDataValue = items.Select(Function(x) XDataValueOf(x)).ToArray()
        End Sub

        Private Shared Function XDataValueOf(item As XDataItem) As Object
            Select Case item.Code
                Case 1010 To 1013
                    Return item.Value.Split(","c).Select(Function(v) Double.Parse(v, CultureInfo.InvariantCulture)).ToArray()
                Case 1040 To 1042
                    Return Double.Parse(item.Value, CultureInfo.InvariantCulture)
                Case 1070
                    Return Short.Parse(item.Value, CultureInfo.InvariantCulture)
                Case 1071
                    Return Integer.Parse(item.Value, CultureInfo.InvariantCulture)
                Case Else
                    Return item.Value
            End Select
        End Function

        ''' <summary>Sets extended data: each application named (code 1001) gets these values in place of its old ones.</summary>
        Public Sub SetXData(XDataType As Object, XDataValue As Object) Implements AcadEntity.SetXData
            Dim items As New List(Of XDataItem)
            For i = 0 To UBound(XDataType)
                Dim code = CShort(XDataType(i))
                Dim value As Object = XDataValue(i)
                Dim text As String
                If code >= 1010 AndAlso code <= 1013 Then
                    Dim p = ToPoint3d(value)
                    text = String.Join(",", {p.X, p.Y, p.Z}.Select(Function(d) d.ToString("R", CultureInfo.InvariantCulture)))
                ElseIf TypeOf value Is Double Then
                    text = CDbl(value).ToString("R", CultureInfo.InvariantCulture)
                Else
                    text = Convert.ToString(value, CultureInfo.InvariantCulture)
                End If
                items.Add(New XDataItem With {.Code = code, .Value = text})
            Next
            ' No registered-application table is consulted, so any application name is accepted;
            ' AutoCAD rejects extended data whose application name has not been registered in the
            ' drawing.
            For Each app In items.Where(Function(x) x.Code = 1001).Select(Function(x) x.Value).ToList()
                Dim count As Integer
                Dim start = XDataRange(app, count)
                XData.RemoveRange(start, count)
            Next
            XData.AddRange(items)
        End Sub

        ''' <summary>Redraws the entity: nothing to do without a screen.</summary>
        Public Sub Update() Implements AcadEntity.Update
        End Sub

        Public Sub Delete() Implements AcadEntity.Delete
            [Erase]()
        End Sub
    End Class

    ''' <summary>A named record of a symbol table; the table owns it.</summary>
    Public MustInherit Class SymbolTableRecord
        Inherits DBObject

        <XmlAttribute("name")>
        Public Property Name As String
    End Class

    ''' <summary>
    ''' For Each gives its record ids (GetEnumerator; no IEnumerable, which the drawing file would
    ''' take for a list). Looks its records up by name (any case). A missing name raises eKeyNotFound and a second
    ''' record of one name eDuplicateRecordName, as the host does.
    ''' </summary>
    Public MustInherit Class SymbolTable
        Inherits DBObject

        Friend MustOverride Function NewRecord(name As String) As SymbolTableRecord

        Friend Function Records() As IEnumerable(Of SymbolTableRecord)
            Return Owned(Of SymbolTableRecord)()
        End Function

        Private Function Record(key As String) As SymbolTableRecord
            Return Records().FirstOrDefault(Function(r) String.Equals(r.Name, key, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function Has(key As String) As Boolean
            Return Record(key) IsNot Nothing
        End Function

        Default Public ReadOnly Property Item(key As String) As ObjectId
            Get
                Dim found = Record(key)
                If found Is Nothing Then Throw New Runtime.Exception(Runtime.ErrorStatus.KeyNotFound)
                Return found.ObjectId
            End Get
        End Property

        Public Function Add(value As SymbolTableRecord) As ObjectId
            If Has(value.Name) Then Throw New Runtime.Exception(Runtime.ErrorStatus.DuplicateRecordName)
            value.OwnerNumber = Number
            Return Database.Add(value)
        End Function

        Public Function GetEnumerator() As IEnumerator
            Return Records().Select(Function(r) r.ObjectId).GetEnumerator()
        End Function
    End Class

    Public Class BlockTable
        Inherits SymbolTable

        Friend Overrides Function NewRecord(name As String) As SymbolTableRecord
            Return New BlockTableRecord With {.Name = name}
        End Function
    End Class

    ''' <summary>A block; its entities are the objects it owns. "*Model_Space" is model space.</summary>
    Public Class BlockTableRecord
        Inherits SymbolTableRecord

        Public Shared ReadOnly ModelSpace As String = "*Model_Space"

        Public Function AppendEntity(entity As Entity) As ObjectId
            entity.OwnerNumber = Number
            Return Database.Add(entity)
        End Function

        Friend Function Entities() As IEnumerable(Of Entity)
            Return Owned(Of Entity)()
        End Function

        Public Function GetEnumerator() As IEnumerator
            Return Entities().Select(Function(e) e.ObjectId).GetEnumerator()
        End Function
    End Class

    Public Class LayerTable
        Inherits SymbolTable

        Friend Overrides Function NewRecord(name As String) As SymbolTableRecord
            Return New LayerTableRecord With {.Name = name}
        End Function
    End Class

    Public Class LayerTableRecord
        Inherits SymbolTableRecord

        Public Property Color As Colors.Color
    End Class

    Public Class TextStyleTable
        Inherits SymbolTable

        Friend Overrides Function NewRecord(name As String) As SymbolTableRecord
            Return New TextStyleTableRecord With {.Name = name, .FileName = "txt"}
        End Function
    End Class

    ''' <summary>A text style: its font file, big font file and whether it writes vertically.</summary>
    Public Class TextStyleTableRecord
        Inherits SymbolTableRecord

        <XmlAttribute("font")>
        Public Property FileName As String
        <XmlAttribute("bigFont"), ComponentModel.DefaultValue("")>
        Public Property BigFontFileName As String = ""
        <XmlAttribute("vertical"), ComponentModel.DefaultValue(False)>
        Public Property IsVertical As Boolean
    End Class

    Public Class DimStyleTable
        Inherits SymbolTable

        Friend Overrides Function NewRecord(name As String) As SymbolTableRecord
            Return New DimStyleTableRecord With {.Name = name}
        End Function
    End Class

    Public Class DimStyleTableRecord
        Inherits SymbolTableRecord
        Implements AcadDimStyle

        Private ReadOnly Property ComName As String Implements AcadDimStyle.Name
            Get
                Return Name
            End Get
        End Property
    End Class

    ''' <summary>A table style: the text height of its title, header and data rows.</summary>
    Public Class TableStyle
        Inherits DBObject
        Implements AcadTableStyle

        <XmlAttribute("name")>
        Public Property Name As String
        <XmlAttribute("titleHeight")>
        Public TitleHeight As Double = 6.0
        <XmlAttribute("headerHeight")>
        Public HeaderHeight As Double = 4.5
        <XmlAttribute("dataHeight")>
        Public DataHeight As Double = 4.5

        Public Function GetTextHeight(rowType As AcRowType) As Double Implements AcadTableStyle.GetTextHeight
            Select Case rowType
                Case AcRowType.acTitleRow
                    Return TitleHeight
                Case AcRowType.acHeaderRow
                    Return HeaderHeight
                Case Else
                    Return DataHeight
            End Select
        End Function
    End Class

    Public Class Line
        Inherits Entity
        Implements AcadLine

        Public Property StartPoint As Point3d
        Public Property EndPoint As Point3d

        Public Sub New()
        End Sub

        Public Sub New(pointer1 As Point3d, pointer2 As Point3d)
            StartPoint = pointer1
            EndPoint = pointer2
        End Sub

        Public ReadOnly Property Length As Double Implements AcadLine.Length
            Get
                Return Math.Sqrt((EndPoint.X - StartPoint.X) ^ 2 + (EndPoint.Y - StartPoint.Y) ^ 2 + (EndPoint.Z - StartPoint.Z) ^ 2)
            End Get
        End Property

        ''' <summary>The direction in the XY plane, from 0 up to 2π.</summary>
        Public ReadOnly Property Angle As Double Implements AcadLine.Angle
            Get
                Dim a = Math.Atan2(EndPoint.Y - StartPoint.Y, EndPoint.X - StartPoint.X)
                Return If(a < 0, a + 2 * Math.PI, a)
            End Get
        End Property
    End Class

    ''' <summary>A single-line text; when its alignment is not left it stands at AlignmentPoint.</summary>
    Public Class DBText
        Inherits Entity
        Implements AcadText

        <XmlAttribute("text")>
        Public Property TextString As String Implements AcadText.TextString
        <XmlAttribute("height")>
        Public Property Height As Double
        <XmlAttribute("rotation"), ComponentModel.DefaultValue(0.0)>
        Public Property Rotation As Double
        <XmlAttribute("alignment"), ComponentModel.DefaultValue(AcAlignment.acAlignmentLeft)>
        Public Property Alignment As AcAlignment Implements AcadText.Alignment
        <XmlAttribute("style"), ComponentModel.DefaultValue("Standard")>
        Public Property StyleName As String = "Standard" Implements AcadText.StyleName
        Public Property Position As Point3d
        Public Property AlignmentPoint As Point3d

        Public Overrides ReadOnly Property ObjectName As String
            Get
                Return "AcDbText"
            End Get
        End Property

        Friend Overrides ReadOnly Property DxfName As String
            Get
                Return "TEXT"
            End Get
        End Property

        Private Property TextAlignmentPoint As Object Implements AcadText.TextAlignmentPoint
            Get
                Return ToComPoint(AlignmentPoint)
            End Get
            Set(value As Object)
                AlignmentPoint = ToPoint3d(value)
            End Set
        End Property

        ''' <summary>Turns the text about the base point; its rotation stays from 0 up to 2π.</summary>
        Public Sub Rotate(BasePoint As Object, RotationAngle As Double) Implements AcadText.Rotate
            Dim b = ToPoint3d(BasePoint)
            Dim turn = Function(p As Point3d) New Point3d(b.X + (p.X - b.X) * Math.Cos(RotationAngle) - (p.Y - b.Y) * Math.Sin(RotationAngle),
                                                          b.Y + (p.X - b.X) * Math.Sin(RotationAngle) + (p.Y - b.Y) * Math.Cos(RotationAngle), p.Z)
            Position = turn(Position)
            AlignmentPoint = turn(AlignmentPoint)
            Rotation = (Rotation + RotationAngle) Mod (2 * Math.PI)
            If Rotation < 0 Then Rotation += 2 * Math.PI
        End Sub
    End Class

    ''' <summary>A polyline of 3D vertices (what the COM API's AddPolyline makes).</summary>
    Public Class Polyline2d
        Inherits Entity
        Implements AcadPolyline

        <XmlElement("Vertex")>
        Public Vertices As New List(Of Point3d)
        <XmlAttribute("closed")>
        Public Property Closed As Boolean Implements AcadPolyline.Closed
    End Class

    Public Enum AttachmentPoint
        TopLeft = 1
        TopCenter = 2
        TopRight = 3
        MiddleLeft = 4
        MiddleCenter = 5
        MiddleRight = 6
        BottomLeft = 7
        BottomCenter = 8
        BottomRight = 9
    End Enum

    ''' <summary>Multiline text; its COM members are views of the same values.</summary>
    Public Class MText
        Inherits Entity
        Implements AcadMText

        <XmlAttribute("contents")>
        Public Property Contents As String
        Public Property Location As Point3d
        <XmlAttribute("height")>
        Public Property TextHeight As Double
        <XmlAttribute("width")>
        Public Property Width As Double
        <XmlAttribute("attachment")>
        Public Property Attachment As AttachmentPoint = DatabaseServices.AttachmentPoint.TopLeft

        <XmlIgnore>
        Public Property InsertionPoint As Object Implements AcadMText.InsertionPoint
            Get
                Return ToComPoint(Location)
            End Get
            Set(value As Object)
                Location = ToPoint3d(value)
            End Set
        End Property

        <XmlIgnore>
        Public Property Height As Double Implements AcadMText.Height
            Get
                Return TextHeight
            End Get
            Set(value As Double)
                TextHeight = value
            End Set
        End Property

        <XmlIgnore>
        Public Property AttachmentPoint As AcAttachmentPoint Implements AcadMText.AttachmentPoint
            Get
                Return CType(Attachment, AcAttachmentPoint)
            End Get
            Set(value As AcAttachmentPoint)
                Attachment = CType(value, DatabaseServices.AttachmentPoint)
            End Set
        End Property

        ''' <summary>
        ''' The box of one line of text: as wide as its width, or with none, one text height a
        ''' character; the attachment point says which of its corners, sides or centre is the location.
        ''' </summary>
        Public Sub GetBoundingBox(ByRef MinPoint As Object, ByRef MaxPoint As Object) Implements AcadMText.GetBoundingBox
            ' This is only an estimate from the text height and the character count; AutoCAD
            ' measures the actual glyphs and the wrapped or broken lines, so its box can differ in
            ' both width and height.
            Dim w = If(Width > 0, Width, Contents.Length * TextHeight)
            Dim column = (Attachment - 1) Mod 3, row = (Attachment - 1) \ 3
            Dim x = Location.X - column * w / 2, y = Location.Y - TextHeight + row * TextHeight / 2
            MinPoint = New Double() {x, y, Location.Z}
            MaxPoint = New Double() {x + w, y + TextHeight, Location.Z}
        End Sub
    End Class

    ''' <summary>A leader through its vertices; Annotation is the handle of the text it leads to.</summary>
    Public Class Leader
        Inherits Entity
        Implements AcadLeader

        <XmlAttribute("type")>
        Public Property LeaderType As AcLeaderType
        <XmlAttribute("annotation"), ComponentModel.DefaultValue("")>
        Public Property Annotation As String = ""
        <XmlElement("Vertex")>
        Public Vertices As New List(Of Point3d)
    End Class

    ''' <summary>A linear dimension between two points, its dimension line through a third.</summary>
    Public MustInherit Class Dimension
        Inherits Entity
        Implements AcadDimension

        <XmlAttribute("textOverride"), ComponentModel.DefaultValue("")>
        Public Property TextOverride As String = "" Implements AcadDimension.TextOverride
        Public Property XLine1Point As Point3d
        Public Property XLine2Point As Point3d
        Public Property DimLinePoint As Point3d
    End Class

    ''' <summary>Measures along its rotation angle (0: horizontal).</summary>
    Public Class RotatedDimension
        Inherits Dimension
        Implements AcadDimRotated

        <XmlAttribute("rotation")>
        Public Property Rotation As Double
    End Class

    ''' <summary>Measures along the line between its two points.</summary>
    Public Class AlignedDimension
        Inherits Dimension
        Implements AcadDimAligned
    End Class

    ''' <summary>A table of rows and columns; its cells with text are kept.</summary>
    Public Class Table
        Inherits Entity
        Implements AcadTable

        <XmlAttribute("rows")>
        Public Property NumRows As Integer
        <XmlAttribute("columns")>
        Public Property NumColumns As Integer
        <XmlAttribute("rowHeight")>
        Public Property RowHeight As Double
        <XmlAttribute("columnWidth")>
        Public Property ColumnWidth As Double
        <XmlAttribute("style")>
        Public Property StyleName As String Implements AcadTable.StyleName
        Public Property Position As Point3d
        <XmlElement("Cell")>
        Public Cells As New List(Of TableCell)

        ''' <summary>Sets a cell's text; a cell outside the table raises a COMException.</summary>
        Public Sub SetText(row As Integer, col As Integer, pStr As String) Implements AcadTable.SetText
            If row < 0 OrElse row >= NumRows OrElse col < 0 OrElse col >= NumColumns Then
                Throw New System.Runtime.InteropServices.COMException("Invalid cell", &H80070057)
            End If
            Cells.RemoveAll(Function(c) c.Row = row AndAlso c.Column = col)
            Cells.Add(New TableCell With {.Row = row, .Column = col, .Text = pStr})
        End Sub

        ''' <summary>Lays the table out again: nothing to do without a screen.</summary>
        Public Sub RecomputeTableBlock(bForceUpdate As Boolean) Implements AcadTable.RecomputeTableBlock
        End Sub
    End Class

    Public Class TableCell
        <XmlAttribute("row")>
        Public Row As Integer
        <XmlAttribute("column")>
        Public Column As Integer
        <XmlAttribute("text")>
        Public Text As String
    End Class
End Namespace

Namespace Autodesk.AutoCAD.DatabaseServices
    ''' <summary>A light polyline: 2D vertices at one elevation.</summary>
    Public Class Polyline
        Inherits Entity

        <XmlElement("Vertex")>
        Public Vertices As New List(Of Point2d)
        <XmlAttribute("closed"), ComponentModel.DefaultValue(False)>
        Public Property Closed As Boolean
        <XmlAttribute("elevation"), ComponentModel.DefaultValue(0.0)>
        Public Property Elevation As Double

        Public Sub AddVertexAt(index As Integer, pt As Point2d, bulge As Double, startWidth As Double, endWidth As Double)
            ' bulge, startWidth and endWidth are dropped, so every segment stays straight and has
            ' no width; AutoCAD stores them on the vertex and makes an arc segment for a non-zero
            ' bulge.
            Vertices.Insert(index, pt)
        End Sub
    End Class

    Public Enum Poly3dType
        SimplePoly = 0
        QuadSplinePoly = 1
        CubicSplinePoly = 2
    End Enum

    Public Class Polyline3d
        Inherits Entity

        <XmlElement("Vertex")>
        Public Vertices As New List(Of Point3d)
        <XmlAttribute("closed"), ComponentModel.DefaultValue(False)>
        Public Property Closed As Boolean
        <XmlAttribute("type"), ComponentModel.DefaultValue(Poly3dType.SimplePoly)>
        Public Property PolyType As Poly3dType

        Public Sub New()
        End Sub

        Public Sub New(type As Poly3dType, vertices As Point3dCollection, closed As Boolean)
            PolyType = type
            Me.Vertices.AddRange(vertices)
            Me.Closed = closed
        End Sub
    End Class

    ''' <summary>An insert of the block named Name.</summary>
    Public Class BlockReference
        Inherits Entity
        Implements AcadBlockReference

        <XmlAttribute("name")>
        Public Property Name As String
        Public Property Position As Point3d
        Public Property ScaleFactors As New Scale3d(1, 1, 1)
        <XmlAttribute("rotation"), ComponentModel.DefaultValue(0.0)>
        Public Property Rotation As Double

        Public Sub New()
        End Sub

        Public Sub New(position As Point3d, blockTableRecord As ObjectId)
            Me.Position = position
            Name = DirectCast(HostApplicationServices.WorkingDatabase.Find(blockTableRecord.Number), BlockTableRecord).Name
        End Sub
    End Class

    Public Class Circle
        Inherits Entity
        Implements AcadCircle

        Public Property Center As Point3d
        <XmlAttribute("radius")>
        Public Property Radius As Double
    End Class

    Public Class DBPoint
        Inherits Entity
        Implements AcadPoint

        Public Property Position As Point3d
    End Class
End Namespace
