Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Interop.Common
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Microsoft.Win32
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AECC.Interop.Land

Partial Public Class MainClass

    Sub drawtest(ByVal minobj As Object, ByVal maxobj As Object, ByRef acaddoc As AcadDocument)
        ' Four corner vertices as x,y,z triples (12 doubles). The first two take the z of minobj
        ' and the last two the z of maxobj.
        Dim pts(11) As Double
        Dim pl As AcadPolyline
        pts(0) = CDbl(minobj(0))
        pts(1) = CDbl(minobj(1))
        pts(2) = CDbl(minobj(2))
        pts(3) = CDbl(minobj(0))
        pts(4) = CDbl(maxobj(1))
        pts(5) = CDbl(minobj(2))
        pts(6) = CDbl(maxobj(0))
        pts(7) = CDbl(maxobj(1))
        pts(8) = CDbl(maxobj(2))
        pts(9) = CDbl(maxobj(0))
        pts(10) = CDbl(minobj(1))
        pts(11) = CDbl(maxobj(2))
        pl = acaddoc.ModelSpace.AddPolyline(pts)
        ' Closing adds the fourth edge back to the first vertex.
        pl.Closed = True
    End Sub

    <CommandMethod("AECCJPSECTIONTBDRAW")>
    Public Sub AECCJPSECTIONTBDRAW()
        Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
        Dim AcApplication As AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        Dim acaddoc As AcadDocument
        Dim orgfirstpt As Double
        Dim window As New MainWin
        Dim type As Long = 0
        acaddoc = AcApplication.ActiveDocument
        Dim i As Long
        Dim val As String = ""
        Dim interval As Double = 100
        Dim cinterval As Double = 20
        Dim setcam As Boolean = False
        Dim dispvalarray As New ArrayList
        Dim gelev As AeccProfile = Nothing
        Dim jelev As AeccProfile = Nothing
        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim pp As String
        Dim updirectory As Boolean
        ' The current DIMSCALE is read once here and passed both to the station lookup and to
        ' every table draw call.
        orgfirstpt = db.Dimscale
        ' Cancelling any dialog exits before anything is drawn or saved.
        If Application.ShowModalDialog(window) <> Windows.Forms.DialogResult.OK Then
            ed.WriteMessage("*ｷｬﾝｾﾙ*")
            Exit Sub
        End If
        pp = "F3"
        updirectory = False
        ' setcam comes back False when no station data was found, and the command stops before the
        ' option dialog.
        Call getAlignmentSta(AcApplication, val, cinterval, interval, setcam, dispvalarray, gelev, jelev, getAlignmentName(window.filename), pp, orgfirstpt, updirectory)
        If setcam = False Then
            MsgBox("平面線形又は横断抽出ラインの情報が見つかりません", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "横断図数量表作成")
            Exit Sub
        End If
        Dim comlist As New ArrayList
        Dim comlist1 As New ArrayList
        Call getcomlist(window.filename, comlist, comlist1)
        Dim htlist As ArrayList
        Dim setoptlist As ArrayList
        If window.type = 0 Then
            type = 0
            Dim winsec As New JH1Opt
            Dim valinit As New ArrayList
            ' Setting slots 1/2/3 pair with type 0/1/2 and with the first argument of processxml.
            ' The slot is saved only after OK.
            Call readsetting(1, valinit)
            winsec.valinitlist = valinit
            winsec.comlist = comlist
            winsec.comlist1 = comlist1
            If Application.ShowModalDialog(winsec) <> Windows.Forms.DialogResult.OK Then
                ed.WriteMessage("*ｷｬﾝｾﾙ*")
                Exit Sub
            End If
            Call savsetting(1, winsec.vallist)
            htlist = winsec.returnlist
        ElseIf window.type = 1 Then
            type = 1
            Dim winsec As New JH2Opt
            Dim valinit As New ArrayList
            Call readsetting(2, valinit)
            winsec.valinitlist = valinit
            winsec.comlist = comlist
            winsec.comlist1 = comlist1
            If Application.ShowModalDialog(winsec) <> Windows.Forms.DialogResult.OK Then
                ed.WriteMessage("*ｷｬﾝｾﾙ*")
                Exit Sub
            End If
            Call savsetting(2, winsec.vallist)
            htlist = winsec.returnlist
        Else
            type = 2
            Dim winsec As New MlitOpt
            Dim valinit As New ArrayList
            Call readsetting(3, valinit)
            winsec.valinitlist = valinit
            winsec.comlist = comlist
            winsec.comlist1 = comlist1
            If Application.ShowModalDialog(winsec) <> Windows.Forms.DialogResult.OK Then
                ed.WriteMessage("*ｷｬﾝｾﾙ*")
                Exit Sub
            End If
            Call savsetting(3, winsec.vallist)
            htlist = winsec.returnlist
        End If
        setoptlist = window.doptlist

        ' dispvalarray holds groups of three: i is the station and i+2 is the value handed to the
        ' draw routine. i+1 is not read here.
        For i = 0 To dispvalarray.Count - 1 Step 3
            Dim valpt As New ArrayList
            Dim dispvalstring As String
            Dim datum As Double = 0
            Dim set1 As Boolean = False
            Dim set2 As Boolean = False
            Dim lev1 As Double = 0
            Dim lev2 As Double = 0
            dispvalstring = sokudenview(CDbl(dispvalarray(i)), val, interval, cinterval, pp, updirectory)
            ' valpt always gets exactly four entries here: station text, jelev height, gelev
            ' height, difference. Each missing value is an empty string, so the column positions
            ' never shift.
            valpt.Add(dispvalstring)
            Dim jnull As Boolean = False
            If Not jelev Is Nothing Then
                ' Both ends are inclusive. ElevationAt is only called for stations inside the
                ' profile's range.
                If dispvalarray(i) >= jelev.StartingStation And dispvalarray(i) <= jelev.EndingStation Then
                    Dim elev1 As Object
                    elev1 = jelev.ElevationAt(CDbl(dispvalarray(i)))
                    lev1 = CDbl(elev1)
                    set1 = True
                    datum = CDbl(elev1)
                    Dim prec1 As Integer = 3
                    prec1 = CInt(setoptlist(0))
                    ' The format is built from an option digit, e.g. 2 gives "F2" and 12.3456
                    ' shows as "12.35". Options 0, 1 and 3 set the precision here; option 2 is not
                    ' read.
                    dispvalstring = datum.ToString("F" + prec1.ToString)
                    valpt.Add(dispvalstring)
                Else
                    jnull = True
                End If
            Else
                jnull = True
            End If
            If jnull = True Then
                valpt.Add("")
            End If
            Dim rnull As Boolean = False
            If Not gelev Is Nothing Then
                If dispvalarray(i) >= gelev.StartingStation And dispvalarray(i) <= gelev.EndingStation Then
                    Dim elev2 As Object = gelev.ElevationAt(CDbl(dispvalarray(i)))
                    lev2 = CDbl(elev2)
                    set2 = True
                    datum = CDbl(elev2)
                    Dim prec2 As Integer = 3
                    prec2 = CInt(setoptlist(1))
                    dispvalstring = datum.ToString("F" + prec2.ToString)
                    valpt.Add(dispvalstring)
                Else
                    rnull = True
                End If
            Else
                rnull = True
            End If
            If rnull = True Then
                valpt.Add("")
            End If
            ' The difference needs both heights. It is gelev minus jelev, e.g. 105.2 - 103.0 =
            ' 2.2, shown as "2.200" with precision 3.
            If set1 = True And set2 = True Then
                datum = lev2 - lev1
                Dim the1 As Integer = 3
                the1 = CInt(setoptlist(3))
                dispvalstring = datum.ToString("F" + the1.ToString)
                valpt.Add(dispvalstring)
            Else
                valpt.Add("")
            End If
            If type = 0 Then
                Call processxml(1, dispvalarray(i), window.filename, htlist, valpt, setoptlist)
                Call drawjhtb2(dispvalarray(i + 2), acaddoc, orgfirstpt, valpt)
            ElseIf type = 1 Then
                Call processxml(2, dispvalarray(i), window.filename, htlist, valpt, setoptlist)
                Call drawjhtb1(dispvalarray(i + 2), acaddoc, orgfirstpt, valpt)
            Else
                Call processxml(3, dispvalarray(i), window.filename, htlist, valpt, setoptlist)
                Call drawmlittb(dispvalarray(i + 2), acaddoc, orgfirstpt, valpt)
            End If
        Next

        ed.WriteMessage("完了しました.")
    End Sub

End Class
