Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Imports Autodesk.Land
Imports Autodesk.Land.Graphics
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil
Imports AeccLandApplicationServices = Autodesk.Civil.ApplicationServices
Imports AeccManagedUiLand = Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.Interop
Imports AeccDbMgd = Autodesk.Civil.DatabaseServices
Imports acdbmgd = Autodesk.AutoCAD.DatabaseServices
Imports acbrmgd = Autodesk.AutoCAD.BoundaryRepresentation
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AECC.Interop.UiLand
Imports AeccInterOpRuntime

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports System.Math
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common


Partial Public Class MainClass

    '-------------------------------------------------------------------------------
    '　エントリーコマンド実処理（測点情報の作成）
    '-------------------------------------------------------------------------------
    Public Sub drawmlittb(ByVal origin As Object _
             , ByRef acaddoc As AcadDocument, ByVal dimscale As Double, vallist As ArrayList)
        '文字修飾設定
        ' 作業用変数
        Dim defaultScale As Double = 100
        Dim w As Double
        Dim h As Double
        Dim hs As Double
        Dim hsn As Double
        Const TEXT_CATEGORY As Double = 3.5
        Const TEXTMOJI_MAX = 2.5

        ' 作画定数の縮尺比例調整
        w = Me.processscale(10, defaultScale)
        ' h is the column width and w is the row height, so x steps use h and y steps use w. The
        ' grid is 4 columns of h by 5 rows of w.
        h = Me.processscale(25, defaultScale)
        hs = Me.processscale(TEXT_CATEGORY, defaultScale)
        hsn = Me.processscale(TEXTMOJI_MAX, defaultScale)

        ' 座標、寸法
        Const Y_LENGTH = 5
        Const X_LENGTH = 4

        ' Moves the point to the table's top-left corner, so the caller's point ends up as the
        ' lower-right corner. Because only the array reference is passed by value, the caller's
        ' array is shifted too. With w = 10 and h = 25, (1000, 500) becomes (900, 550), and the
        ' frame spans 100 across by 50 down.
        origin(0) = origin(0) - X_LENGTH * h
        origin(1) = origin(1) + Y_LENGTH * w
        Dim pt0 As Double() = New Double() {origin(0), origin(1), origin(2)}
        Dim pt1 As Double() = New Double() {origin(0), origin(1) - Y_LENGTH * w, origin(2)}
        Dim pt2 As Double() = New Double() {origin(0) + X_LENGTH * h, origin(1) - Y_LENGTH * w, origin(2)}
        Dim pt3 As Double() = New Double() {origin(0) + X_LENGTH * h, origin(1), origin(2)}

        '外形

        Dim mdls As AcadModelSpace = acaddoc.ModelSpace
        ' AddPolyline takes a flat array with three coordinates per vertex, so 12 doubles give the
        ' four corners in order.
        Dim ptsptr(11) As Double
        ptsptr(0) = pt0(0) : ptsptr(1) = pt0(1) : ptsptr(2) = pt0(2)
        ptsptr(3) = pt1(0) : ptsptr(4) = pt1(1) : ptsptr(5) = pt1(2)
        ptsptr(6) = pt2(0) : ptsptr(7) = pt2(1) : ptsptr(8) = pt2(2)
        ptsptr(9) = pt3(0) : ptsptr(10) = pt3(1) : ptsptr(11) = pt3(2)
        Dim pl As AcadPolyline = mdls.AddPolyline(ptsptr)
        ' Closing the polyline draws the fourth edge from pt3 back to pt0.
        pl.Closed = True

        '横
        Dim iY As Long
        ' Only the 4 inner row dividers are drawn, because the frame already supplies the top and
        ' bottom edges.
        For iY = 1 To Y_LENGTH - 1
            mdls.AddLine(Pnt(origin(0), origin(1) - iY * w, origin(2)), _
                         Pnt(origin(0) + h * X_LENGTH, origin(1) - iY * w, origin(2)))
        Next
        '縦
        mdls.AddLine(Pnt(origin(0) + h, origin(1), origin(2)), _
                     Pnt(origin(0) + h, origin(1) - Y_LENGTH * w, origin(2)))
        ' This line starts one row down, so the station row merges columns 1 and 2 into one value
        ' cell. The station value is centred on x + 2h for that reason.
        mdls.AddLine(Pnt(origin(0) + 2 * h, origin(1) - w, origin(2)), _
                     Pnt(origin(0) + 2 * h, origin(1) - Y_LENGTH * w, origin(2)))
        mdls.AddLine(Pnt(origin(0) + 3 * h, origin(1), origin(2)), _
                     Pnt(origin(0) + 3 * h, origin(1) - Y_LENGTH * w, origin(2)))


        '項目の書き出し
        Dim txtp1 As AcadMText
        ' Width 0 gives MText no wrapping width, so a label stays on one line whatever the column
        ' width.
        txtp1 = mdls.AddMText(Pnt(origin(0) + h / 2, origin(1) - w / 2, origin(2)), 0, "測　　　　 点")
        txtp1.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointMiddleCenter
        txtp1.Height = hsn
        ' The insertion point is set again after the attachment point changes. This keeps the
        ' middle-centre anchor on the cell centre.
        txtp1.InsertionPoint = (Pnt(origin(0) + h / 2, origin(1) - w / 2, origin(2)))

        '地盤高
        Dim txtp2 As AcadMText
        txtp2 = mdls.AddMText(Pnt(origin(0) + h / 2, origin(1) - w - w / 2, origin(2)), 0, "地　 盤 　高")
        txtp2.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointMiddleCenter
        txtp2.Height = hsn
        txtp2.InsertionPoint = (Pnt(origin(0) + h / 2, origin(1) - w - w / 2, origin(2)))

        '土工施工高
        Dim txtp3 As AcadMText
        ' Row 2 column 1 gets no value. The cut/fill height value goes to column 3 of this row.
        txtp3 = mdls.AddMText(Pnt(origin(0) + h / 2, origin(1) - 2 * w - w / 2, origin(2)), 0, "土工施工高")
        txtp3.Height = hsn
        txtp3.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointMiddleCenter
        txtp3.InsertionPoint = (Pnt(origin(0) + h / 2, origin(1) - 2 * w - w / 2, origin(2)))

        '計画高
        Dim txtp4 As AcadMText
        txtp4 = mdls.AddMText(Pnt(origin(0) + 2 * h + h / 2, origin(1) - w - w / 2, origin(2)), 0, "計　 画　 高")
        txtp4.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointMiddleCenter
        txtp4.Height = hsn
        txtp4.InsertionPoint = (Pnt(origin(0) + 2 * h + h / 2, origin(1) - w - w / 2, origin(2)))

        '切盛高
        Dim txtp5 As AcadMText
        txtp5 = mdls.AddMText(Pnt(origin(0) + 2 * h + h / 2, origin(1) - 2 * w - w / 2, origin(2)), 0, "切　 盛　 高")
        txtp5.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointMiddleCenter
        txtp5.Height = hsn
        txtp5.InsertionPoint = (Pnt(origin(0) + 2 * h + h / 2, origin(1) - 2 * w - w / 2, origin(2)))

        '切土面積
        Dim txtp6 As AcadMText
        txtp6 = mdls.AddMText(Pnt(origin(0) + h / 2, origin(1) - 3 * w - w / 2, origin(2)), 0, "切 土 面 積")
        txtp6.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointMiddleCenter
        txtp6.Height = hsn
        txtp6.InsertionPoint = (Pnt(origin(0) + h / 2, origin(1) - 3 * w - w / 2, origin(2)))


        '盛土面積
        Dim txtp7 As AcadMText
        txtp7 = mdls.AddMText(Pnt(origin(0) + 2 * h + h / 2, origin(1) - 3 * w - w / 2, origin(2)), 0, "盛 土 面 積")
        txtp7.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointMiddleCenter
        txtp7.Height = hsn
        txtp7.InsertionPoint = (Pnt(origin(0) + 2 * h + h / 2, origin(1) - 3 * w - w / 2, origin(2)))


        '切土量
        Dim txtp8 As AcadMText
        txtp8 = mdls.AddMText(Pnt(origin(0) + h / 2, origin(1) - 4 * w - w / 2, origin(2)), 0, "切　 土　 量")
        txtp8.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointMiddleCenter
        txtp8.Height = hsn
        txtp8.InsertionPoint = (Pnt(origin(0) + h / 2, origin(1) - 4 * w - w / 2, origin(2)))

        '盛土量
        Dim txtp9 As AcadMText
        txtp9 = mdls.AddMText(Pnt(origin(0) + 2 * h + h / 2, origin(1) - 4 * w - w / 2, origin(2)), 0, "盛　 土　 量")
        txtp9.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointMiddleCenter
        txtp9.Height = hsn
        txtp9.InsertionPoint = (Pnt(origin(0) + 2 * h + h / 2, origin(1) - 4 * w - w / 2, origin(2)))

        '値
        Dim txtp10 As AcadMText
        ' The station value is drawn even when it is empty. It uses the larger height hs, while
        ' every other cell uses hsn.
        txtp10 = mdls.AddMText(Pnt(origin(0) + 2 * h, origin(1) - w / 2, origin(2)), 0, vallist(0))
        txtp10.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointMiddleCenter
        txtp10.Height = hs
        txtp10.InsertionPoint = (Pnt(origin(0) + 2 * h, origin(1) - w / 2, origin(2)))

        ' Entries 1 to 7 are skipped when empty. A Nothing entry also compares equal to "" in VB,
        ' so it is skipped too. vallist needs at least 8 entries, or indexing throws.
        If CStr(vallist(1)) <> "" Then
            Dim txtp11 As AcadMText
            txtp11 = mdls.AddMText(Pnt(origin(0) + h + h / 2, origin(1) - w - w / 2, origin(2)), 0, vallist(1))
            txtp11.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointMiddleCenter
            txtp11.Height = hsn
            txtp11.InsertionPoint = (Pnt(origin(0) + h + h / 2, origin(1) - w - w / 2, origin(2)))
        End If

        If CStr(vallist(2)) <> "" Then
            Dim txtp12 As AcadMText
            txtp12 = mdls.AddMText(Pnt(origin(0) + 3 * h + h / 2, origin(1) - w - w / 2, origin(2)), 0, vallist(2))
            txtp12.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointMiddleCenter
            txtp12.Height = hsn
            txtp12.InsertionPoint = (Pnt(origin(0) + 3 * h + h / 2, origin(1) - w - w / 2, origin(2)))
        End If


        If CStr(vallist(3)) <> "" Then
            Dim txtp13 As AcadMText
            txtp13 = mdls.AddMText(Pnt(origin(0) + 3 * h + h / 2, origin(1) - 2 * w - w / 2, origin(2)), 0, vallist(3))
            txtp13.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointMiddleCenter
            txtp13.Height = hsn
            txtp13.InsertionPoint = (Pnt(origin(0) + 3 * h + h / 2, origin(1) - 2 * w - w / 2, origin(2)))
        End If

        ' The list order differs from the grid: 4 is cut area, 5 is cut volume, 6 is fill area and
        ' 7 is fill volume. Keep this mapping when the list is built.
        If CStr(vallist(4)) <> "" Then
            Dim txtp14 As AcadMText
            txtp14 = mdls.AddMText(Pnt(origin(0) + h + h / 2, origin(1) - 3 * w - w / 2, origin(2)), 0, vallist(4))
            txtp14.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointMiddleCenter
            txtp14.Height = hsn
            txtp14.InsertionPoint = (Pnt(origin(0) + h + h / 2, origin(1) - 3 * w - w / 2, origin(2)))
        End If

        If CStr(vallist(5)) <> "" Then
            Dim txtp15 As AcadMText
            txtp15 = mdls.AddMText(Pnt(origin(0) + h + h / 2, origin(1) - 4 * w - w / 2, origin(2)), 0, vallist(5))
            txtp15.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointMiddleCenter
            txtp15.Height = hsn
            txtp15.InsertionPoint = (Pnt(origin(0) + h + h / 2, origin(1) - 4 * w - w / 2, origin(2)))
        End If

        If CStr(vallist(6)) <> "" Then
            Dim txtp16 As AcadMText
            txtp16 = mdls.AddMText(Pnt(origin(0) + 3 * h + h / 2, origin(1) - 3 * w - w / 2, origin(2)), 0, vallist(6))
            txtp16.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointMiddleCenter
            txtp16.Height = hsn
            txtp16.InsertionPoint = (Pnt(origin(0) + 3 * h + h / 2, origin(1) - 3 * w - w / 2, origin(2)))
        End If

        If CStr(vallist(7)) <> "" Then
            Dim txtp17 As AcadMText
            txtp17 = mdls.AddMText(Pnt(origin(0) + 3 * h + h / 2, origin(1) - 4 * w - w / 2, origin(2)), 0, vallist(7))
            txtp17.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointMiddleCenter
            txtp17.Height = hsn
            txtp17.InsertionPoint = (Pnt(origin(0) + 3 * h + h / 2, origin(1) - 4 * w - w / 2, origin(2)))
        End If


    End Sub

End Class
