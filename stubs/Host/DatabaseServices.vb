' Stand-in for the host's Autodesk.AutoCAD.DatabaseServices (not the host's own code). One drawing
' is one Database of objects with handles; it is read from and written to a plain XML file by
' XmlSerializer over these classes. The COM API (Autodesk.AutoCAD.Interop) is a second view of the
' same objects: the classes here implement its interfaces.
Imports System.Xml.Serialization
Imports Autodesk.Civil.Land.DatabaseServices

Namespace Autodesk.AutoCAD.DatabaseServices
    Public Enum OpenMode
        ForRead = 0
        ForWrite = 1
        ForNotify = 2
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

        Public Shared ReadOnly Property Null As ObjectId
            Get
                Return New ObjectId(0)
            End Get
        End Property

        Public ReadOnly Property IsNull As Boolean
            Get
                Return Number = 0
            End Get
        End Property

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
         XmlElement(GetType(Site)), XmlElement(GetType(Alignment)),
         XmlElement(GetType(Profile)), XmlElement(GetType(SampleLineGroup)), XmlElement(GetType(SampleLine)),
         XmlElement(GetType(SectionView)),
         XmlElement(GetType(Line)), XmlElement(GetType(Polyline2d)), XmlElement(GetType(MText))>
        Public Objects As New List(Of DBObject)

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
            Return db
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
            End If
            Return obj.ObjectId
        End Function

        Friend Sub Remove(obj As DBObject)
            Objects.Remove(obj)
            _byHandle.Remove(obj.Number)
        End Sub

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

        ''' <summary>The DIMSCALE system variable, kept with the drawing.</summary>
        <XmlAttribute("dimscale")>
        Public Property Dimscale As Double = 1.0

        <XmlIgnore>
        Public Property BlockTableId As ObjectId

        <XmlIgnore>
        Public Property LayerTableId As ObjectId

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
    End Class

    ''' <summary>Objects are changed in place; Commit and Abort only end the transaction.</summary>
    Public Class Transaction
        Implements IDisposable

        Private ReadOnly _db As Database

        Friend Sub New(db As Database)
            _db = db
        End Sub

        ''' <summary>Raises eWasErased for an id that names no object, as the host does.</summary>
        Public Function GetObject(id As ObjectId, mode As OpenMode) As DBObject
            Dim obj = _db.Find(id.Number)
            If obj Is Nothing Then Throw New Runtime.Exception(Runtime.ErrorStatus.WasErased)
            Return obj
        End Function

        Public Function GetObject(id As ObjectId, mode As OpenMode, openErased As Boolean) As DBObject
            Return GetObject(id, mode)
        End Function

        Public Sub AddNewlyCreatedDBObject(obj As DBObject, add As Boolean)
            If add Then _db.Add(obj)
        End Sub

        Public Sub Commit()
        End Sub

        Public Sub Abort()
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

        Public ReadOnly Property OwnerId As ObjectId
            Get
                Return New ObjectId(OwnerNumber)
            End Get
        End Property

        Public ReadOnly Property Handle As Handle
            Get
                Return New Handle(Number)
            End Get
        End Property

        Public Sub UpgradeOpen()
        End Sub

        Public Sub [Erase]()
            Database?.Remove(Me)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public MustInherit Class Entity
        Inherits DBObject

        <XmlAttribute("layer"), ComponentModel.DefaultValue("0")>
        Public Property Layer As String = "0"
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
            Return Database.Objects.OfType(Of SymbolTableRecord)().Where(Function(r) r.OwnerNumber = Number)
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
            Return Database.Objects.OfType(Of Entity)().Where(Function(e) e.OwnerNumber = Number)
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
    End Class

    Public Class Line
        Inherits Entity
        Implements Interop.Common.AcadLine

        Public Property StartPoint As Geometry.Point3d
        Public Property EndPoint As Geometry.Point3d
    End Class

    ''' <summary>A polyline of 3D vertices (what the COM API's AddPolyline makes).</summary>
    Public Class Polyline2d
        Inherits Entity
        Implements Interop.Common.AcadPolyline

        <XmlElement("Vertex")>
        Public Vertices As New List(Of Geometry.Point3d)
        <XmlAttribute("closed")>
        Public Property Closed As Boolean Implements Interop.Common.AcadPolyline.Closed
    End Class

    Public Enum AttachmentPoint
        TopLeft = 1
        MiddleCenter = 5
    End Enum

    ''' <summary>Multiline text; its COM members are views of the same values.</summary>
    Public Class MText
        Inherits Entity
        Implements Interop.Common.AcadMText

        <XmlAttribute("contents")>
        Public Property Contents As String
        Public Property Location As Geometry.Point3d
        <XmlAttribute("height")>
        Public Property TextHeight As Double
        <XmlAttribute("width")>
        Public Property Width As Double
        <XmlAttribute("attachment")>
        Public Property Attachment As AttachmentPoint = DatabaseServices.AttachmentPoint.TopLeft

        <XmlIgnore>
        Public Property InsertionPoint As Object Implements Interop.Common.AcadMText.InsertionPoint
            Get
                Return Interop.Common.AcadModelSpace.ToArray(Location)
            End Get
            Set(value As Object)
                Location = Interop.Common.AcadModelSpace.ToPoint(value)
            End Set
        End Property

        <XmlIgnore>
        Public Property Height As Double Implements Interop.Common.AcadMText.Height
            Get
                Return TextHeight
            End Get
            Set(value As Double)
                TextHeight = value
            End Set
        End Property

        <XmlIgnore>
        Public Property AttachmentPoint As Interop.Common.AcAttachmentPoint Implements Interop.Common.AcadMText.AttachmentPoint
            Get
                Return CType(Attachment, Interop.Common.AcAttachmentPoint)
            End Get
            Set(value As Interop.Common.AcAttachmentPoint)
                Attachment = CType(value, DatabaseServices.AttachmentPoint)
            End Set
        End Property
    End Class
End Namespace
