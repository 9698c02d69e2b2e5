' Reads a fixed-column, Shift_JIS text map file into frame, header and element records, and draws
' their geometry into the active AutoCAD drawing. ReadDMfile sends each line, by its leading
' bytes, to ReadHeader, ReadFrame or ReadElement. The frame and element readers pull their
' follow-on lines from the same reader, so the main loop resumes after each record's data lines.
' ReadFrame sets the lower-left corner and unit scale, which every later coordinate conversion
' uses, so the frame record must come before the elements. When ReadReal is set, elements collect
' Point2d/Point3d values or text records in figData, and the public draw methods turn such
' collections into entities: polylines, layers and text styles go through managed transactions,
' while blocks, circles, points and text go through the COM model space. Throughout, file X
' becomes drawing Y and file Y becomes drawing X.
Imports System.IO
Imports System.Text

Imports System.Math
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Public Class CdmInfo
    Implements IDisposable

    ''' <summary>
    ''' Bound once, when the instance is created, to the database that is working at that moment;
    ''' every transaction below uses this database even if another drawing becomes active later.
    ''' </summary>
    Dim db As Database = HostApplicationServices.WorkingDatabase
    Dim tm As TransactionManager = db.TransactionManager

    ''' <summary>
    ''' Must be assigned before ReadDMfile runs with ReadReal True and before dmSymbol reaches its
    ''' fallback, since ReadElement, ReadLine and dmSymbol dereference it without a check.
    ''' </summary>
    Public optDM As COptionDm
    ''' <summary>
    ''' Elevation taken from the attribute field of the element being read, scaled by ReadElement
    ''' according to the attribute unit; the first ReadLine overload uses it as the Z of every point
    ''' when the zokusei option is on, so it must be set before that element's coordinates are read.
    ''' </summary>
    Public zokuseiz As Double
    ''' <summary>
    ''' Used by Deg2Rad and by the quarter-turn added for vertical text.
    ''' </summary>
    Const PI As Double = 3.1415927

    ''' <summary>
    ''' When True, element and frame reading also consume the coordinate and text lines that follow
    ''' each record, and the frame is drawn; when False those lines stay in the stream and the main
    ''' loop passes over them unless they start with H, M or E.
    ''' </summary>
    Public ReadReal As Boolean      ' READ REAL DATA BLOCK
    '============ FRAME ===========  
    Public Structure dmFrame
        Public exist As Boolean
        Public frmID As String
        Public frmName As String
        Public infoLevel As Integer
        Public titleName As String
        Public modifyNum As Integer ''' modify number
        Public LowerLeft As dmPonit
        Public UperRight As dmPonit
        Public totalElm As Integer
        Public CorUnit As Integer ' 999m,100cm,010mm,001um
    End Structure
    ''' <summary>
    ''' Filled by ReadFrame; LowerLeft is the origin added to every scaled element coordinate, so
    ''' elements read before any frame line are placed relative to (0,0) with a unit scale of 1.
    ''' </summary>
    Public FHeaders As dmFrame
    ''' LAYER HEADER CODE '''
    Public Structure GroupHeader
        ''' <summary>
        ''' Filled by ReadHeader from fixed byte columns of an H line; any number that cannot be
        ''' parsed becomes 0.
        ''' </summary>
        Dim Code As String
        Dim ElmId As String
        Dim Level As Integer
        Dim AllNum As Integer
        Dim GrpNum As Integer
        Dim SrfNum As Integer
        Dim LinNum As Integer
        Dim CirNum As Integer
        Dim ArcNum As Integer
        Dim PntNum As Integer
        Dim DirNum As Integer
        Dim DscNum As Integer
        Dim AttNum As Integer
        Dim GrdNum As Integer
        Dim ManthDate As String
        Dim DigType As Integer
    End Structure
    ''' <summary>
    ''' ReadHeader sorts headers by level: level 1 goes here, level 2 into EHeaders, and every other
    ''' level into OHeaders, each holding boxed GroupHeader copies in file order.
    ''' </summary>
    Public LHeaders As New Collection ''' layer headers
    Public EHeaders As New Collection '''
    Public OHeaders As New Collection '''


    ' DATA DECLARATION 
    Public Structure dmPonit
        ''' <summary>
        ''' For the frame corners Xcor/Ycor hold file X and Y, but ReadDesc stores insertion points
        ''' already swapped into drawing order, with Xcor as drawing X.
        ''' </summary>
        Public Xcor As Double
        Public Ycor As Double
        Public Elv As Double
    End Structure

    Public Enum DmFigType As Integer
        Srf = 1
        Lin = 2
        Cir = 3
        Arc = 4
        Pnt = 5
        Dir = 6
        Des = 7
        Att = 8
    End Enum

    Public Structure ElemRec
        ''' <summary>
        ''' Filled by ReadElement; the trailing numbers are byte widths of each field in the E line,
        ''' and fields are sliced by byte offset, so full-width text counts as two positions.
        ''' </summary>
        Public RecType As String ''' 2 
        Public LayCode As String ''' 2 
        Public ObjCode As String ''' 2 
        Public ElmId As String ''' 4 
        Public Level As Integer ''' 2 
        Public FigTyp As String ''' 2 
        Public RealTyp As Integer ''' 1 
        Public PrcType As Integer ''' 2 
        Public DesType As String ''' 1 
        Public TrsType As Integer ''' 2 
        Public DivType As Integer ''' 1 
        ''' <summary>
        ''' Number of points, or characters for text, in the element; ReadLine stops as soon as this
        ''' many points are collected.
        ''' </summary>
        Public DatNum As Integer ''' 4 
        ''' <summary>
        ''' Number of data lines following the E line; for E5 records it selects an inline point (0)
        ''' or one following line (1).
        ''' </summary>
        Public RecNum As Integer ''' 4 
        Public Xcor As Double ''' 7 
        Public Ycor As Double ''' 7 
        Public AttNum As String ''' 7 
        Public AttTyp As String ''' 7 
        Public AttFormat As String ''' 2 
        Public dateYM As String
        Public IdRepeat As Integer
        ''' <summary>
        ''' Created only when ReadReal is True: Point2d/Point3d values for line-type records, one
        ''' Point3d for points, one dmStDescript for text; otherwise it stays Nothing.
        ''' </summary>
        Public figData As Collection
        ''' <summary>
        ''' Passed by reference to the first ReadLine overload for layer 71 elements in 3D mode.
        ''' </summary>
        Public ContElv As Double ' from RealData
    End Structure
    ''' <summary>
    ''' Each element whose E line parses without an exception is appended here, whether or not
    ''' ReadReal is set; figCodeCount scans it.
    ''' </summary>
    Public Elmnts As New Collection

    ''' CODE-NAME TABLE
    Public Structure StElmCodeName ''' Element roder to use compareing
        ''' <summary>
        ''' One entry per code in ElmCodes, keyed in ElmCode by its name; Count goes up once for
        ''' each E line whose layer code maps to this name.
        ''' </summary>
        Public Code As Integer
        Public Name As String
        Public LayerName As String
        Public Count As Integer
        Public Sub Increment()
            Count += 1
        End Sub
    End Structure

    ''' <summary>
    ''' Keyed by the name from figCodeName; because code 99 maps to the fallback name, every code
    ''' without its own name, including non-numeric ones parsed as 0, still finds an entry.
    ''' </summary>
    Public ElmCode As New Collection
    ''' <summary>
    ''' Order here fixes the order of ElmCode; each code other than 99 must have its own name in
    ''' figCodeName, or two entries would share a key and Collection.Add would throw.
    ''' </summary>
    Private ElmCodes() As Integer _
