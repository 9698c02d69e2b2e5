' Exports the key points of Civil 3D alignments to a Shift_JIS CSV file, in response to an AutoCAD
' command. The command handler runs the steps in a fixed order: it gets the Land application and
' active document, shows a dialog that is filled with every alignment name, exports one or every
' alignment, and then closes the file. Helpers report failure by returning a non-empty error text,
' and the handler prints that text. The opened StreamWriter and the chosen alignment name pass
' between the steps as ByRef arguments, and no shared fields are used.
Imports System.IO
Imports Autodesk.AECC.Interop
Imports Autodesk.AutoCAD.Interop.Common

Public Class AlignSheet

    ''' <summary>
    ''' Runs when AECCJPALIGNSHEET is typed. Each failing step prints its own message and ends the
    ''' command, so at most one error message is shown per run.
    ''' </summary>
    <Autodesk.AutoCAD.Runtime.CommandMethod("AECCJPALIGNSHEET")> _
    Public Sub AeccJpAlignSheet()

        Dim sErrInitialize As String
        Dim oAeccApp As UiLand.AeccApplication = Nothing
        Dim oAeccDoc As UiLand.AeccDocument = Nothing
        Dim oStreamWriter As StreamWriter = Nothing
        Dim sAlignmentName As String = Nothing

        Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("AECCJPALIGNSHEET 処理開始しました." & vbCrLf)

        ' This must run first, because the document object it returns feeds both the dialog's
        ' alignment list and the export.
        sErrInitialize = AeccInitialize(oAeccApp, oAeccDoc)
        If sErrInitialize <> "" Then
            Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("AeccInitialize インスタンス初期化エラー 番号：" & _
                                                          sErrInitialize & vbCrLf)
            Exit Sub
        End If

        ' Initialize reports a cancelled dialog only by leaving the writer as Nothing, which is
        ' why the next check treats Nothing as a cancel.
        Initialize(oStreamWriter, sAlignmentName, oAeccDoc)

        If oStreamWriter Is Nothing Then
            Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("*ｷｬﾝｾﾙ*" & vbCrLf)
            Exit Sub
        End If

        Dim sErrWriter As String
        sErrWriter = WriteData(oStreamWriter, sAlignmentName, oAeccDoc)
        If sErrWriter <> "" Then
            Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("出力ファイルへ書き出すエラー 内容：" & _
                                                          sErrWriter & vbCrLf)
            ' The file is still closed after a write failure. Any close error is dropped here, so
            ' only the write error is reported.
            Final(oStreamWriter)
            Exit Sub
        End If

        Dim sErrFinal As String
        sErrFinal = Final(oStreamWriter)
        If sErrFinal <> "" Then
            Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("出力ファイル閉じるエラー 内容：" & _
                                                          sErrFinal & vbCrLf)
            Exit Sub
        End If

        Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("AECCJPALIGNSHEET処理完了しました." & vbCrLf)
    End Sub

    ''' <summary>
    ''' Fills the dialog's combo box with alignment names and shows it modally. On OK, it opens the
    ''' output file and picks the alignment filter.
    ''' </summary>
    Private Sub Initialize(ByRef oFile As StreamWriter, ByRef sAlignmentName As String, ByRef oAeccDoc As UiLand.AeccDocument)
        'メッセージボックス形式のmsgを作成
        Dim msg As New Window
        Dim oArrayList As New ArrayList,
            sName As String
        ' Names are added in the same order WriteData visits alignments: first by site, then
        ' siteless.
        GetAlignments(oAeccDoc, oArrayList)
        msg.Text = "主要点座標リスト"
        msg.AlignComboBox.Items.Clear()
        For Each sName In oArrayList
            msg.AlignComboBox.Items.Add(sName)
        Next
        ' Selection is set only when there are names, since index 0 does not exist in an empty
        ' combo box.
        If oArrayList.Count > 0 Then
            msg.AlignComboBox.SelectedIndex = 0
        End If


        ' Any result other than OK leaves oFile as Nothing and sAlignmentName unchanged, and no
        ' file is created.
        If Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(msg) <> System.Windows.Forms.DialogResult.OK Then
            oFile = Nothing
            Exit Sub
        End If

        ' Passing False means an existing file is overwritten, not appended to. Text is encoded as
        ' Shift_JIS so the Japanese headers are written in that code page.
        oFile = New StreamWriter(msg.sFileName, False, System.Text.Encoding.GetEncoding("Shift_JIS"))

        ' When RadioButton1 is checked, the name is left empty, and WriteData then exports every
        ' alignment.
        If msg.RadioButton1.Checked = False Then
            sAlignmentName = msg.sAlignmentName
        Else
            sAlignmentName = ""
        End If
    End Sub

    ''' <summary>
    ''' Gets the Land COM application through AutoCAD's GetInterfaceObject using the ProgID below,
    ''' then its active document. Any COM failure jumps to L0 and comes back as the error
    ''' description instead of being thrown.
    ''' </summary>
    Private Function AeccInitialize(ByRef oAeccApp As UiLand.AeccApplication, ByRef oAeccDoc As UiLand.AeccDocument) As String
        On Error GoTo L0
        Err.Clear()
        Dim oApp As Autodesk.AutoCAD.Interop.AcadApplication
        oApp = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        oAeccApp = oApp.GetInterfaceObject("AeccXUiLand.AeccApplication.7.0")
        oAeccDoc = oAeccApp.ActiveDocument
        Return ""
L0:
        Return Err.Description
    End Function

    ''' <summary>
    ''' Returns an empty string after a normal close. If Close raises an error, the error
    ''' description is returned instead.
    ''' </summary>
    Private Function Final(ByRef oFile As StreamWriter) As String
        On Error GoTo L0
        Err.Clear()
        oFile.Close()
        Return ""
L0:
        Return Err.Description
    End Function

    ''' <summary>
    ''' Writes one alignment block: name, pitch and start station, a column header, one row per key
    ''' point, a closing end-point row and two blank lines. It has no error handler of its own, so
    ''' COM errors raised here reach WriteData's handler.
    ''' </summary>
    Private Function WriteAlignmentData(ByRef ofile As StreamWriter, ByRef sAlignmentName As String, ByRef oAeccDoc As UiLand.AeccDocument,
                                  ByRef oAeccAlignment As Land.AeccAlignment) As String
        Dim sErr As String = ""
        Dim bIsEnd As Boolean
        Dim dEnd, dEndNorthing, dEndEasting, dNorthing, dEasting As Double
        Dim dX1, dY1, dX2, dY2, dX3, dY3 As Double
        Dim iCount, iEntityID As Integer
        Dim oAeccAlignmentEntities As Land.AeccAlignmentEntities
        Dim oAeccAlignmentEntity As Land.AeccAlignmentEntity
        Dim oAeccAlignmentTangent As Land.AeccAlignmentTangent
        Dim oAeccAlignmentArc As Land.AeccAlignmentArc
        Dim oAeccAlignmentSpiral As Land.AeccAlignmentSpiral
        Dim oAeccAlignmentSCSGroup As Land.AeccAlignmentSCSGroup
        Dim oSpiralIn, oSpiralOut As Land.AeccAlignmentSpiral
        Dim oAeccLMSSI As Land.AeccLabelMajorStationSetItem
        Dim oAeccLMNSSI As Land.AeccLabelMinorStationSetItem
        Dim sRadiusIn, sRadiusOut, sTangentBearing As String
        Dim dMajor, dMinor, dPitch As Double
        ' Only the first item of each station label set is used. An empty set leaves its increment
        ' at 0.
        dMajor = 0.0#
        If oAeccAlignment.LabelSet.MajorStationLabelSet.Count > 0 Then
            oAeccLMSSI = oAeccAlignment.LabelSet.MajorStationLabelSet.Item(0)
            dMajor = oAeccLMSSI.Increment
        End If
        dMinor = 0.0#
        If oAeccAlignment.LabelSet.MinorStationLabelSet.Count > 0 Then
            oAeccLMNSSI = oAeccAlignment.LabelSet.MinorStationLabelSet.Item(0)
            dMinor = oAeccLMNSSI.Increment
        End If
        ' The minor increment wins when it is positive. For example, major 100 and minor 20 give a
        ' pitch of 20, while major 100 and minor 0 give 100.
        If dMinor <= 0.0# Then
            dPitch = dMajor
        Else
            dPitch = dMinor
        End If
        ofile.WriteLine("路線名," & oAeccAlignment.Name)
        ' Stations are always formatted with the major increment. If there are no major labels,
        ' every station field in the block is empty.
        ofile.WriteLine("ピッチ," & dPitch & ",開始測点," & FormatStation(oAeccAlignment.StartingStation, dMajor))
        ofile.WriteLine("No.,主要点名,測点,X座標,Y座標,始点半径,パラメータ,終点半径,線形長,接線方向角,緩和曲線種類")
        oAeccAlignmentEntities = oAeccAlignment.Entities
        ' Entities are walked in alignment order, starting from the one with no predecessor, not
        ' in collection order.
        iEntityID = GetFirstEntityID(oAeccAlignmentEntities)
        If iEntityID <= 0 Then
            sErr = "開始エンティティが存在しません！"
            Return sErr
        End If
        iCount = 0
        bIsEnd = False
        dEndEasting = 0.0#
        dEndNorthing = 0.0#
        dEnd = 0.0#
        ' Each entity's EntityAfter id becomes the next id to visit. The loop stops when that id
        ' is 0 or negative.
        While iEntityID > 0
            oAeccAlignmentEntity = oAeccAlignmentEntities.EntityAtId(iEntityID)
            iEntityID = oAeccAlignmentEntity.EntityAfter
            ' This marks the last entity, whose ending station and coordinates are kept for the
            ' closing row after the loop.
            If iEntityID <= 0 Then
                bIsEnd = True
            End If
            If oAeccAlignmentEntity.Type = Land.AeccAlignmentEntityType.aeccTangent Then
                oAeccAlignmentTangent = oAeccAlignmentEntity
                ' PointLocation returns northing first, then easting. The X column is given
                ' easting and the Y column northing.
                oAeccAlignment.PointLocation(oAeccAlignmentTangent.StartingStation, 0.0#, dNorthing, dEasting)
                If bIsEnd = True Then
                    dEnd = oAeccAlignmentTangent.EndingStation
                    oAeccAlignment.PointLocation(oAeccAlignmentTangent.EndingStation, 0.0#, dEndNorthing, dEndEasting)
                End If
                ' The direction is formatted as degrees, minutes and seconds with six decimals.
                ' For example, 45d30'15.000000" becomes 45-30-15.000000 after the d and ' are
                ' replaced and the double quote is removed.
                sTangentBearing = oAeccDoc.Utility.AngleToString(oAeccAlignmentTangent.Direction, AcAngleUnits.acDegreeMinuteSeconds, 6)
                sTangentBearing = sTangentBearing.Replace("d", "-")
                sTangentBearing = sTangentBearing.Replace("'", "-")
                sTangentBearing = sTangentBearing.Replace("""", "")
                iCount = iCount + 1
                ofile.WriteLine(iCount & ",," & FormatStation(oAeccAlignmentTangent.StartingStation, dMajor) & "," _
                                & Math.Round(dEasting, 4) & "," & Math.Round(dNorthing, 4) & ",,,," _
                                & Math.Round(oAeccAlignmentTangent.Length, 4) & "," & sTangentBearing & "," & "")
            ElseIf oAeccAlignmentEntity.Type = Land.AeccAlignmentEntityType.aeccArc Then
                oAeccAlignmentArc = oAeccAlignmentEntity
                oAeccAlignment.PointLocation(oAeccAlignmentArc.StartingStation, 0.0#, dNorthing, dEasting)
                If bIsEnd = True Then
                    dEnd = oAeccAlignmentArc.EndingStation
                    oAeccAlignment.PointLocation(oAeccAlignmentArc.EndingStation, 0.0#, dEndNorthing, dEndEasting)
                End If
                sTangentBearing = oAeccDoc.Utility.AngleToString(oAeccAlignmentArc.StartDirection, AcAngleUnits.acDegreeMinuteSeconds, 6)
                sTangentBearing = sTangentBearing.Replace("d", "-")
                sTangentBearing = sTangentBearing.Replace("'", "-")
                sTangentBearing = sTangentBearing.Replace("""", "")
                iCount = iCount + 1
                ofile.WriteLine(iCount & ",," & FormatStation(oAeccAlignmentArc.StartingStation, dMajor) & "," _
                                & Math.Round(dEasting, 4) & "," & Math.Round(dNorthing, 4) & "," _
                                & oAeccAlignmentArc.Radius & ",," & oAeccAlignmentArc.Radius & "," _
                                & Math.Round(oAeccAlignmentArc.Length, 4) & "," & sTangentBearing & "," & "")
            ElseIf oAeccAlignmentEntity.Type = Land.AeccAlignmentEntityType.aeccSpiral Then
                oAeccAlignmentSpiral = oAeccAlignmentEntity
                oAeccAlignment.PointLocation(oAeccAlignmentSpiral.StartingStation, 0.0#, dNorthing, dEasting)
                If bIsEnd = True Then
                    dEnd = oAeccAlignmentSpiral.EndingStation
                    oAeccAlignment.PointLocation(oAeccAlignmentSpiral.EndingStation, 0.0#, dEndNorthing, dEndEasting)
                End If
                ' A radius with a magnitude above 9.9999999E+7 is written as an empty field
                ' instead of its numeric value.
                If oAeccAlignmentSpiral.RadiusIn > 9.9999999E+7 Or oAeccAlignmentSpiral.RadiusIn < -9.9999999E+7 Then
                    sRadiusIn = ""
                Else
                    sRadiusIn = oAeccAlignmentSpiral.RadiusIn
                End If
                If oAeccAlignmentSpiral.RadiusOut > 9.9999999E+7 Or oAeccAlignmentSpiral.RadiusOut < -9.9999999E+7 Then
                    sRadiusOut = ""
                Else
                    sRadiusOut = oAeccAlignmentSpiral.RadiusOut
                End If
                sTangentBearing = oAeccDoc.Utility.AngleToString(oAeccAlignmentSpiral.StartDirection, AcAngleUnits.acDegreeMinuteSeconds, 6)
                sTangentBearing = sTangentBearing.Replace("d", "-")
                sTangentBearing = sTangentBearing.Replace("'", "-")
                sTangentBearing = sTangentBearing.Replace("""", "")
                iCount = iCount + 1
                ofile.WriteLine(iCount & ",," & FormatStation(oAeccAlignmentSpiral.StartingStation, dMajor) & "," _
                                & Math.Round(dEasting, 4) & "," & Math.Round(dNorthing, 4) & "," _
                                & sRadiusIn & "," & oAeccAlignmentSpiral.A & "," & sRadiusOut & "," _
                                & Math.Round(oAeccAlignmentSpiral.Length, 4) & "," & sTangentBearing & "," _
                                & FormatSpiralType(oAeccAlignmentSpiral.SpiralType))
            ElseIf oAeccAlignmentEntity.Type = Land.AeccAlignmentEntityType.aeccSpiralCurveSpiralGroup Then
                ' A spiral-curve-spiral group becomes three rows: spiral-in start, arc start and
                ' spiral-out start. Its end point appears only if the group is the last entity.
                oAeccAlignmentSCSGroup = oAeccAlignmentEntity
                oSpiralIn = oAeccAlignmentSCSGroup.SpiralIn
                oAeccAlignmentArc = oAeccAlignmentSCSGroup.Arc
                oSpiralOut = oAeccAlignmentSCSGroup.SpiralOut
                ' Here dX receives northing and dY receives easting, which is why each row below
                ' writes dY before dX.
                oAeccAlignment.PointLocation(oSpiralIn.StartingStation, 0.0#, dX1, dY1)
                oAeccAlignment.PointLocation(oSpiralIn.EndingStation, 0.0#, dX2, dY2)
                oAeccAlignment.PointLocation(oSpiralOut.StartingStation, 0.0#, dX3, dY3)
                If bIsEnd = True Then
                    dEnd = oSpiralOut.EndingStation
                    oAeccAlignment.PointLocation(oSpiralOut.EndingStation, 0.0#, dEndNorthing, dEndEasting)
                End If
                If oSpiralIn.RadiusIn > 9.9999999E+7 Or oSpiralIn.RadiusIn < -9.9999999E+7 Then
                    sRadiusIn = ""
                Else
                    sRadiusIn = oSpiralIn.RadiusIn
                End If
                If oSpiralIn.RadiusOut > 9.9999999E+7 Or oSpiralIn.RadiusOut < -9.9999999E+7 Then
                    sRadiusOut = ""
                Else
                    sRadiusOut = oSpiralIn.RadiusOut
                End If
                sTangentBearing = oAeccDoc.Utility.AngleToString(oSpiralIn.StartDirection, AcAngleUnits.acDegreeMinuteSeconds, 6)
                sTangentBearing = sTangentBearing.Replace("d", "-")
                sTangentBearing = sTangentBearing.Replace("'", "-")
                sTangentBearing = sTangentBearing.Replace("""", "")
                iCount = iCount + 1
                ofile.WriteLine(iCount & ",," & FormatStation(oSpiralIn.StartingStation, dMajor) & "," _
                                & Math.Round(dY1, 4) & "," & Math.Round(dX1, 4) & "," _
                                & sRadiusIn & "," & oSpiralIn.A & "," & sRadiusOut & "," _
                                & Math.Round(oSpiralIn.Length, 4) & "," & sTangentBearing & "," _
                                & FormatSpiralType(oSpiralIn.SpiralType))
                sTangentBearing = oAeccDoc.Utility.AngleToString(oAeccAlignmentArc.StartDirection, AcAngleUnits.acDegreeMinuteSeconds, 6)
                sTangentBearing = sTangentBearing.Replace("d", "-")
                sTangentBearing = sTangentBearing.Replace("'", "-")
                sTangentBearing = sTangentBearing.Replace("""", "")
                iCount = iCount + 1
                ' The arc row uses the spiral-in ending station, because that is where the arc
                ' begins within the group.
                ofile.WriteLine(iCount & ",," & FormatStation(oSpiralIn.EndingStation, dMajor) & "," _
                                & Math.Round(dY2, 4) & "," & Math.Round(dX2, 4) & "," _
                                & oAeccAlignmentArc.Radius & ",," & oAeccAlignmentArc.Radius & "," _
                                & Math.Round(oAeccAlignmentArc.Length, 4) & "," & sTangentBearing & "," & "")
                If oSpiralOut.RadiusIn > 9.9999999E+7 Or oSpiralOut.RadiusIn < -9.9999999E+7 Then
                    sRadiusIn = ""
                Else
                    sRadiusIn = oSpiralOut.RadiusIn
                End If
                If oSpiralOut.RadiusOut > 9.9999999E+7 Or oSpiralOut.RadiusOut < -9.9999999E+7 Then
                    sRadiusOut = ""
                Else
                    sRadiusOut = oSpiralOut.RadiusOut
                End If
                sTangentBearing = oAeccDoc.Utility.AngleToString(oSpiralOut.StartDirection, AcAngleUnits.acDegreeMinuteSeconds, 6)
                sTangentBearing = sTangentBearing.Replace("d", "-")
                sTangentBearing = sTangentBearing.Replace("'", "-")
                sTangentBearing = sTangentBearing.Replace("""", "")
                iCount = iCount + 1
                ofile.WriteLine(iCount & ",," & FormatStation(oSpiralOut.StartingStation, dMajor) & "," _
                                & Math.Round(dY3, 4) & "," & Math.Round(dX3, 4) & "," _
                                & sRadiusIn & "," & oSpiralOut.A & "," & sRadiusOut & "," _
                                & Math.Round(oSpiralOut.Length, 4) & "," & sTangentBearing & "," _
                                & FormatSpiralType(oSpiralOut.SpiralType))
            Else
                ' Other entity groups have no rows here, so the block would be incomplete.
                sErr = "未対応のエンティティです！ 種類：" & oAeccAlignmentEntity.Type
                Return sErr
            End If
        End While

        ' The closing row holds the end station and end point of the last entity, with the
        ' remaining columns left empty.
        iCount = iCount + 1
        ofile.WriteLine(iCount & ",," & FormatStation(dEnd, dMajor) & "," _
                        & Math.Round(dEndEasting, 4) & "," & Math.Round(dEndNorthing, 4) & ",,,,,,")
        ' Two empty lines separate this block from the next alignment's block in the same file.
        ofile.WriteLine("")
        ofile.WriteLine("")

        Return sErr
    End Function

    ''' <summary>
    ''' Writes the file title, then calls WriteAlignmentData for each matching alignment. Site
    ''' alignments come first, then siteless ones. The first non-empty error stops the export.
    ''' Errors raised in this method or in WriteAlignmentData jump to L0.
    ''' </summary>
    Private Function WriteData(ByRef oFile As StreamWriter, ByRef sAlignmentName As String, ByRef oAeccDoc As UiLand.AeccDocument) As String
        On Error GoTo L0
        Err.Clear()

        oFile.WriteLine("主要点座標リスト")
        oFile.WriteLine("")

        Dim iAlignment As Integer
        Dim iSite As Integer
        Dim oAeccAlignment As Land.AeccAlignment
        Dim oAeccSite As Land.AeccSite
        Dim sErr As String = ""

        For iSite = 0 To (oAeccDoc.Sites.Count - 1)
            oAeccSite = oAeccDoc.Sites.Item(iSite)

            For iAlignment = 0 To (oAeccSite.Alignments.Count - 1)
                oAeccAlignment = oAeccSite.Alignments.Item(iAlignment)
                ' An empty name matches every alignment. Otherwise, matching is by exact name, so
                ' alignments with the same name in different sites are each written.
                If sAlignmentName = "" Or (sAlignmentName <> "" And sAlignmentName = oAeccAlignment.Name) Then
                    sErr = WriteAlignmentData(oFile, sAlignmentName, oAeccDoc, oAeccAlignment)
                    If sErr <> "" Then Return sErr
                End If
            Next
        Next

        If oAeccDoc.AlignmentsSiteless.Count <= 0 Or sErr <> "" Then
            Return sErr
        End If

        ' Siteless alignments get the same filter and error handling as site alignments.
        For iAlignment = 0 To (oAeccDoc.AlignmentsSiteless.Count - 1)
            oAeccAlignment = oAeccDoc.AlignmentsSiteless.Item(iAlignment)

            If sAlignmentName = "" Or (sAlignmentName <> "" And sAlignmentName = oAeccAlignment.Name) Then
                sErr = WriteAlignmentData(oFile, sAlignmentName, oAeccDoc, oAeccAlignment)
                If sErr <> "" Then Return sErr
            End If
        Next

        Return sErr
L0:
        Return Err.Description

    End Function

    ''' <summary>
    ''' Collects names in site order, then siteless. If a COM call fails, the jump to L0 ends
    ''' collection quietly, and the list keeps whatever names were added before the failure.
    ''' </summary>
    Private Sub GetAlignments(ByRef oAeccDoc As UiLand.AeccDocument, ByRef oArrayList As ArrayList)
        On Error GoTo L0

        Dim iAlignment As Integer
        Dim iSite As Integer
        Dim oAeccAlignment As Land.AeccAlignment

        For iSite = 0 To (oAeccDoc.Sites.Count - 1)
            Dim oAeccSite As Land.AeccSite = oAeccDoc.Sites.Item(iSite)

            For iAlignment = 0 To (oAeccSite.Alignments.Count - 1)
                oAeccAlignment = oAeccSite.Alignments.Item(iAlignment)
                oArrayList.Add(oAeccAlignment.Name)
            Next
        Next

        For iAlignment = 0 To (oAeccDoc.AlignmentsSiteless.Count - 1)
            oAeccAlignment = oAeccDoc.AlignmentsSiteless.Item(iAlignment)

            oArrayList.Add(oAeccAlignment.Name)
        Next

L0:
    End Sub

    'メジャー測点フォーマット
    Private Function FormatStation(ByRef dStation As Double, ByRef dInterval As Double) As String
        ' Splits a station into a whole count of intervals and a remainder. For example, station
        ' 1234.5 with interval 100 gives 12 and 34.5, written as "12+34.5". An interval of 0 gives
        ' an empty string.
        Dim dSta As Double
        Dim sTxt As String
        If dInterval <> 0.0# Then
            ' Int rounds down, so negative stations keep a non-negative remainder. For example,
            ' -50 with interval 100 gives -1 and 50, written as "-1+50".
            Dim lKP As Long = Int(dStation / dInterval)
            dSta = dStation - Int(dStation / dInterval) * dInterval
            dSta = Math.Round(dSta, 4)
            sTxt = lKP & "+" & dSta
        Else
            sTxt = ""
        End If
        Return sTxt
    End Function

    ''' <summary>
    ''' A type value of 1 is written as Clothoid. Any other value is returned as its number
    ''' converted to text.
    ''' </summary>
    Private Function FormatSpiralType(ByRef iType As Double) As String
        If iType = 1 Then
            Return "Clothoid"
        End If
        Return iType
    End Function
    'アライメントの開始エンティティＩＤを取得する
    Private Function GetFirstEntityID(ByRef oAlignmentEntities As Land.AeccAlignmentEntities) As Integer
        ' Scans the collection for the entity whose EntityBefore is 0 and returns its Id.
        Dim iLoop As Integer
        Dim oAlignmentEntity As Land.AeccAlignmentEntity
        For iLoop = 0 To oAlignmentEntities.Count - 1
            oAlignmentEntity = oAlignmentEntities.Item(iLoop)
            If oAlignmentEntity.EntityBefore = 0 Then
                Return oAlignmentEntity.Id
            End If
        Next iLoop
        ' A return of 0 means no entity without a predecessor was found, including when the
        ' collection is empty, and WriteAlignmentData reports this as a missing start entity.
        Return 0
    End Function

End Class
