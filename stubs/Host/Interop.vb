' Stand-in for the host's COM API, Autodesk.AutoCAD.Interop and .Common (not the host's own code).
' The COM objects are a second view of the one drawing: documents wrap the host's Document, and
' drawing objects are the DatabaseServices objects through the interfaces below.
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop.Common
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

Namespace Autodesk.AutoCAD.Interop
    Public Class AcadApplication
        Public Sub New()
        End Sub

        Public ReadOnly Property ActiveDocument As AcadDocument
            Get
                Return New AcadDocument()
            End Get
        End Property

        Public ReadOnly Property Preferences As New AcadPreferences()

        ''' <summary>
        ''' Makes the object whose class carries the ProgId; an unknown ProgId raises a
        ''' COMException as the host does.
        ''' </summary>
        Public Function GetInterfaceObject(progId As String) As Object
            For Each t In GetType(AcadApplication).Assembly.GetTypes()
                Dim attr = DirectCast(Attribute.GetCustomAttribute(t, GetType(ProgIdAttribute)), ProgIdAttribute)
                If attr IsNot Nothing AndAlso String.Equals(attr.Value, progId, StringComparison.OrdinalIgnoreCase) Then
                    Return Activator.CreateInstance(t, True)
                End If
            Next
            Throw New COMException("Problem in loading application", &H800401F3)
        End Function

        Private ReadOnly _arx As New List(Of String)

        ''' <summary>The native modules loaded by LoadArx; the stand-in only keeps their names.</summary>
        Public Function ListArx() As Object
            Return _arx.ToArray()
        End Function

        Public Sub LoadArx(name As String)
            _arx.Add(name)
        End Sub

        Public ReadOnly Property MenuBar As AcadMenuBar
            Get
                Return New AcadMenuBar()
            End Get
        End Property

        ''' <summary>Redraws the screen: nothing to do without one.</summary>
        Public Sub Update()
        End Sub

        ''' <summary>The stand-in's window is always shown; setting this changes nothing.</summary>
        Public Property Visible As Boolean = True

        ''' <summary>Zooms to the drawing's extents: nothing to do without a screen.</summary>
        Public Sub ZoomExtents()
        End Sub
    End Class

    ''' <summary>The menu bar; the stand-in loads no menus, so it has none and Item raises.</summary>
    Public Class AcadMenuBar
        Friend Sub New()
        End Sub

        Public Function Item(index As Object) As AcadPopupMenu
            Throw New COMException("No menu " & CStr(index), &H80070057)
        End Function
    End Class

    Public Class AcadPopupMenu
        Implements IEnumerable

        Private ReadOnly _items As New List(Of AcadPopupMenuItem)

        Friend Sub New()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function
    End Class

    Public Class AcadPopupMenuItem
        Friend Sub New()
        End Sub

        Public Property Caption As String
        Public Property SubMenu As AcadPopupMenu
        Public Property Check As Boolean
    End Class

    ''' <summary>The COM view of the active document.</summary>
    Public Class AcadDocument
        Friend Sub New()
        End Sub

        Public ReadOnly Property Utility As AcadUtility
            Get
                Return New AcadUtilityClass()
            End Get
        End Property

        Public ReadOnly Property Application As AcadApplication
            Get
                Return CType(AcApp.AcadApplication, AcadApplication)
            End Get
        End Property

        ''' <summary>Redraws: the map's features are shown anew.</summary>
        Public Sub Regen(which As Common.AcRegenType)
            Gis.Map.Platform.AcMapMap.GetCurrentMap().ShowFeatures()
        End Sub

        Private ReadOnly Property Db As Database
            Get
                Return HostApplicationServices.WorkingDatabase
            End Get
        End Property

        Public ReadOnly Property ModelSpace As AcadModelSpace
            Get
                Dim blocks = DirectCast(Db.Find(Db.BlockTableId.Number), BlockTable)
                Return New AcadModelSpaceClass(DirectCast(Db.Find(blocks(BlockTableRecord.ModelSpace).Number), BlockTableRecord))
            End Get
        End Property

        Public ReadOnly Property Database As AcadDatabase
            Get
                Return New AcadDatabase(Db)
            End Get
        End Property

        Public ReadOnly Property DimStyles As AcadDimStyles
            Get
                Return New AcadDimStyles(DirectCast(Db.Find(Db.DimStyleTableId.Number), DimStyleTable))
            End Get
        End Property

        Public ReadOnly Property SelectionSets As AcadSelectionSets
            Get
                Return New AcadSelectionSets(Db.SelectionSets)
            End Get
        End Property

        ''' <summary>A system variable's value; an unknown name raises a COMException.</summary>
        Public Function GetVariable(name As String) As Object
            Dim value = Db.GetVariable(name)
            If value Is Nothing Then Throw New COMException("Error getting system variable " & name, &H80070057)
            Return value
        End Function

        Public Sub SetVariable(name As String, value As Object)
            If Not Db.SetVariable(name, value) Then Throw New COMException("Error setting system variable " & name, &H80070057)
        End Sub

        ''' <summary>The object with the handle; an unknown handle raises a COMException.</summary>
        Public Function HandleToObject(handle As String) As Object
            Dim obj = Db.Find(handle)
            If obj Is Nothing Then Throw New COMException("Unknown handle " & handle, &H80070057)
            Return obj
        End Function
    End Class

    ''' <summary>The document's named selection sets (kept with the drawing while it is open).</summary>
    Public Class AcadSelectionSets
        Private ReadOnly _sets As Dictionary(Of String, AcadSelectionSet)

        Friend Sub New(sets As Dictionary(Of String, AcadSelectionSet))
            _sets = sets
        End Sub

        ''' <summary>The set of that name; an unknown name raises a COMException.</summary>
        Public Function Item(index As Object) As AcadSelectionSet
            Dim found As AcadSelectionSet = Nothing
            If Not _sets.TryGetValue(CStr(index), found) Then Throw New COMException("No selection set " & CStr(index), &H80070057)
            Return found
        End Function

        ''' <summary>A new empty set; a name already in use raises a COMException.</summary>
        Public Function Add(name As String) As AcadSelectionSet
            If _sets.ContainsKey(name) Then Throw New COMException("Duplicate selection set " & name, &H80070057)
            _sets(name) = New AcadSelectionSet()
            Return _sets(name)
        End Function
    End Class

    Public Class AcadSelectionSet
        Implements IEnumerable

        Private ReadOnly _items As New List(Of Entity)

        Friend Sub New()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Public Sub Clear()
            _items.Clear()
        End Sub

        ''' <summary>
        ''' Adds the entities typed on the command line (handles separated by spaces) that pass the
        ''' filter: group code 0 is the DXF name (several may be given, separated by commas).
        ''' </summary>
        Public Sub SelectOnScreen(Optional filterType As Object = Nothing, Optional filterData As Object = Nothing)
            Dim picked = AcadHost.CommandLine.ReadSelection("オブジェクトを選択: ")
            If picked Is Nothing Then Return
            For Each ent In picked.OfType(Of Entity)()
                Dim passes = True
                If filterType IsNot Nothing Then
                    For i = 0 To UBound(filterType)
                        If CInt(filterType(i)) = 0 Then
                            passes = passes AndAlso CStr(filterData(i)).Split(","c).Any(Function(n) String.Equals(n.Trim(), ent.DxfName, StringComparison.OrdinalIgnoreCase))
                        End If
                    Next
                End If
                If passes AndAlso Not _items.Contains(ent) Then _items.Add(ent)
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function
    End Class

    Public Class AcadPreferences
        Public ReadOnly Property Files As New AcadPreferencesFiles()

        Friend Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' The host's folders, in the host's form (backslashes; MONO_IOMAP maps them): its support
    ''' folder is Support beside acad.exe, made at start.
    ''' </summary>
    Public Class AcadPreferencesFiles
        Private ReadOnly _support As String

        Friend Sub New()
            Dim folder = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(AcadPreferencesFiles).Assembly.Location), "Support")
            IO.Directory.CreateDirectory(folder)
            _support = folder.Replace("/"c, "\"c)
        End Sub

        Public ReadOnly Property SupportPath As String
            Get
                Return _support
            End Get
        End Property

        Public ReadOnly Property ToolPalettePath As String
            Get
                Return _support & "\ToolPalette"
            End Get
        End Property

        Public ReadOnly Property CustomIconPath As String
            Get
                Return _support & "\Icons"
            End Get
        End Property
    End Class

    Public Class AcadUtility
        Friend Sub New()
        End Sub

        Public Function AngleToString(angle As Double, unit As Common.AcAngleUnits, precision As Integer) As String
            Return Runtime.Converter.AngleToString(angle, CType(unit, Runtime.AngularUnitFormat), precision)
        End Function

        Public Sub Prompt(message As String)
            Console.Write(message)
        End Sub

        ''' <summary>Asks for an entity (its handle); a cancel raises a COMException.</summary>
        Public Sub GetEntity(ByRef [Object] As Object, ByRef PickedPoint As Object, Optional Prompt As Object = Nothing)
            Do
                Dim obj = AcadHost.CommandLine.ReadObject(If(CStr(Prompt), "オブジェクトを選択: "))
                If obj Is Nothing Then Throw New COMException("入力がキャンセルされました。", &H80020009)
                If TypeOf obj Is Entity Then
                    [Object] = obj
                    PickedPoint = New Double() {0, 0, 0}
                    Return
                End If
            Loop
        End Sub

        ''' <summary>Asks for a point (x,y[,z]); the base point is only the rubber band's. A cancel raises a COMException.</summary>
        Public Function GetPoint(Optional Point As Object = Nothing, Optional Prompt As Object = Nothing) As Object
            Dim p = AcadHost.CommandLine.ReadPoint(If(CStr(Prompt), "点を指定: "))
            If p Is Nothing Then Throw New COMException("入力がキャンセルされました。", &H80020009)
            Return ToComPoint(p.Value)
        End Function

        ''' <summary>The point at a distance and angle (radians) from a point.</summary>
        Public Function PolarPoint(Point As Object, Angle As Double, Distance As Double) As Object
            Dim p = ToPoint3d(Point)
            Return ToComPoint(New Point3d(p.X + Distance * Math.Cos(Angle), p.Y + Distance * Math.Sin(Angle), p.Z))
        End Function
    End Class

    Public Class AcadUtilityClass
        Inherits AcadUtility
    End Class
End Namespace

Namespace Autodesk.AutoCAD.Interop.Common
    Public Enum AcRegenType
        acActiveViewport = 0
        acAllViewports = 1
    End Enum

    Public Enum AcAngleUnits
        acDegrees = 0
        acDegreeMinuteSeconds = 1
        acGrads = 2
        acRadians = 3
    End Enum

    Public Enum ACAD_COLOR
        acByBlock = 0
        acRed = 1
        acYellow = 2
        acGreen = 3
        acCyan = 4
        acBlue = 5
        acMagenta = 6
        acWhite = 7
        acByLayer = 256
    End Enum

    Public Enum AcAlignment
        acAlignmentLeft = 0
        acAlignmentCenter = 1
        acAlignmentRight = 2
        acAlignmentAligned = 3
        acAlignmentMiddle = 4
        acAlignmentFit = 5
        acAlignmentTopLeft = 6
        acAlignmentTopCenter = 7
        acAlignmentTopRight = 8
        acAlignmentMiddleLeft = 9
        acAlignmentMiddleCenter = 10
        acAlignmentMiddleRight = 11
        acAlignmentBottomLeft = 12
        acAlignmentBottomCenter = 13
        acAlignmentBottomRight = 14
    End Enum

    Public Enum AcAttachmentPoint
        acAttachmentPointTopLeft = 1
        acAttachmentPointTopCenter = 2
        acAttachmentPointTopRight = 3
        acAttachmentPointMiddleLeft = 4
        acAttachmentPointMiddleCenter = 5
        acAttachmentPointMiddleRight = 6
        acAttachmentPointBottomLeft = 7
        acAttachmentPointBottomCenter = 8
        acAttachmentPointBottomRight = 9
    End Enum

    Public Enum AcLeaderType
        acLineNoArrow = 0
        acSplineNoArrow = 1
        acLineWithArrow = 2
        acSplineWithArrow = 3
    End Enum

    Public Enum AcRowType
        acUnknownRow = 0
        acDataRow = 1
        acTitleRow = 2
        acHeaderRow = 4
    End Enum

    ''' <summary>COM points are arrays of x, y and z (z may be left out).</summary>
    Friend Module ComPoints
        Function ToPoint3d(value As Object) As Point3d
            Dim a = DirectCast(value, IList)
            Return New Point3d(CDbl(a(0)), CDbl(a(1)), If(a.Count > 2, CDbl(a(2)), 0.0))
        End Function

        Function ToComPoint(p As Point3d) As Double()
            Return New Double() {p.X, p.Y, p.Z}
        End Function
    End Module

    Public Enum AcColor
        acByBlock = 0
        acRed = 1
        acYellow = 2
        acGreen = 3
        acCyan = 4
        acBlue = 5
        acMagenta = 6
        acWhite = 7
        acByLayer = 256
    End Enum

    ''' <summary>A colour value; only its index is kept.</summary>
    Public Class AcadAcCmColor
        Public Property ColorIndex As AcColor = AcColor.acByLayer
    End Class

    ''' <summary>A drawing object seen through COM (implemented by DatabaseServices.Entity).</summary>
    Public Interface AcadEntity
        Property Layer As String
        Property TrueColor As AcadAcCmColor
        ReadOnly Property ObjectName As String
        ReadOnly Property Handle As String
        Property color As ACAD_COLOR
        Sub GetXData(AppName As String, ByRef XDataType As Object, ByRef XDataValue As Object)
        Sub SetXData(XDataType As Object, XDataValue As Object)
        Sub Update()
        Sub Delete()
    End Interface

    Public Interface AcadLine
        Inherits AcadEntity
        ReadOnly Property Angle As Double
        ReadOnly Property Length As Double
    End Interface

    Public Interface AcadCircle
        Inherits AcadEntity
    End Interface

    Public Interface AcadPoint
        Inherits AcadEntity
    End Interface

    Public Interface AcadBlockReference
        Inherits AcadEntity
    End Interface

    Public Interface AcadText
        Inherits AcadEntity
        Property StyleName As String
        Property TextString As String
        Property Alignment As AcAlignment
        Property TextAlignmentPoint As Object
        Sub Rotate(BasePoint As Object, RotationAngle As Double)
    End Interface

    Public Interface AcadMText
        Inherits AcadEntity
        Property InsertionPoint As Object
        Property Height As Double
        Property AttachmentPoint As AcAttachmentPoint
        Sub GetBoundingBox(ByRef MinPoint As Object, ByRef MaxPoint As Object)
    End Interface

    Public Interface AcadPolyline
        Inherits AcadEntity
        Property Closed As Boolean
    End Interface

    Public Interface AcadLeader
        Inherits AcadEntity
    End Interface

    Public Interface AcadDimension
        Inherits AcadEntity
        Property TextOverride As String
    End Interface

    Public Interface AcadDimRotated
        Inherits AcadDimension
    End Interface

    Public Interface AcadDimAligned
        Inherits AcadDimension
    End Interface

    Public Interface AcadTable
        Inherits AcadEntity
        Property StyleName As String
        Sub SetText(row As Integer, col As Integer, pStr As String)
        Sub RecomputeTableBlock(bForceUpdate As Boolean)
    End Interface

    Public Interface AcadTableStyle
        Function GetTextHeight(rowType As AcRowType) As Double
    End Interface

    Public Interface AcadDimStyle
        ReadOnly Property Name As String
    End Interface

    ''' <summary>Model space: its Add methods append a new entity to the model space block.</summary>
    Public Class AcadModelSpace
        Private ReadOnly _block As BlockTableRecord

        Friend Sub New(block As BlockTableRecord)
            _block = block
        End Sub

        Private Function Append(Of T As Entity)(entity As T) As T
            _block.AppendEntity(entity)
            Return entity
        End Function

        Public Function AddLine(StartPoint As Object, EndPoint As Object) As AcadLine
            Return Append(New Line(ToPoint3d(StartPoint), ToPoint3d(EndPoint)))
        End Function

        ''' <summary>The vertices as one flat array, three coordinates a vertex.</summary>
        Public Function AddPolyline(VerticesList As Object) As AcadPolyline
            Dim pl As New Polyline2d()
            For i = 0 To UBound(VerticesList) - 2 Step 3
                pl.Vertices.Add(New Point3d(VerticesList(i), VerticesList(i + 1), VerticesList(i + 2)))
            Next
            Return Append(pl)
        End Function

        Public Function AddText(TextString As String, InsertionPoint As Object, Height As Double) As AcadText
            Dim p = ToPoint3d(InsertionPoint)
            Return Append(New DBText With {.TextString = TextString, .Position = p, .AlignmentPoint = p, .Height = Height})
        End Function

        Public Function AddCircle(Center As Object, Radius As Double) As AcadCircle
            Return Append(New Circle With {.Center = ToPoint3d(Center), .Radius = Radius})
        End Function

        Public Function AddPoint(Point As Object) As AcadPoint
            Return Append(New DBPoint With {.Position = ToPoint3d(Point)})
        End Function

        ''' <summary>Inserts a block of the drawing; a name the drawing lacks raises a COMException as the host does.</summary>
        Public Function InsertBlock(InsertionPoint As Object, Name As String, Xscale As Double, Yscale As Double,
                                    Zscale As Double, Rotation As Double, Optional Password As Object = Nothing) As AcadBlockReference
            Dim db = _block.Database
            ' Looks the block up in the block table, which raises the host's eKeyNotFound for a
            ' name the drawing lacks.
            Dim blockId = DirectCast(db.Find(db.BlockTableId.Number), BlockTable)(Name)
            Return Append(New BlockReference With {.Name = Name, .Position = ToPoint3d(InsertionPoint),
                                                   .ScaleFactors = New Scale3d(Xscale, Yscale, Zscale), .Rotation = Rotation})
        End Function

        Public Function AddMText(InsertionPoint As Object, Width As Double, Text As String) As AcadMText
            Return Append(New MText With {.Location = ToPoint3d(InsertionPoint), .Width = Width, .Contents = Text})
        End Function

        ''' <summary>A leader through the points (x, y, z of each in turn) to its annotation.</summary>
        Public Function AddLeader(PointsArray As Object, Annotation As AcadEntity, Type As AcLeaderType) As AcadLeader
            Dim leader As New Leader With {.LeaderType = Type}
            For i = 0 To UBound(PointsArray) - 2 Step 3
                leader.Vertices.Add(New Point3d(PointsArray(i), PointsArray(i + 1), PointsArray(i + 2)))
            Next
            If Annotation IsNot Nothing Then leader.Annotation = Annotation.Handle
            Return Append(leader)
        End Function

        Public Function AddTable(InsertionPoint As Object, NumRows As Integer, NumColumns As Integer, RowHeight As Double, ColWidth As Double) As AcadTable
            Return Append(New Table With {.Position = ToPoint3d(InsertionPoint), .NumRows = NumRows, .NumColumns = NumColumns,
                                          .RowHeight = RowHeight, .ColumnWidth = ColWidth,
                                          .StyleName = CStr(_block.Database.GetVariable("CTABLESTYLE"))})
        End Function

        ''' <summary>A linear dimension measured along the rotation angle, its line through the location.</summary>
        Public Function AddDimRotated(ExtLine1Point As Object, ExtLine2Point As Object, DimLineLocation As Object, RotationAngle As Double) As AcadDimRotated
            Return Append(New RotatedDimension With {.XLine1Point = ToPoint3d(ExtLine1Point), .XLine2Point = ToPoint3d(ExtLine2Point),
                                                     .DimLinePoint = ToPoint3d(DimLineLocation), .Rotation = RotationAngle})
        End Function

        ''' <summary>A dimension measured along the line between the points, its line through the text position.</summary>
        Public Function AddDimAligned(ExtLine1Point As Object, ExtLine2Point As Object, TextPosition As Object) As AcadDimAligned
            Return Append(New AlignedDimension With {.XLine1Point = ToPoint3d(ExtLine1Point), .XLine2Point = ToPoint3d(ExtLine2Point),
                                                     .DimLinePoint = ToPoint3d(TextPosition)})
        End Function
    End Class

    Public Class AcadModelSpaceClass
        Inherits AcadModelSpace

        Friend Sub New(block As BlockTableRecord)
            MyBase.New(block)
        End Sub
    End Class

    Public Class AcadDatabase
        Private ReadOnly _db As Database

        Friend Sub New(db As Database)
            _db = db
        End Sub

        Public ReadOnly Property Dictionaries As AcadDictionaries
            Get
                Return New AcadDictionaries(_db)
            End Get
        End Property
    End Class

    ''' <summary>The named dictionaries; the stand-in keeps the table styles' ("ACAD_TABLESTYLE").</summary>
    Public Class AcadDictionaries
        Private ReadOnly _db As Database

        Friend Sub New(db As Database)
            _db = db
        End Sub

        ''' <summary>An unknown name raises a COMException.</summary>
        Public Function Item(index As Object) As Object
            If Not String.Equals(CStr(index), "ACAD_TABLESTYLE", StringComparison.OrdinalIgnoreCase) Then
                Throw New COMException("No dictionary " & CStr(index), &H80070057)
            End If
            Return New AcadDictionary(_db.Objects.OfType(Of TableStyle)())
        End Function
    End Class

    Public Class AcadDictionary
        Private ReadOnly _items As IEnumerable(Of TableStyle)

        Friend Sub New(items As IEnumerable(Of TableStyle))
            _items = items
        End Sub

        ''' <summary>The entry of that name (any case); an unknown name raises a COMException.</summary>
        Public Function Item(index As Object) As Object
            Dim found = _items.FirstOrDefault(Function(o) String.Equals(o.Name, CStr(index), StringComparison.OrdinalIgnoreCase))
            If found Is Nothing Then Throw New COMException("No entry " & CStr(index), &H80070057)
            Return found
        End Function
    End Class

    Public Class AcadDimStyles
        Private ReadOnly _styles As List(Of DimStyleTableRecord)

        Friend Sub New(table As DimStyleTable)
            _styles = table.Records().Cast(Of DimStyleTableRecord)().ToList()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _styles.Count
            End Get
        End Property

        Public Function Item(index As Object) As AcadDimStyle
            Return _styles(CInt(index))
        End Function
    End Class
End Namespace