= {11, 21, 22, 23, 24, 25, 30, 34, 35, 41, 42, 51, 52, _
61, 62, 63, 65, 71, 72, 73, 75, 81, 99}

    ''' Layer mode::  0(by Code), 1:old style )
    Public LayerMode As Integer

    ''' ==================================================================
    ' ACAD RENDERING VARIABLE
    Dim acApp As AcadApplication
    ''' <summary>
    ''' COM handles set by InitAcad; dmSymbol and the text routines draw through acModel, while
    ''' polylines, layers and styles go through the managed database.
    ''' </summary>
    Dim acDoc As AcadDocument
    Dim acModel As AcadModelSpaceClass
    ''' <summary>
    ''' Multiplier from file coordinate units to drawing units, set by ReadFrame from CorUnit; it
    ''' stays 1.0 until a frame line is read.
    ''' </summary>
    Dim UnitScale As Double
    Dim Sybolscale As Double

    ''' <summary>
    ''' Captures the application, its active document and that document's model space, so the COM
    ''' drawing methods target the document that was active at construction.
    ''' </summary>
    Private Sub InitAcad()
        acApp = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        acDoc = acApp.ActiveDocument
        acModel = acDoc.ModelSpace
    End Sub

    ''' <summary>
    ''' Order matters: ElmCode must be built before any element is counted, and UnitScale starts at
    ''' 1 so coordinates read before a frame are unscaled.
    ''' </summary>
    Public Sub New()
        FHeaders.exist = False
        ''' initailize Layer-Structure
        Me.initCodeStruct()
        ' Setting ACAD related
        Me.InitAcad()

        UnitScale = 1.0

    End Sub

    ''' ++++++++++++++++++ Class Public Sub +++++++++++

    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' Only the three COM references are cleared; db, tm and the parsed collections stay set.
        acModel = Nothing
        acDoc = Nothing
        acApp = Nothing
    End Sub

    ''' +++++++++++++++++++ Public Functions ++++++++++++++
    Public Sub AcUpdate()
        ' Zooms to the drawing's extents and redraws, so newly added entities come into view.
        acApp.ZoomExtents()
        acApp.Update()
    End Sub

    ''' <summary>
    ''' Returns L bytes starting at 1-based byte position S, decoded with Encoding.Default. If the
    ''' range runs past the end of buf, the exception is swallowed and an empty string comes back,
    ''' e.g. MidB(buf, 31, 5) on a 20-byte line gives "".
    ''' </summary>
    Public Shared Function MidB(ByRef buf() As Byte, ByVal S As Integer, ByVal L As Integer) As String

        Try
            MidB = Encoding.Default.GetString(buf, S - 1, L)
        Catch
            MidB = ""
        End Try

    End Function

    ' full width character ' Half width character ' Full width  & Half width character

    Public Shared Function ConvSJIS(ByRef S As String) As Byte()

        ' Turns a decoded line back into its Shift_JIS bytes so that column positions count bytes:
        ' a full-width character takes two positions, matching the fixed byte layout.
        Return Encoding.GetEncoding("Shift_JIS").GetBytes(S)
    End Function

    ''' <summary>
    ''' Trims, then parses; empty or non-numeric text gives 0, so a blank field, or one cut off by a
    ''' short line, reads the same as an explicit zero.
    ''' </summary>
    Public Shared Function TryStrToInt(ByVal S As String) As Integer
        Dim Ok As Boolean, I As Integer

        Ok = Integer.TryParse(S.Trim, I)
        If Not Ok Then I = 0
        Return I
    End Function
    ''' <summary>
    ''' Same rule as TryStrToInt: " 0012.5 " gives 12.5 and "" gives 0.
    ''' </summary>
    Public Shared Function TryStrToDouble(ByVal S As String) As Double
        Dim Ok As Boolean, I As Double

        Ok = Double.TryParse(S.Trim, I)
        If Not Ok Then I = 0.0#
        Return I
    End Function

    ''' <summary>
    ''' Reads until Peek reports the end of the stream; the frame and element readers take their
    ''' follow-on lines from the same reader, so after each call the loop continues with the next
    ''' record line instead of re-reading data lines.
    ''' </summary>
    Public Sub ReadDMfile(ByVal inFileName As String)
        '' READ DM-DATA FILE
        ' As file open
        Dim st As StreamReader = Nothing
        Dim bufstr As String
        Dim tmp As String
        Dim cod As String
        Dim elm As String
        Dim buf As Byte() = Nothing

        ' Code page 932 is Shift_JIS, matching ConvSJIS, so the bytes come back unchanged in the
        ' decode/encode round trip.
        st = New System.IO.StreamReader(inFileName, _
            System.Text.Encoding.GetEncoding(932))
        With st
            Try
                Do While .Peek >= 0
                    ' read line 
                    bufstr = .ReadLine
                    ' convert sjis
                    buf = ConvSJIS(bufstr)

                    If buf Is Nothing Then Exit Do
                    ' The first two bytes pick the record kind: H and M need a trailing space,
                    ' while any line whose first byte is E is an element; an empty line gives an
                    ' empty slice, and all other lines, including data lines not consumed by a
                    ' reader, are ignored.
                    tmp = MidB(buf, 1, 2)

                    If tmp = "" Then ''' space row
                    ElseIf tmp = "H " Then
                        ReadHeader(buf)
                    ElseIf tmp = "M " Then
                        cod = MidB(buf, 2, 8)
                        elm = MidB(buf, 31, 5)
                        ReadFrame(buf, st)
                    ElseIf Left(tmp, 1) = "E" Then
                        ReadElement(buf, st)
                    End If
                Loop
            Catch e As Exception
                ' Any exception ends the whole read after a message; records parsed so far stay in
                ' the collections, and Finally always closes the reader.
                MsgBox(e.ToString, MsgBoxStyle.Critical, "ReadDMfile")
            Finally
                .Close()
                .Dispose()
            End Try
        End With
    End Sub

    ''' <summary>
    ''' Parses the M line and the line after it, skips the remaining frame lines and sets UnitScale;
    ''' it must run before the elements, whose coordinates use LowerLeft and UnitScale.
    ''' </summary>
    Private Sub ReadFrame(ByRef inStreamline() As Byte, _
                          ByRef inStream As StreamReader)
        Dim tmp As String, i As Integer
        Dim buf As Byte() = Nothing

        ''' memory the Frame character
        FHeaders.exist = True
        FHeaders.frmID = MidB(inStreamline, 3, 8)
        FHeaders.frmName = MidB(inStreamline, 11, 20)
        FHeaders.infoLevel = TryStrToInt(MidB(inStreamline, 31, 5))
        FHeaders.titleName = MidB(inStreamline, 36, 30)
        FHeaders.modifyNum = TryStrToInt(MidB(inStreamline, 66, 2))

        tmp = inStream.ReadLine()
        buf = ConvSJIS(tmp)
        ' Second frame line: lower-left X in bytes 1-7 and Y in 8-14, upper-right X in 15-21 and Y
        ' in 22-28; these corners are stored without scaling.
        FHeaders.LowerLeft.Xcor = TryStrToDouble(MidB(buf, 1, 7))
        FHeaders.LowerLeft.Ycor = TryStrToDouble(MidB(buf, 8, 7))
        FHeaders.totalElm = TryStrToInt(MidB(buf, 32, 6))
        ''''''
        FHeaders.UperRight.Xcor = TryStrToDouble(MidB(buf, 15, 7))
        FHeaders.UperRight.Ycor = TryStrToDouble(MidB(buf, 22, 7))
        FHeaders.totalElm = TryStrToInt(MidB(buf, 32, 6))
        FHeaders.CorUnit = TryStrToInt(MidB(buf, 45, 3))
        ' CorUnit 1 scales file values by 0.001 and CorUnit 10 by 0.01, so with CorUnit 1 a field
        ' of 12345 becomes 12.345; 999 and any other code leave values unscaled.
        Select Case FHeaders.CorUnit
            Case 1
                UnitScale = 0.001
                Sybolscale = 1.0
            Case 10
                UnitScale = 0.01
                Sybolscale = 1.0
            Case 999
                UnitScale = 1.0
                Sybolscale = 1.0
            Case Else
                UnitScale = 1.0
                Sybolscale = 1.0
        End Select

        ' no using Frame Data
        For i = 1 To 4
            ' Four more fixed frame lines are consumed and discarded so the stream lands on the
            ' modification lines.
            tmp = inStream.ReadLine()
            buf = ConvSJIS(tmp)
        Next

        ' Each modification record spans three lines, so modifyNum 2 skips six lines; a zero or
        ' unparsable count skips none.
        If FHeaders.modifyNum > 0 Then
            ''' 1 modality uses 3 line 
            For i = 1 To FHeaders.modifyNum * 3
                tmp = inStream.ReadLine()
                buf = ConvSJIS(tmp)
            Next
        End If

        '''''' DRAWING FRAME
        If ReadReal Then
            '''''''
            Dim prev As Point2d
            Dim coll As New Collection
            ' Corners go in as (file Y, file X) because file X is the drawing's Y axis; the order
            ' lower-left, lower-right, upper-right, upper-left keeps the closed outline from
            ' crossing itself.
            prev = New Point2d(FHeaders.LowerLeft.Ycor, FHeaders.LowerLeft.Xcor)
            coll.Add(prev)
            prev = New Point2d(FHeaders.UperRight.Ycor, FHeaders.LowerLeft.Xcor)
            coll.Add(prev)
            prev = New Point2d(FHeaders.UperRight.Ycor, FHeaders.UperRight.Xcor)
            coll.Add(prev)
            prev = New Point2d(FHeaders.LowerLeft.Ycor, FHeaders.UperRight.Xcor)
            coll.Add(prev)

            ' Drawn closed on layer 0 at elevation 0 with colour index 256 (ByLayer).
            Lwply2DPoints(coll, 0.0, "0", 256, True)

        End If
    End Sub

    ''' <summary>
    ''' Parses one H line into a GroupHeader; a failure shows a message and drops only this header.
    ''' </summary>
    Private Sub ReadHeader(ByRef inStreamLine() As Byte)
        '''' GROUP & LAYER HEADER
        Try
            Dim hdr As GroupHeader
            ' Code from bytes 3-6, element ID 13-16, level 17-18, then ten five-byte counts from
            ' byte 19, a one-byte GrdNum at 69, the date at 70-73 and the type at 82-83.
            hdr.Code = MidB(inStreamLine, 3, 4)
            hdr.ElmId = MidB(inStreamLine, 13, 4)
            hdr.Level = TryStrToInt(MidB(inStreamLine, 17, 2))
            hdr.AllNum = TryStrToInt(MidB(inStreamLine, 19, 5))
            hdr.GrpNum = TryStrToInt(MidB(inStreamLine, 24, 5))
            hdr.SrfNum = TryStrToInt(MidB(inStreamLine, 29, 5))
            hdr.LinNum = TryStrToInt(MidB(inStreamLine, 34, 5))
            hdr.CirNum = TryStrToInt(MidB(inStreamLine, 39, 5))
            hdr.ArcNum = TryStrToInt(MidB(inStreamLine, 44, 5))
            hdr.PntNum = TryStrToInt(MidB(inStreamLine, 49, 5))
            hdr.DirNum = TryStrToInt(MidB(inStreamLine, 54, 5))
            hdr.DscNum = TryStrToInt(MidB(inStreamLine, 59, 5))
            hdr.AttNum = TryStrToInt(MidB(inStreamLine, 64, 5))
            hdr.GrdNum = TryStrToInt(MidB(inStreamLine, 69, 1))
            hdr.ManthDate = MidB(inStreamLine, 70, 4)
            hdr.DigType = TryStrToInt(MidB(inStreamLine, 82, 2))

            Select Case hdr.Level
                Case 1
                    LHeaders.Add(hdr)
                Case 2
                    EHeaders.Add(hdr)
                Case Else
                    ''' unknown level
                    OHeaders.Add(hdr)
            End Select

        Catch e As Exception
            MsgBox(e.Message, MsgBoxStyle.Critical, "ReadHeader")
        End Try
    End Sub

    ''' <summary>
    ''' Parses one E line; when ReadReal is set it also reads the element's data lines from the
    ''' stream, so the main loop resumes after them, then stores the record and counts it under its
    ''' layer code name.
    ''' </summary>
    Private Sub ReadElement(ByRef inStreamline() As Byte, _
                            ByRef inStream As StreamReader)
        Dim tmp As String
        Dim el As New ElemRec

        Try
            ' E line columns: record type 1-2, layer code 3-4, object code 5-6, element ID 13-16;
            ' a line shorter than a field leaves that field empty or 0.
            el.RecType = MidB(inStreamline, 1, 2)
            el.LayCode = MidB(inStreamline, 3, 2)
            el.ObjCode = MidB(inStreamline, 5, 2)
            el.ElmId = MidB(inStreamline, 13, 4)
            el.Level = TryStrToInt(MidB(inStreamline, 17, 2))
            el.FigTyp = MidB(inStreamline, 19, 2)
            el.RealTyp = TryStrToInt(MidB(inStreamline, 21, 1))
            el.PrcType = TryStrToInt(MidB(inStreamline, 22, 2))
            el.DesType = MidB(inStreamline, 24, 1)
            el.TrsType = TryStrToInt(MidB(inStreamline, 25, 2))
            el.DivType = TryStrToInt(MidB(inStreamline, 27, 1))
            el.DatNum = TryStrToInt(MidB(inStreamline, 28, 4))
            el.RecNum = TryStrToInt(MidB(inStreamline, 32, 4))
            el.Xcor = TryStrToDouble(MidB(inStreamline, 36, 7))
            el.Ycor = TryStrToDouble(MidB(inStreamline, 43, 7))
            ' The attribute number field doubles as the elevation source for zokuseiz.
            el.AttNum = MidB(inStreamline, 50, 7)
            tmp = el.AttNum.Trim()
            ' A blank attribute gives elevation 0. With ReadReal, the unit option picks the
            ' divisor: metres as is, centimetres /100, anything else /1000, so "12345" becomes
            ' 12.345; without ReadReal it is always /1000. Non-numeric text throws, which skips
            ' storing this element but not counting it.
            If tmp.Length <= 0 Then
                zokuseiz = 0.0
            Else
                If ReadReal Then
                    Select Case optDM.ZokuseiUnit
                        Case COptionDm.eZokuseiUnit.m
                            zokuseiz = tmp
                        Case COptionDm.eZokuseiUnit.cm
                            zokuseiz = CDbl(tmp) / 100.0
                        Case Else
                            zokuseiz = CDbl(tmp) / 1000.0
                    End Select
                Else
                    zokuseiz = CDbl(tmp) / 1000.0
                End If
            End If

            el.AttTyp = MidB(inStreamline, 57, 7)
            el.AttFormat = MidB(inStreamline, 64, 2)
            el.dateYM = MidB(inStreamline, 66, 7)
            el.IdRepeat = TryStrToInt(MidB(inStreamline, 84, 1))

            ''''''' DRAWING ELEMENT
            If ReadReal Then
                el.figData = New Collection
                Select Case el.RecType
                    ' Line-like records. In 3D mode, layer 71 uses the first ReadLine overload,
                    ' whose points can take zokuseiz as Z; other layers use the second overload
                    ' with readElv True, giving file Z for type 3. In 2D mode the first overload
                    ' sees drw3D False and yields only Point2d.
                    Case "E1", "E2", "E6"
                        If optDM.drw3D Then
                            If el.LayCode = "71" Then   ' CONTOUR
                                ReadLine(inStream, el.RealTyp, el.RecNum, el.DatNum, el.ContElv, el.figData)
                            Else
                                ReadLine(inStream, el.RealTyp, el.RecNum, el.DatNum, el.figData, optDM.drw3D)
                            End If
                        Else
                            ReadLine(inStream, el.RealTyp, el.RecNum, el.DatNum, 0.0, el.figData)
                        End If

                    Case "E5"   ' point
                        ' RecNum 0 means the point is the X/Y of the E line itself, and 1 means
                        ' one data line follows; any other value reads nothing and leaves figData
                        ' empty.
                        If el.RecNum = 0 Then
                            Me.ReadPoint(el.Xcor, el.Ycor, el.figData)
                        ElseIf el.RecNum = 1 Then
                            ReadPoint(inStream, el.figData)
                        End If

                    ' Text: DesType 1 or 2 selects two-byte or ASCII text, DatNum is the character
                    ' count and RecNum the number of text lines.
                    Case "E7"
                        ' writing dirction
                        ' character
                        Me.ReadDesc(el.Xcor, el.Ycor, inStream, Me.TryStrToInt(el.DesType), _
                           el.DatNum, el.RecNum, el.figData)
                End Select
            End If
            ''''''''''''  DRAW ENDS
            Elmnts.Add(el)

        Catch e As Exception
            MsgBox(e.Message, MsgBoxStyle.Critical, "ReadElement")
        End Try

        ' count number by each element
        Me.ElmCode(figCodeName(TryStrToInt(el.LayCode))).Increment()

    End Sub

    '' ++++++++++++ Get Name of figure element +++++++++++
    Public Function figCodeName(ByVal inCode As String) As String
        ' Maps a layer code to its display name; Integer arguments arrive converted to text, so 21
        ' and "21" match but "021" does not. Every unlisted code, including the fallback name
        ' itself, gets the fallback name.
        Select Case inCode
            Case "11" : Return "境界"
            Case "21" : Return "道路"
            Case "22" : Return "道路施設"
            Case "23" : Return "鉄道"
            Case "24" : Return "鉄道施設"
            Case "25" : Return "線形図"
            Case "30" : Return "建物"
            Case "34" : Return "付属物"
            Case "35" : Return "建物記号"
            Case "41" : Return "公共小物体"
            Case "42" : Return "その他小物体"
            Case "51" : Return "水部"
            Case "52" : Return "水部関連物"
            Case "61" : Return "法面"
            Case "62" : Return "諸地・場地"
            Case "63" : Return "植生"
            Case "65" : Return "用地"
            Case "71" : Return "等高線"
            Case "72" : Return "変形地"
            Case "73" : Return "基準点"
            Case "75" : Return "DTM"
            Case "81" : Return "注記"
            Case Else : Return "未定義"
        End Select

    End Function

    ''' <summary>
    ''' Counts stored elements whose LayCode equals inCode exactly and returns the name followed by
    ''' the count in parentheses, e.g. three elements with "21" give the name and "(3)"; no match
    ''' returns an empty string.
    ''' </summary>
    Public Function figCodeCount(ByVal inCode As String) As String
        Dim cnt As Integer = 0
        Dim el As ElemRec

        For Each el In Elmnts
            If el.LayCode = inCode Then cnt += 1
        Next
        ''''
        If cnt > 0 Then
            Return Me.figCodeName(inCode) & "(" & cnt & ")"
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Compares against CStr(inCode), so 5 looks for "5", never "05"; the listed codes all have two
    ''' digits, so for them it matches the string form.
    ''' </summary>
    Public Function figCodeCount(ByVal inCode As Integer) As String
        Dim cnt As Integer = 0
        Dim el As ElemRec
        For Each el In Elmnts
            If el.LayCode = CStr(inCode) Then cnt += 1
        Next
        ''''
        If cnt > 0 Then
            Return Me.figCodeName(inCode) & "(" & cnt & ")"
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Every name figCodeName can return is a key in ElmCode, so the lookup succeeds for any input;
    ''' unknown codes resolve to the fallback entry, whose code is 99.
    ''' </summary>
    Public Function figCodeLayName(ByVal inCode As String) As String
        Dim el As StElmCodeName

        el = ElmCode.Item(Me.figCodeName(inCode))

        '''
        If Me.LayerMode = 0 Then
            ' In mode 0 an existing layer named by the numeric code (for example "21") wins over
            ' the generated "dm" name; the layer table is only read, and the open/close
            ' transaction is disposed without a commit.
            Dim ta As Transaction = tm.StartOpenCloseTransaction
            Try
                Dim lt As LayerTable = _
                  ta.GetObject(db.LayerTableId, OpenMode.ForRead, False)
                Dim lname As String
                lname = el.Code.ToString
                If lt.Has(lname) Then
                    Return lname
                Else
                    Return el.LayerName
                End If

            Finally
                ta.Dispose()
            End Try
        Else
            Return el.LayerName
        End If

    End Function

    ''' <summary>
    ''' Rebuilds ElmCode from ElmCodes; el is reused, but Collection.Add stores a boxed copy, so
    ''' each entry keeps its own values, with Count 0 and a layer name of "dm" plus the code's name.
    ''' </summary>
    Private Sub initCodeStruct()
        Dim el As StElmCodeName
        ElmCode.Clear()
        Dim j As Integer
        For j = 0 To ElmCodes.Length - 1
            el.Code = ElmCodes(j)
            el.Name = Me.figCodeName(ElmCodes(j))
            el.LayerName = "dm" + el.Name
            Me.ElmCode.Add(el, el.Name)
        Next
    End Sub

    ''' ==========================================================================================
    ''' READ ELEMENT DATA FROM A FILE
    ''' ==========================================================================================

    '' ++++++++++++ Get DESCRIPTION Data +++++++++++

    Private Sub ReadDesc(ByVal inXcor As Double, ByVal inYcor As Double, ByRef inStream As StreamReader, _
                         ByVal inDescType As Integer, ByVal inStrNum As Integer, ByVal inRecNum As Integer, _
                         ByVal resColl As Collection)
        ' Builds one dmStDescript from the E7 line's position and its text lines and adds it to
        ' resColl.
        Dim Size As Integer, I As Integer
        Dim el As New dmStDescript
        Dim buf As Byte() = Nothing
        Dim tmp As String = Nothing

        Try
            ' The position is swapped into drawing order here: file X (scaled, plus the frame's
            ' lower-left X) becomes Ycor and file Y becomes Xcor, which dmDrwDescript then uses
            ' directly as drawing X and Y.
            el.insPt.Ycor = inXcor * UnitScale + FHeaders.LowerLeft.Xcor
            el.insPt.Xcor = inYcor * UnitScale + FHeaders.LowerLeft.Ycor
            el.insPt.Elv = 0.0
            ' Type 1 text stores each character as two byte positions, so 4 characters need Size
            ' 8; type 2 is one byte each. Any other type leaves Size 0 and an empty text.
            If inDescType = 1 Then
                el.isAscii = False
                Size = inStrNum * 2
                el.strNum = Size
            ElseIf inDescType = 2 Then
                el.isAscii = True
                Size = inStrNum
                el.strNum = Size
            End If
            For I = 0 To inRecNum - 1
                ''' READ AND CODING DESCRIPTION TEXT
                buf = ConvSJIS(inStream.ReadLine())
                ' Only the first text line carries the layout: a 1 in column 1 means vertical, the
                ' angle is in columns 2-8, and size and pitch are in tenths, so "00025" gives 2.5.
                If I = 0 Then
                    If MidB(buf, 1, 1) = "1" Then
                        el.isVert = True
                    Else
                        el.isVert = False
                    End If
                    el.strAngle = MidB(buf, 2, 7)
                    el.size = MidB(buf, 9, 5) * 0.1
                    el.Pitch = MidB(buf, 14, 5) * 0.1
                End If
                ' The text portion of every line, from byte 21 to the line's end, is appended; the
                ' joined text is then cut to Size characters, dropping anything beyond the
                ' declared length.
                tmp += MidB(buf, 21, buf.Length - 21 + 1)
            Next I

            el.strDesc = Left(tmp, Size)
            resColl.Add(el)

        Catch e As Exception
            MsgBox(e.Message, MsgBoxStyle.Critical, "ReadDesc")
        End Try

    End Sub

    '' ++++++++++++ Get XYZ Data +++++++++++
    Private Sub GetXYZ(ByVal recLine() As Byte, ByVal Idx As Integer, _
                      ByRef x As Double, ByRef y As Double, ByRef z As Double)
        ' Reads three 7-byte fields from Idx; X and Y are scaled and offset by the frame's
        ' lower-left, while Z is only scaled. With UnitScale 0.001 and LowerLeft.Xcor 1000,
        ' "0012345" gives 1012.345. A blank field cannot be converted and throws to the caller.
        x = MidB(recLine, Idx + 0, 7) * UnitScale + FHeaders.LowerLeft.Xcor
        y = MidB(recLine, Idx + 7, 7) * UnitScale + FHeaders.LowerLeft.Ycor
        z = MidB(recLine, Idx + 14, 7) * UnitScale
    End Sub

    Private Sub GetXY(ByVal recLine() As Byte, ByVal Idx As Integer, _
                      ByRef x As Double, ByRef y As Double)
        ' Same as GetXYZ for the first two fields only.
        x = MidB(recLine, Idx + 0, 7) * UnitScale + FHeaders.LowerLeft.Xcor
        y = MidB(recLine, Idx + 7, 7) * UnitScale + FHeaders.LowerLeft.Ycor
    End Sub

    '' ++++++++++++ Get RealData in One Line +++++++++++

    ' Range 2,3(xy,xyz)
    Private Sub ReadLine(ByRef inStream As StreamReader, ByVal inDataTyp As Integer, _
                      ByVal inRecNum As Integer, ByVal inDataNum As Integer, _
                      ByRef resElv As Double, ByVal resColl As Collection)
        ' Reads inRecNum data lines and collects up to inDataNum points; the Z source depends on
        ' drw3D and zokusei, and when zokusei is on every Point3d it builds gets zokuseiz.
        Dim i As Integer, X As Integer
        Dim x1 As Double, y1 As Double, z1 As Double
        Dim buf As Byte() = Nothing

        ' Only types 2 (XY) and 3 (XYZ) produce points; for other types the lines are still read,
        ' so the stream keeps its place, and clearing the ByVal parameter leaves the caller's
        ' collection untouched.
        If (inDataTyp = 2) Or (inDataTyp = 3) Then
            ' no action
        Else
            resColl = Nothing   ' other data
        End If

        Try
            For i = 1 To inRecNum
                buf = ConvSJIS(inStream.ReadLine())
                If inDataTyp = 2 Then
                    If optDM.drw3D And optDM.zokusei Then
                        ' Type 2 holds 14-byte XY pairs at X = 1, 15, 29, 43, 57, 71, so six pairs
                        ' per line; the test 85 > 71 ends the line.
                        X = 1
                        Do
                            Me.GetXY(buf, X, x1, y1)
                            Dim prev1 As New Point3d(y1, x1, zokuseiz)
                            resColl.Add(prev1)
                            ' Count covers the whole collection, which starts empty for each
                            ' element, so returning at inDataNum ignores the unused fields of the
                            ' last line; any further data lines stay in the stream.
                            If resColl.Count >= inDataNum Then Exit Sub
                            X += 7 * 2
                        Loop Until X > 65 + 6
                    Else
                        X = 1
                        Do
                            Me.GetXY(buf, X, x1, y1)
                            Dim prev2 As New Point2d(y1, x1)
                            resColl.Add(prev2)
                            If resColl.Count >= inDataNum Then Exit Sub
                            X += 7 * 2
                        Loop Until X > 65 + 6
                    End If
                ElseIf inDataTyp = 3 Then
                    If optDM.drw3D Then
                        If optDM.zokusei Then
                            ' Type 3 holds 21-byte XYZ triples at X = 1, 22, 43, 64, four per
                            ' line; with zokusei the file Z is read but replaced by zokuseiz.
                            X = 1
                            Do
                                Me.GetXYZ(buf, X, x1, y1, z1)
                                Dim prev3 As New Point3d(y1, x1, zokuseiz)
                                resColl.Add(prev3)
                                If resColl.Count >= inDataNum Then Exit Sub
                                X += 7 * 3
                            Loop Until X > 58 + 6
                        Else
                            X = 1
                            Do
                                Me.GetXYZ(buf, X, x1, y1, z1)
                                Dim prev3 As New Point3d(y1, x1, z1)
                                resColl.Add(prev3)
                                If resColl.Count >= inDataNum Then Exit Sub
                                X += 7 * 3
                            Loop Until X > 58 + 6
                        End If
                    Else
                        ' In 2D mode type 3 keeps only X and Y.
                        X = 1
                        Do
                            Me.GetXYZ(buf, X, x1, y1, z1)
                            Dim prev2 As New Point2d(y1, x1)
                            resColl.Add(prev2)
                            If resColl.Count >= inDataNum Then Exit Sub
                            X += 7 * 3
                        Loop Until X > 58 + 6
                    End If
                End If
            Next i

        Catch e As Exception
            MsgBox(e.Message, MsgBoxStyle.Critical, "ReadLine")
        End Try

    End Sub

    ''' <summary>
    ''' Same layout as the first overload, but the choice is explicit: type 2 always gives Point2d,
    ''' and type 3 gives Point3d with file Z only when readElv is True.
    ''' </summary>
    Private Sub ReadLine(ByRef inStream As StreamReader, ByVal inDataTyp As Integer, _
                      ByVal inRecNum As Integer, ByVal inDataNum As Integer, _
                      ByVal resColl As Collection, ByVal readElv As Boolean)
        Dim i As Integer, X As Integer
        Dim x1 As Double, y1 As Double, z1 As Double
        Dim buf As Byte() = Nothing

        If (inDataTyp = 2) Or (inDataTyp = 3) Then
            ' no action
        Else
            resColl = Nothing   ' other data
        End If

        Try
            With inStream
                For i = 1 To inRecNum
                    buf = ConvSJIS(.ReadLine)
                    If inDataTyp = 2 Then
                        X = 1
                        Do
                            Me.GetXY(buf, X, x1, y1)
                            Dim prev1 As New Point2d(y1, x1)
                            resColl.Add(prev1)
                            If resColl.Count >= inDataNum Then Exit Sub
                            X += 7 * 2
                        Loop Until X > 65 + 6

                    ElseIf inDataTyp = 3 Then
                        If readElv Then
                            X = 1
                            Do
                                Me.GetXYZ(buf, X, x1, y1, z1)
                                Dim prev2 As New Point3d(y1, x1, z1)
                                resColl.Add(prev2)
                                If resColl.Count >= inDataNum Then Exit Sub
                                X += 7 * 3
                            Loop Until X > 58 + 6
                        Else
                            X = 1
                            Do
                                Me.GetXYZ(buf, X, x1, y1, z1)
                                Dim prev2 As New Point2d(y1, x1)
                                resColl.Add(prev2)
                                If resColl.Count >= inDataNum Then Exit Sub
                                X += 7 * 3
                            Loop Until X > 58 + 6
                        End If
                    End If

                Next i
            End With

        Catch e As Exception
            MsgBox(e.Message, MsgBoxStyle.Critical, "ReadLine")
        End Try
    End Sub
    '' ++++++++++++ Get Number +++++++++++
    Private Sub ReadPoint(ByRef inStream As StreamReader, ByVal resColl As Collection)
        Dim line As String
        Dim buf As Byte()

        ' The line is read outside the Try, so a read failure goes to ReadElement's handler; the
        ' data line holds X in bytes 1-7 and Y in 8-14, stored as (Y, X, 0).
        line = inStream.ReadLine
        buf = ConvSJIS(line)

        Try
            Dim prev As New Point3d( _
                    (MidB(buf, 8, 7) * UnitScale + FHeaders.LowerLeft.Ycor), _
                    (MidB(buf, 1, 7) * UnitScale + FHeaders.LowerLeft.Xcor), _
                    0.0#)
            resColl.Add(prev)

        Catch e As Exception
            MsgBox(e.Message, MsgBoxStyle.Critical, "ReadPoint- Existing RealData")
        End Try
    End Sub

    '' ++++++++++++ Get one Point +++++++++++
    Private Sub ReadPoint(ByVal inXcor As Double, ByVal inYcor As Double, _
                           ByVal resColl As Collection)

        Try
            ' The E line's own coordinates, scaled and offset like data-line values, swapped into
            ' drawing order, with Z 0.
            Dim prev As New Point3d(inYcor * UnitScale + FHeaders.LowerLeft.Ycor, _
                        inXcor * UnitScale + FHeaders.LowerLeft.Xcor, _
                        0.0#)
            resColl.Add(prev)

        Catch e As Exception
            MsgBox(e.Message, MsgBoxStyle.Critical, "ReadPoint- Typycal")
        End Try
    End Sub


    ''' ==========================================================================================
    ''' DRAWING ELEMENT DATA ON AutoCAD
    ''' ==========================================================================================

    Public Sub drw3dply(ByRef in2Dcollection As Collection, ByVal inLayerName As String, _
                        ByVal inColor As Integer)
        ' ACAD Layer Setting 
        Me.CheckLayer(inLayerName)
        ' The layer is ensured in its own committed transaction before this one starts. Entries
        ' must be Point3d, so a collection of Point2d fails the loop's cast and the error is only
        ' traced.
        Dim ovrts As Point3d
        Dim smpl3D As Polyline3d
        Dim ta As Transaction = tm.StartTransaction
        Dim ld As New Point3dCollection

        Try
            ' Get the polyline points
            For Each ovrts In in2Dcollection
                ld.Add(ovrts)
            Next
            ' An open simple 3D polyline through the points in collection order.
            smpl3D = New Polyline3d(Poly3dType.SimplePoly, ld, False)
            With smpl3D
                .Layer = inLayerName
                .ColorIndex = inColor
            End With

            ' Model space is opened for write through the same transaction manager; if anything
            ' fails, the transaction is disposed uncommitted and the polyline is not added.
            Dim blktbl As BlockTable = tm.GetObject(db.BlockTableId, _
                                    OpenMode.ForRead, False)
            Dim blkrec As BlockTableRecord = tm.GetObject( _
                blktbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite, False)
            blkrec.AppendEntity(smpl3D)

            tm.AddNewlyCreatedDBObject(smpl3D, True)
            ta.Commit()
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message)
        Finally
            ta.Dispose()
        End Try
    End Sub
    Public Sub Lwply2DPoints(ByRef in2Dcollection As Collection, ByVal cntElv As Double, _
                            ByVal inLayerName As String, ByVal inColor As Integer, _
                            ByVal inClose As Boolean)
        ' ACAD Layer Setting 
        Me.CheckLayer(inLayerName)
        ' Entries must be Point2d; vertex index i starts at 0, and each vertex is appended with
        ' zero bulge and widths.
        Dim i As Integer
        Dim ovrts As Point2d
        Dim smpl As Polyline
        Dim ta As Transaction = tm.StartTransaction
        smpl = New Polyline

        Try
            ' Get the polyline points
            For Each ovrts In in2Dcollection
                smpl.AddVertexAt(i, ovrts, 0.0#, 0.0#, 0.0#)
                i += 1
            Next
            With smpl
                ' Elevation sets the height of the whole planar polyline, which is how one height
                ' is given to a 2D shape.
                .Elevation = cntElv
                .Closed = inClose
                .Layer = inLayerName
                .ColorIndex = inColor
            End With

            Dim blktbl As BlockTable = tm.GetObject( _
                        db.BlockTableId, OpenMode.ForRead, False)
            Dim blkrec As BlockTableRecord = tm.GetObject( _
                blktbl(BlockTableRecord.ModelSpace), OpenMode.ForWrite, False)
            blkrec.AppendEntity(smpl)
            tm.AddNewlyCreatedDBObject(smpl, True)
            ta.Commit()
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message)
        Finally
            ta.Dispose()
        End Try
    End Sub

    ''' +++++++++++++ CHECK SYSTEM VARIABLE +++++++++++++++
    Public Sub CheckTextStyle()

        ' Creates each of the two text styles used by the text routines when it is missing, from
        ' simplex.shx with big font extfont2.shx; call it before dmDrwDescript, which assigns
        ' these style names.
        Dim ta As Transaction = tm.StartTransaction
        Dim style As String
        Dim txtStyleTabRec As TextStyleTableRecord
        ' open the text style table for write
        Dim textStyleTable As _
                TextStyleTable = tm.GetObject(db.TextStyleTableId, _
                                      OpenMode.ForWrite, False)
        Try
            Try
                style = "横書き"
                ' Indexing by name throws when the style is absent, and that exception is the
                ' signal to create it.
                Try
                    Dim textStyleid As ObjectId = textStyleTable(style)
                Catch ey As Exception
                    txtStyleTabRec = New TextStyleTableRecord
                    With txtStyleTabRec
                        .Name = style
                        .FileName = "simplex.shx"
                        .BigFontFileName = "extfont2.shx"
                    End With
                    textStyleTable.Add(txtStyleTabRec)
                    tm.AddNewlyCreatedDBObject(txtStyleTabRec, True)
                End Try

                ' The second style is the one marked vertical; dmDrwVertDesc assigns it.
                style = "縦書き"
                Try
                    Dim textStyleid As ObjectId = textStyleTable(style)
                Catch ey As Exception
                    txtStyleTabRec = New TextStyleTableRecord
                    With txtStyleTabRec
                        .Name = style
                        .IsVertical = True
                        .FileName = "simplex.shx"
                        .BigFontFileName = "extfont2.shx"
                    End With
                    textStyleTable.Add(txtStyleTabRec)
                    tm.AddNewlyCreatedDBObject(txtStyleTabRec, True)
                End Try

                ' One commit covers both additions; when neither was needed, the table is
                ' committed unchanged.
                ta.Commit()
            Catch e As Exception
                MsgBox(e.Message, MsgBoxStyle.Critical, "CheckStyle")
            End Try

        Finally
            ta.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Creates the named layer with default properties when the table indexer throws for a missing
    ''' name; for an existing layer the transaction is disposed uncommitted, so nothing changes.
    ''' </summary>
    Private Sub CheckLayer(ByVal inLayerName As String)
        Dim ta As Transaction = tm.StartTransaction
        Try
            Dim layers As LayerTable = tm.GetObject(db.LayerTableId, OpenMode.ForWrite, False)
            Try
                Dim layid As ObjectId = layers(inLayerName)
            Catch eexp As Exception
                ' principal stream layer
                Dim layertr As New LayerTableRecord
                With layertr
                    .Name = inLayerName
                End With
                ' -- add layer
                layers.Add(layertr)
                tm.AddNewlyCreatedDBObject(layertr, True)
                ta.Commit()
            End Try
        Catch e As Exception
            MsgBox(e.Message)
        Finally
            ta.Dispose()
        End Try
    End Sub

    Public Structure dmStDescript
        ''' <summary>
        ''' Produced by ReadDesc: insPt is already in drawing X/Y order, strNum is the byte-position
        ''' count, and strAngle is in degrees.
        ''' </summary>
        Public insPt As dmPonit
        Public strNum As Integer
        Public isAscii As Boolean   ' ASCII TEXT or JIS(SHIFT_JIS) TEXT
        Public isVert As Boolean
        Public strDesc As String
        Public strAngle As Double
        Public size As Double
        Public Pitch As Double
    End Structure

    ''' <summary>
    ''' For each Point3d, inserts the block named by layer code, object code and "00" at scale 1 and
    ''' rotation 0, e.g. codes "41" and "01" give block "410100". When the insert throws, a fallback
    ''' mark chosen by the MapSym option goes on the layer of the fallback code.
    ''' </summary>
    Public Sub dmSymbol(ByRef in2Dcollection As Collection, ByVal LayCode As String, ByVal ObjCode As String, _
                        ByVal inLayerName As String, ByVal inColor As Integer)
        Dim pt(2) As Double
        Dim cirO As AcadCircle
        Dim ptO As AcadPoint    ' Point(0,0)
        Dim txt As AcadText
        Dim BlkRef As AcadBlockReference
        ' TEXTSIZE sizes the fallback marks: the circle radius is half of it, and the code text
        ' uses it as its height.
        Dim ts As Double = CType(acDoc.GetVariable("TEXTSIZE"), Double)
        ''' layerName 
        Dim blkName As String = LayCode + ObjCode

        ' ACAD Layer Setting
        Me.CheckLayer(inLayerName)

        Dim icol As New AcadAcCmColor
        For Each pt3 As Point3d In in2Dcollection

            pt(0) = pt3.X
            pt(1) = pt3.Y
            pt(2) = pt3.Z
            ' display 
            Try
                BlkRef = acModel.InsertBlock(pt, blkName + "00", 1.0, 1.0, 1.0, 0.0)
                With BlkRef
                    .Layer = inLayerName
                End With

            Catch e1 As Exception
                Try
                    ' Passing the fallback name resolves to the entry for code 99, so all fallback
                    ' marks share one layer, created here if missing.
                    Dim lay As String = Me.figCodeLayName("未定義")
                    Me.CheckLayer(lay)
                    icol.ColorIndex = AcColor.acByLayer
                    ' no exist
                    Select Case optDM.MapSym
                        Case COptionDm.eMapSymbole.cir
                            ' make circle in drawing.
                            cirO = acModel.AddCircle(pt, ts * 0.5)
                            With cirO
                                .TrueColor = icol
                                .Layer = lay
                            End With

                        Case COptionDm.eMapSymbole.pnt
                            ptO = acModel.AddPoint(pt)
                            With ptO
                                .Layer = lay
                                .TrueColor = icol
                            End With

                        Case COptionDm.eMapSymbole.no
                            ' make symbol(by Alignment Center) if not exixt a symbol called
                            txt = Me.acModel.AddText(blkName, pt, ts)
                            With txt
                                .Alignment = AcAlignment.acAlignmentMiddleCenter
                                .TextAlignmentPoint = pt
                                .TrueColor = icol
                                .Layer = lay
                            End With

                        ' This option draws nothing.
                        Case COptionDm.eMapSymbole.na

                    End Select

                Catch e2 As Exception
                    System.Diagnostics.Trace.WriteLine(e2.Message)
                End Try
            End Try

        Next

    End Sub

    ''' <summary>
    ''' Draws each dmStDescript as one text entity, horizontal or vertical by isVert, with the
    ''' stored angle converted from degrees, then puts it on inLayerName with ByLayer colour;
    ''' CheckTextStyle must run first so the style names exist.
    ''' </summary>
    Public Sub dmDrwDescript(ByRef inDescColl As Collection, ByVal LayCode As String, ByVal ObjCode As String, _
                            ByVal inLayerName As String, ByVal inColor As Integer)
        ' ACAD Layer Setting     
        Dim el As dmStDescript
        Dim txt As AcadText = Nothing
        Dim pt(2) As Double
        Dim icol As New AcadAcCmColor
        icol.ColorIndex = AcColor.acByLayer

        Me.CheckLayer(inLayerName)
        Try
            For Each el In inDescColl
                pt(0) = el.insPt.Xcor
                pt(1) = el.insPt.Ycor
                pt(2) = 0.0
                If Not el.isVert Then
                    dmDrwHorDesc(pt, el.strDesc, el.size, el.isAscii, el.strNum, Deg2Rad(el.strAngle), txt)
                Else
                    dmDrwVertDesc(pt, el.strDesc, el.size, el.isAscii, el.strNum, Deg2Rad(el.strAngle), txt)
                End If
                If Not txt Is Nothing Then
                    With txt
                        .TrueColor = icol
                        .Layer = inLayerName
                    End With
                End If
            Next
        Catch e As Exception
            MsgBox(e.Message, MsgBoxStyle.Exclamation, "dmDrwDescript")
        End Try
    End Sub

    ''' <summary>
    ''' Two-byte text is converted from JIS pairs to Unicode before AddText; the entity is anchored
    ''' bottom-left at insPt, rotated about that point by rad and given the horizontal style, and is
    ''' passed back through resText.
    ''' </summary>
    Private Sub dmDrwHorDesc(ByVal insPt() As Double, ByVal strValue As String, ByVal ts As Double, _
                            ByVal isAscii As Boolean, ByVal txtNum As Integer, ByVal rad As Double, _
                            ByRef resText As AcadText)
        Dim txt As AcadText, encStr As String
        If isAscii Then
            encStr = strValue
        Else
            encStr = Me.EncordJis2Uni(strValue)
        End If

        Try
            txt = Me.acModel.AddText(encStr, insPt, ts)
            With txt
                .Alignment = AcAlignment.acAlignmentBottomLeft
                .TextAlignmentPoint = insPt
                .Rotate(insPt, rad)
                .StyleName = "横書き"
            End With
            resText = txt
        Catch e As Exception
            MsgBox(e.Message, MsgBoxStyle.Exclamation, "dmDrwHorDesc")
        End Try
    End Sub

    ''' <summary>
    ''' Same as dmDrwHorDesc except that the vertical style is used and the rotation adds a quarter
    ''' turn, so an angle of 0 leaves the text turned by PI/2.
    ''' </summary>
    Private Sub dmDrwVertDesc(ByVal insPt() As Double, ByVal strValue As String, ByVal ts As Double, _
                           ByVal isAscii As Boolean, ByVal txtNum As Integer, ByVal rad As Double, _
                            ByRef resText As AcadText)
        Dim txt As AcadText, encStr As String
        If isAscii Then
            encStr = strValue
        Else
            encStr = Me.EncordJis2Uni(strValue)
        End If

        Try
            txt = Me.acModel.AddText(encStr, insPt, ts)
            With txt
                .Alignment = AcAlignment.acAlignmentBottomLeft
                .TextAlignmentPoint = insPt
                .Rotate(insPt, rad + PI / 2.0)
                .StyleName = "縦書き"
            End With
            resText = txt
        Catch e As Exception
            MsgBox(e.Message, MsgBoxStyle.Exclamation, "dmDrwVertDesc")
        End Try
    End Sub

    ''' <summary>
    ''' Treats each pair of single-byte characters as one JIS code, converts every pair to Shift_JIS
    ''' with jis2sjis and decodes the result to a .NET string; an odd byte count makes the pair
    ''' index run past the array, and the caught exception returns an empty string.
    ''' </summary>
    Private Function EncordJis2Uni(ByVal JisStrings As String) As String
        Dim shiftJ As Encoding = Encoding.GetEncoding("shift-jis")
        Dim Utf16le As Encoding = Encoding.Unicode
        Dim byteUnicode() As Byte
        Dim charUnicode() As Char
        Dim strUnicode As String
        Dim bChars() As Byte
        Dim iLoop As Integer
        Dim str As String
        Dim bV, bJIS As Long
        Dim sjHi, sjLo As Long

        Try

            str = JisStrings
            ''  文字列
            bChars = shiftJ.GetBytes(str)
            '' sjisに変換
            For iLoop = LBound(bChars) To UBound(bChars) Step 2
                ' Bytes are taken two at a time, so a string of 2n characters yields n output
                ' characters.
                bV = bChars(iLoop)
                bJIS = bChars(iLoop + 1)
                jis2sjis(bV, bJIS, sjHi, sjLo)
                bChars(iLoop) = CByte(sjHi)
                bChars(iLoop + 1) = CByte(sjLo)
            Next

            '' unicode 16(little endian) に変換
            byteUnicode = Encoding.Convert(shiftJ, Utf16le, bChars)

            '' 変換された unicode 文字をStringに
            '' 今回は必要ないけど、unicode文字をCharに
            ReDim charUnicode(shiftJ.GetCharCount(byteUnicode))
            charUnicode = Utf16le.GetChars(byteUnicode)

            '' unicode 文字をStringに
            strUnicode = New String(charUnicode)

            EncordJis2Uni = strUnicode

        Catch e As Exception
            MsgBox(e.Message, MsgBoxStyle.Exclamation, "EncordJis2Uni")
            EncordJis2Uni = ""
        End Try
    End Function

    ''' <summary>
    ''' JIS-to-Shift_JIS arithmetic on one two-byte code. Example: JIS 0x30,0x21 gives index 15
    ''' (odd), trail 0x21 + 126 = 0x9F, lead 15 shifted right once = 7, and 7 + 129 = 0x88, so the
    ''' result is 0x88 0x9F.
    ''' </summary>
    Private Sub jis2sjis(ByVal inHi As Long, ByVal inLo As Long, _
                         ByRef HiCode As Long, ByRef LwCode As Long)
        Dim xHi, xLo As Long
        Dim a2 As Long
        Try
            '※ 変換式
            ' 1 - バイト目
            ' ・ 1-94区の場合の計算式
            '  WH' = (WJis - &H100) / &H2
            '  シフト JIS 1 - バイト目 = WH' + 129      ( 1-29区の場合)
            '  シフト JIS 1 - バイト目 = WH' + 193      (30-94区の場合)
            '
            ' 2 - バイト目
            ' ・ 1-94区の下 1 - バイト目が奇数の場合の計算式
            ' シフト JIS 2 - バイト目 = WL+31    ( WL<=61の場合)
            ' シフト JIS 2 - バイト目 = WL+32    ( WL>=62の場合)
            '
            ' ・ 1-94区の下 1 - バイト目が偶数の場合の計算式
            ' シフト JIS 2 - バイト目 = WL+126
            xHi = inHi
            xLo = inLo
            xHi -= 33
            a2 = xHi And 1
            ' An even index (odd JIS lead) uses the low trail range: 0x21 + 31 = 0x40, and sums
            ' reaching 127 skip one because 0x7F is not a valid trail byte.
            If a2 = 0 Then
                xLo += 31
                If xLo >= 127 Then
                    xLo += 1
                End If
            Else
                xLo += 126
            End If
            xHi = bitSiftRight(xHi, 1)
            ' Halved indices above 30 add 193 instead of 129, jumping the lead byte past the range
            ' 0xA0-0xDF: 30 gives 0x9F, 31 gives 0xE0.
            If xHi <= 30 Then
                xHi += 129
            Else
                xHi += 193
            End If
            If xHi >= 160 And xHi <= 223 Then
                '' sjis 第一水準
                HiCode = xHi
                LwCode = xLo
            Else
                HiCode = xHi
                LwCode = xLo
            End If

        Catch e As Exception
            MsgBox(e.Message, MsgBoxStyle.Exclamation, "jis2sjis")
        End Try
    End Sub

    ''' <summary>
    ''' Logical right shift on a value held in a Long: for 0 through &amp;H7FFFFFFF it equals x \
    ''' 2^n, e.g. 15 with n 1 gives 7; if x has any bit above bit 30, those bits are masked off and
    ''' bit 31 - n is set instead.
    ''' </summary>
    Private Function bitSiftRight(ByVal x As Long, ByVal n As Integer) As Long
        Try
            Dim t1, t2 As Long

            If n = 0 Then
                Return x
            End If
            t1 = x And &H7FFFFFFF
            If n = 31 Then
                t2 = 0
            Else
                t2 = t1 \ (2 ^ n)
            End If
            If t1 <> x Then
                t2 = t2 Or 2 ^ (32 - n - 1)
            End If
            Return t2
        Catch e As Exception
            MsgBox(e.Message, MsgBoxStyle.Exclamation, "bitSiftRight")
        End Try
    End Function

    ''' <summary>
    ''' Degrees to radians using the class PI, e.g. 90 gives about 1.5708.
    ''' </summary>
    Private Function Deg2Rad(ByVal Deg As Double) As Double
        Dim rad As Double
        rad = Deg / 180 * PI
        Deg2Rad = rad

    End Function

End Class
