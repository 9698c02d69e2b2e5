' Adds AutoCAD commands that read DM survey files and related point files, draw test geometry,
' insert a symbol block, list layers and blocks, and create layers on demand. Some commands use
' the managed database API inside a transaction, and others use the COM interop objects of the
' running application. In the DM reading path, LoadDM reads the file line by line and dispatches
' on the record type. A frame record goes to LoadFrmInfo, which sets the scale and origin in
' dmOpt, and a line record goes to LoadLin, which uses those dmOpt values to turn the following
' data lines into points. Because of this, a frame record has to come before the line records it
' applies to.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports System.IO
Imports System.Text
Public Class dmloader

    ''' <summary>
    ''' These values are AutoCAD color index numbers; Lwply2DPoints passes one directly to
    ''' ColorIndex, so acCounterMaj gives index 252, and acBylayer (256) means take the color from
    ''' the layer.
    ''' </summary>
    Private Enum entColor
        acRed = 1
        acYellow = 2
        acGreen = 3
        acCyan = 4
        acBlue = 5
        acMagenta = 6
        acWhite = 7
        acGray = 8
        acOrange = 40
        acBrown = 44
        acLightGreen = 60
        acCounterMaj = 252
        acCounterMin = 254
        acBylayer = 256
    End Enum
    ''' <summary>
    ''' This object is shared by the DM dialog and the loader routines: LoadFrmInfo writes GeoScale,
    ''' BaseX and BaseY into it, and LoadLin reads them back for every point.
    ''' </summary>
    Public dmOpt As COptionDm
    Public Sub New()
        dmOpt = New COptionDm
    End Sub
    <CommandMethod("DMLOAD")> _
    Public Sub ailias()
        dmcall()
    End Sub
    <CommandMethod("AECCJPDMLD")> _
    Public Sub dmcall()
        ' The option object is given to the dialog before it is shown modally, so the dialog works
        ' on the settings this instance later uses.
        Using dmFrm As New frmDmTree
            dmFrm.fDmOpt = dmOpt
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(dmFrm)
        End Using
    End Sub

    <CommandMethod("ASDK", "DMLINE", CommandFlags.Modal)> _
    Public Sub TransactionCommand()
        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase

        'ドキュメントと編集オブジェクトを取得します。 
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim edt As Editor = acDoc.Editor


        ' If anything fails before Commit, the Using block disposes the transaction without
        ' committing it, so neither entity is added to the drawing.
        Using myT As Transaction = acCurDb.TransactionManager.StartTransaction()
            Try
                Dim acBlkTbl As BlockTable
                acBlkTbl = CType(acCurDb.TransactionManager.GetObject(acCurDb.BlockTableId, OpenMode.ForRead), BlockTable)

                '初期ブロックとモデルスペースのブロックテーブルレコード(BTR)のオブジェクトIDを格納 
                Dim acBlkTblRec As BlockTableRecord
                ' Model space is opened for write because entities are appended to it; the block
                ' table itself is only read.
                acBlkTblRec = CType(acCurDb.TransactionManager.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), _
                                                OpenMode.ForWrite), BlockTableRecord)

                'ラインを作成するIDとポイントを定義します。
                Dim myLine As Line = New Line(New Point3d(0, 0, 0), New Point3d(10, 10, 0))
                ' Four vertices with Closed set give a 10 by 10 square whose corners are (0,0),
                ' (0,10), (10,10) and (10,0); the closing side back to (0,0) comes from Closed,
                ' not from a fifth vertex.
                Dim myPolyline As Polyline = New Polyline()
                With myPolyline
                    .AddVertexAt(0, New Point2d(0, 0), 0, 0, 0)
                    .AddVertexAt(1, New Point2d(0, 10), 0, 0, 0)
                    .AddVertexAt(2, New Point2d(10, 10), 0, 0, 0)
                    .AddVertexAt(3, New Point2d(10, 0), 0, 0, 0)
                    .Closed = True
                    .Layer = "0"
                End With

                ' ブロックテーブルにラインとポリラインを追加します。 
                acBlkTblRec.AppendEntity(myLine)
                acBlkTblRec.AppendEntity(myPolyline)
                ' Each appended entity also has to be registered with the transaction, so that it
                ' is committed or discarded along with the other changes.
                acCurDb.TransactionManager.AddNewlyCreatedDBObject(myLine, True)
                acCurDb.TransactionManager.AddNewlyCreatedDBObject(myPolyline, True)
                'ラインをモデルスペースに追加します。 
                myT.Commit()

            Catch ex As System.Exception
                ' Any exception is reduced to a fixed message on the command line, without its
                ' details.
                edt.WriteMessage("Oops!!" & vbCrLf)
            End Try
        End Using
    End Sub

    <CommandMethod("READCSV")> _
    Public Sub readPointCsv()
        Dim rdDefPoints As Point2dCollection
        Dim stFileName As String
        Dim objDialog As System.Windows.Forms.OpenFileDialog
        Dim lineBuf As String
        Dim recordBuf() As String

        objDialog = New System.Windows.Forms.OpenFileDialog()
        With objDialog
            .Filter = "DM(*.dm)|*.dm|SIN(*.sin)|*.sin|KIH(*.kih)|*.kih|TEXT(*.txt)|*.txt"
            .FilterIndex = 0
            .Title = "DM読み込み"
        End With

        If objDialog.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        stFileName = objDialog.FileName
        ' Code page 932 is Shift-JIS, so the file is decoded as Japanese text and not as UTF-8.
        Dim mySr As New StreamReader(stFileName, System.Text.Encoding.GetEncoding(932))

        '現在行を取得します 
        rdDefPoints = New Point2dCollection
        ' Each line adds one point to rdDefPoints, in file order.
        Try
            Do
                lineBuf = mySr.ReadLine()
                If lineBuf IsNot Nothing Then
                    recordBuf = Split(lineBuf, ",")
                    ' Each line needs at least two comma-separated fields that convert to Double. A
                    ' shorter or non-numeric line throws, and nothing here catches it; the file is
                    ' closed all the same.
                    rdDefPoints.Add(New Point2d(recordBuf(0), recordBuf(1)))
                End If
            Loop Until lineBuf Is Nothing
        Finally
            mySr.Close()
        End Try
    End Sub
    <CommandMethod("dmlin2")> _
    Public Sub dmComline()
        Dim objAcadApplication As AcadApplication
        ' This uses the running AutoCAD instance through COM if the cast succeeds; otherwise a new
        ' instance is started and made visible, and its active document is used.
        Try
            objAcadApplication = CType(Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication, AcadApplication)
        Catch
            objAcadApplication = New AcadApplication()
            objAcadApplication.Visible = True
        End Try
        Dim objAcadDocument As AcadDocument
        objAcadDocument = objAcadApplication.ActiveDocument
        Dim objAcadModelSpace As AcadModelSpaceClass
        objAcadModelSpace = objAcadDocument.ModelSpace
        Dim clsAcadUtility As AcadUtilityClass
        clsAcadUtility = objAcadDocument.Utility


        '■ 色を設定
        Dim clsAcadAcCmColor As AcadAcCmColor
        clsAcadAcCmColor = New AcadAcCmColor
        clsAcadAcCmColor.ColorIndex = Common.AcColor.acRed

        '■ ポイント1をユーザー指定で取得
        Dim vPoint1 As Object
        ' A cancelled prompt throws; the command then ends with nothing drawn.
        Try
            ' Passing vPoint1 as the base point to the second GetPoint shows a rubber-band line
            ' from the first pick while the second point is being chosen.
            vPoint1 = clsAcadUtility.GetPoint(, "ポイント１" & ">")
        Catch ex As System.Runtime.InteropServices.COMException
            Exit Sub
        End Try

        '■ ポイント2をユーザー指定で取得
        Dim vPoint2 As Object
        Try
            vPoint2 = clsAcadUtility.GetPoint(vPoint1, "ポイント２" & ">")
        Catch ex As System.Runtime.InteropServices.COMException
            Exit Sub
        End Try

        '■ 線の設定
        Dim objAcadLine As AcadLine
        ' The line is created in model space from the two picked points, and then the red
        ' TrueColor set above is applied to it.
        objAcadLine = objAcadModelSpace.AddLine(vPoint1, vPoint2)
        With objAcadLine
            .TrueColor = clsAcadAcCmColor
        End With
        MsgBox("")
    End Sub
    <CommandMethod("DmSym")> _
    Public Sub InsertDmSymbol()
        Dim objAcadApplication As AcadApplication
        Try
            objAcadApplication = CType(Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication, AcadApplication)
        Catch
            objAcadApplication = New AcadApplication()
            objAcadApplication.Visible = True
        End Try
        Dim objAcadDocument As AcadDocument
        ' The setup is the same as in dmComline: the running AutoCAD instance through COM, or a
        ' newly started visible one.
        objAcadDocument = objAcadApplication.ActiveDocument
        Dim objAcadModelSpace As AcadModelSpaceClass
        objAcadModelSpace = objAcadDocument.ModelSpace
        Dim clsAcadUtility As AcadUtilityClass
        clsAcadUtility = objAcadDocument.Utility

        Dim clsAcadAcCmColor As AcadAcCmColor

        '■ 色を設定
        clsAcadAcCmColor = New AcadAcCmColor
        clsAcadAcCmColor.ColorIndex = Common.AcColor.acRed


        ' 参照設定で AutoCAD に追加されている "Autodesk AutoCAD (バージョン) Type Library" を、 
        ' 実行する AutoCAD のバージョンの型ライブラリに合わせて変更してください。 

        '■ 挿入点をユーザー指定で取得
        Dim vPoint1 As Object
        ' A cancelled prompt throws; the command then ends with nothing inserted.
        Try
            vPoint1 = clsAcadUtility.GetPoint(, "ポイント１" & ">")
        Catch ex As System.Runtime.InteropServices.COMException
            Exit Sub
        End Try
        ' The layer is created first when the drawing lacks it.
        CheckLayer("dm建物記号")
        Dim block As AcadBlockReference
        ' The block named "352100" is inserted at the picked point with scale 1 on every axis and
        ' rotation 0, and then moved to the layer that CheckLayer made sure exists.
        block = objAcadModelSpace.InsertBlock(vPoint1, "352100", 1, 1, 1, 0)

        With block
            .Layer = "dm建物記号"
        End With
        MsgBox("")
    End Sub
    ''' <summary>
    ''' Each record type is chosen from the two-character field that begins at byte 1. The CdmInfo
    ''' helpers cut fields by byte position from the Shift-JIS bytes, so positions count bytes, not
    ''' characters. Some record types read extra lines from the same reader; those lines are used up
    ''' and the main loop never sees them.
    ''' </summary>
    Private Sub LoadDM(dmFileName As String, Opt3D As Boolean)
        Dim mySr As New StreamReader(dmFileName, System.Text.Encoding.GetEncoding(932))
        Dim entc As entColor
        Dim rec As String
        'レコードのヘッダー
        Dim j_hd, h_line, h_color As Long
        'レコードの中身の部材名
        Dim j_body, h_cod1, h_cod2, h_frmCod As String
        Dim Data As Long
        Dim LineBuf As Byte()
        Dim res_pnts As Point2dCollection
        Try
            Do While mySr.Peek() >= 0
                LineBuf = CdmInfo.ConvSJIS(mySr.ReadLine())
                ' If the conversion returns Nothing, the loop stops at once; the Finally block
                ' still closes the file.
                If LineBuf Is Nothing Then
                    Exit Try
                End If
                j_body = CdmInfo.MidB(LineBuf, 1, 2)
                Select Case j_body
                    Case "H "
                        ' For a header record, a four-byte field at byte 3 and a five-byte number
                        ' at byte 19 are kept.
                        rec = CdmInfo.MidB(LineBuf, 3, 4)
                        j_hd = CdmInfo.TryStrToInt(CdmInfo.MidB(LineBuf, 19, 5))
                    Case "M "
                        ' For a frame record, the next line is read right away and passed to
                        ' LoadFrmInfo. That call sets dmOpt's scale and origin for every later
                        ' line record.
                        h_frmCod = CdmInfo.MidB(LineBuf, 2, 8)
                        h_color = CdmInfo.TryStrToInt(CdmInfo.MidB(LineBuf, 31, 5))
                        LineBuf = CdmInfo.ConvSJIS(mySr.ReadLine())
                        Call LoadFrmInfo(LineBuf)
                    Case "E2"
                        h_cod2 = CdmInfo.MidB(LineBuf, 3, 2)
                        h_cod1 = CdmInfo.MidB(LineBuf, 5, 2)
                        ' Data is the point count that LoadLin reads until it reaches, and h_line
                        ' is passed along with it. LoadLin then reads the following coordinate
                        ' lines from mySr.
                        Data = CdmInfo.TryStrToInt(CdmInfo.MidB(LineBuf, 28, 4))
                        h_line = CdmInfo.TryStrToInt(CdmInfo.MidB(LineBuf, 32, 4))
                        res_pnts = New Point2dCollection
                        LoadLin(mySr, h_line, Data, res_pnts)
                        ' The color comes from the pair of codes. For example, h_cod2 "30" with
                        ' h_cod1 "03" gives acGreen, and h_cod2 "72" with any h_cod1 other than
                        ' "01" gives acRed. The branches for "61", "63" and "71" have no Case
                        ' Else, so an unmatched h_cod1 leaves entc at the value it had from an
                        ' earlier record, or at its default.
                        Select Case h_cod2
                            Case "21"
                                entc = entColor.acWhite
                            Case "30"
                                Select Case h_cod1
                                    Case "01"
                                        entc = entColor.acYellow
                                    Case "03"
                                        entc = entColor.acGreen
                                    Case Else
                                        entc = entColor.acWhite
                                End Select
                            Case "51"
                                Select Case h_cod1
                                    Case "01"
                                        entc = entColor.acCyan
                                    Case "02"
                                        entc = entColor.acBlue
                                    Case Else
                                        entc = entColor.acWhite
                                End Select
                            Case "52"
                                Select Case h_cod1
                                    Case "27"
                                        entc = entColor.acYellow
                                    Case Else
                                        entc = entColor.acWhite
                                End Select
                            Case "61"
                                Select Case h_cod1
                                    Case "01"
                                        entc = entColor.acBrown
                                    Case "10"
                                        entc = entColor.acWhite
                                End Select
                            Case "63"
                                Select Case h_cod1
                                    Case "01"
                                        entc = entColor.acGreen
                                    Case "02"
                                        entc = entColor.acLightGreen
                                End Select
                            Case "71"
                                Select Case h_cod1
                                    Case "01"
                                        entc = entColor.acCounterMin
                                    Case "02"
                                        entc = entColor.acCounterMaj
                                End Select
                            Case "72"
                                Select Case h_cod1
                                    Case "01"
                                        entc = entColor.acOrange
                                    Case Else
                                        entc = entColor.acRed
                                End Select
                            Case "75"
                                Select Case h_cod1
                                    Case "21"
                                        entc = entColor.acMagenta
                                    Case Else
                                        entc = entColor.acRed
                                End Select
                            Case Else
                                entc = entColor.acRed
                        End Select
                End Select
            Loop
        Catch ex As System.Exception
            ' Any exception, including one from LoadFrmInfo or LoadLin, ends the whole read and
            ' shows its full text in a dialog.
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "DM読み込み")
        Finally
            mySr.Close()
        End Try
    End Sub
    <CommandMethod("DmSym2")> _
    Public Sub MgdInsertDmSymbol()
        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase

        Using myT As Transaction = acCurDb.TransactionManager.StartTransaction()

            Try
                Dim acBlkTbl As BlockTable
                ' This command works like DmSym but uses the managed API, a fixed insertion point
                ' and a color index in place of a point pick.
                acBlkTbl = acCurDb.TransactionManager.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                ' 挿入するブロックのレコードのオブジェクトＩＤを取得。
                Dim acBlkTblRec As BlockTableRecord
                ' The block table indexer throws if no block named "352100" is defined. The Catch
                ' below then shows the message, and nothing is committed.
                acBlkTblRec = acCurDb.TransactionManager.GetObject(acBlkTbl("352100"), _
                                            OpenMode.ForRead)
                Dim acBlkTblRecord As BlockTableRecord
                acBlkTblRecord = acCurDb.TransactionManager.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), _
                      Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)

                ' The reference is placed at the fixed point (50,50,0) with unit scale. ColorIndex
                ' 1 makes it red no matter what its layer color is.
                Dim acBlkRef As New BlockReference(New Point3d(50, 50, 0), acBlkTblRec.Id)

                With acBlkRef
                    .ColorIndex = 1 ' 赤
                    .ScaleFactors = New Scale3d(1, 1, 1)
                End With
                acBlkTblRecord.AppendEntity(acBlkRef)
                acCurDb.TransactionManager.AddNewlyCreatedDBObject(acBlkRef, True)
                myT.Commit()

            Catch ex As System.Exception
                MsgBox(ex.Message)

            End Try

        End Using
    End Sub

    ''' <summary>
    ''' Each coordinate line holds up to four points, at byte offsets 1, 22, 43 and 64 (the loop
    ''' steps by 21). Each point has two 7-byte numbers, at i and i+7. A value is multiplied by
    ''' GeoScale and then has the base added. For example, with GeoScale 0.01 and BaseY 100, the
    ''' field "0012345" gives 123.45 + 100 = 223.45. Reading stops as soon as resPnts.Count equals
    ''' dataNum. With dataNum 6, the first line gives four points and the second line gives two
    ''' more, and the rest of that second line is ignored.
    ''' </summary>
    Private Sub LoadLin(ByRef txtStream As StreamReader, recNum As Long, dataNum As Long, ByRef resPnts As Point2dCollection)
        Dim cY, cX As Double
        Dim i As Integer
        Dim recBuf As String
        Dim recByte As Byte()
        Dim cnt As Long
        Dim Chk As Boolean = False
        cnt = 1
        Try
            Do
                recBuf = txtStream.ReadLine()
                recByte = CdmInfo.ConvSJIS(recBuf)
                For i = 1 To 64 Step 21
                    ' The first field of each pair is offset by BaseY and becomes the point's
                    ' first coordinate; the second field is offset by BaseX and becomes the second
                    ' coordinate.
                    cY = CDbl(CdmInfo.MidB(recByte, i, 7)) * dmOpt.GeoScale + dmOpt.BaseY
                    cX = CDbl(CdmInfo.MidB(recByte, i + 7, 7)) * dmOpt.GeoScale + dmOpt.BaseX
                    resPnts.Add(New Point2d(cY, cX))
                    ' The count is checked after each point is added, so the check is against the
                    ' whole collection, including any points it already held when it was passed
                    ' in.
                    If (resPnts.Count = dataNum) Then
                        Chk = True
                        Exit For
                    Else
                        Chk = False
                    End If
                Next i
            Loop Until (Chk = True)
        Catch ex As System.Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical)
            ' On failure the reader is closed here, and the caller's stream is then no longer
            ' usable.
            txtStream.Close()
        End Try
    End Sub
    <CommandMethod("DmDev")> _
    Public Sub dmDevMenu()
        Using frmMnu As New frmMenu
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frmMnu)
        End Using
    End Sub
    ''' <summary>
    ''' This builds one lightweight polyline from the points in their collection order, sets its
    ''' closed flag, layer and color, and appends it to model space in a transaction of its own.
    ''' </summary>
    Private Sub Lwply2DPoints(ByRef in2Dcollection As Point2dCollection, inLayerName As String, inColor As entColor, inClose As Boolean)
        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim edt As Editor = acDoc.Editor

        Using myT As Transaction = acCurDb.TransactionManager.StartTransaction()

            Try
                Dim newPoly As Polyline = New Polyline()
                Dim Ival As Integer
                Dim vtx As Point2d

                Dim colEnum As Point2dCollectionEnumerator
                colEnum = in2Dcollection.GetEnumerator()

                ' Ival starts at its default of 0, so each point goes in at the next index and the
                ' original order is kept.
                While colEnum.MoveNext()
                    vtx = colEnum.Current
                    newPoly.AddVertexAt(Ival, vtx, 0, 0, 0)
                    Ival = Ival + 1
                End While

                With newPoly
                    .Closed = inClose
                    ' The layer name is only assigned here. CheckLayer is the routine that creates
                    ' a missing layer, and if the layer is missing the error ends up in the Catch
                    ' below.
                    .Layer = inLayerName
                    .ColorIndex = inColor
                End With

                Dim acBlkTbl As BlockTable
                acBlkTbl = acCurDb.TransactionManager.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)

                '初期ブロックとモデルスペースのブロックテーブルレコード(BTR)のオブジェクトIDを格納 
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acCurDb.TransactionManager.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), _
                                                OpenMode.ForWrite)

                ' ブロックテーブルにラインとポリラインを追加します。 
                acBlkTblRec.AppendEntity(newPoly)
                acCurDb.TransactionManager.AddNewlyCreatedDBObject(newPoly, True)
                'ラインをモデルスペースに追加します。 
                myT.Commit()

            Catch ex As System.Exception
                edt.WriteMessage("Oops!!" & vbCrLf)
            End Try
        End Using

    End Sub
    <CommandMethod("Llist")> _
    Public Sub dmLayerList()
        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase

        'ドキュメントと編集オブジェクトを取得します。 
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim edt As Editor = acDoc.Editor

        Using myT As Transaction = acCurDb.TransactionManager.StartTransaction()

            Try
                Dim acLayTbl As LayerTable
                ' Every layer record in the table is opened read-only and its name is written to
                ' the command line, in table order.
                acLayTbl = acCurDb.TransactionManager.GetObject(acCurDb.LayerTableId, OpenMode.ForRead)
                Dim acLayTblRec As LayerTableRecord
                Dim acObjId As ObjectId
                For Each acObjId In acLayTbl
                    acLayTblRec = acCurDb.TransactionManager.GetObject(acObjId, OpenMode.ForRead)
                    edt.WriteMessage(acLayTblRec.Name & vbCrLf)
                Next

                myT.Commit()
            Catch ex As System.Exception
                MsgBox(ex.Message)
            End Try
        End Using
    End Sub
    <CommandMethod("Blist")> _
    Public Sub dmBlockList()
        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase

        'ドキュメントと編集オブジェクトを取得します。 
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim edt As Editor = acDoc.Editor
        Using myT As Transaction = acCurDb.TransactionManager.StartTransaction()

            Try
                Dim acBlkTbl As BlockTable
                acBlkTbl = acCurDb.TransactionManager.GetObject(acCurDb.BlockTableId, OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                Dim acObjId As ObjectId
                ' The block table holds the model space and paper space records as well as user
                ' blocks, so their names are listed too.
                For Each acObjId In acBlkTbl
                    acBlkTblRec = acCurDb.TransactionManager.GetObject(acObjId, OpenMode.ForRead)
                    edt.WriteMessage(acBlkTblRec.Name & vbCrLf)
                Next
                myT.Commit()
            Catch ex As System.Exception
                MsgBox(ex.Message)
            End Try
        End Using
    End Sub
    ''' <summary>
    ''' Reads the frame line that follows a frame record. Four 7-byte numbers begin at bytes 1, 8,
    ''' 15 and 22, and a 3-byte scale code begins at byte 45. Only x2 and y2 are used: y2 becomes
    ''' BaseX and x2 becomes BaseY, matching the field order LoadLin reads.
    ''' </summary>
    Private Sub LoadFrmInfo(ByRef FramData As Byte())
        Dim x2, x4, y2, y4 As Double
        Dim scale As Integer
        x2 = CdmInfo.TryStrToDouble(CdmInfo.MidB(FramData, 1, 7))
        y2 = CdmInfo.TryStrToDouble(CdmInfo.MidB(FramData, 8, 7))
        x4 = CdmInfo.TryStrToDouble(CdmInfo.MidB(FramData, 15, 7))
        y4 = CdmInfo.TryStrToDouble(CdmInfo.MidB(FramData, 22, 7))
        ' The scale field is converted to Integer without a Try helper, so a non-numeric value
        ' throws to LoadDM's handler.
        scale = CdmInfo.MidB(FramData, 45, 3)
        With dmOpt
            ' Code 1 gives 0.001, code 10 gives 0.01 and code 999 gives 1.0. Any other code leaves
            ' GeoScale as it was, either from the option object's own value or from an earlier
            ' frame.
            Select Case scale
                Case 1
                    .GeoScale = 0.001
                Case 10
                    .GeoScale = 0.01
                Case 999
                    .GeoScale = 1.0
            End Select
            .BaseX = y2
            .BaseY = x2
        End With
    End Sub
    <CommandMethod("CRLAY")> _
    Public Sub crlay()
        ' This runs the layer check with a fixed name, creating that layer if the drawing does not
        ' have it.
        CheckLayer("ABCDEFG")
    End Sub
    Private Sub CheckLayer(inLayerName As String)
        Dim acCurDb As Database = HostApplicationServices.WorkingDatabase

        Using myT As Transaction = acCurDb.TransactionManager.StartTransaction()

            Try
                Dim acLayerTable As LayerTable
                ' The table is opened for write up front, because a new record may have to be
                ' added to it.
                acLayerTable = acCurDb.TransactionManager.GetObject(acCurDb.LayerTableId, OpenMode.ForWrite)
                Dim acLayer As LayerTableRecord
                Dim acObjId As ObjectId
                Try
                    ' Item throws when the name is not in the table. The exception is used as the
                    ' test: the Catch adds the layer and commits. When the layer already exists,
                    ' nothing is committed and the transaction is simply disposed.
                    acObjId = acLayerTable.Item(inLayerName)
                Catch ex As System.Exception
                    acLayer = New LayerTableRecord
                    With acLayer
                        .Name = inLayerName
                    End With
                    acLayerTable.Add(acLayer)
                    acCurDb.TransactionManager.AddNewlyCreatedDBObject(acLayer, True)
                    myT.Commit()
                End Try

            Catch ex As System.Exception
                ' An error here, such as a name that is not valid as a layer name, is shown in a
                ' message box, and no layer is created.
                MsgBox(ex.Message)
            End Try
        End Using
    End Sub

End Class
