' Registers an AutoCAD command that writes a Shift_JIS CSV "IP法入力データリスト" for Civil 3D alignments.
' The command gets the active Civil document, shows the Window dialog filled with centerline
' alignment names, opens the chosen file, writes a title, then one block per selected alignment,
' and finally flushes and closes the file. For each alignment it walks the entity chain from the
' first entity through EntityAfter, writing a row per line with its start point, direction and
' length, plus a row for the end of a trailing line. Helpers report errors as description strings,
' where "" means success.
Imports System
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput

'１行目にImports文を記述します(他にもNamespace等のファイル上部に必要な定義があればここに記述)
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.Land.DatabaseServices
Imports System.Collections
Imports System.IO
Imports System.Text

''' ------------------------------------------------------------------------------
''' <summary>
''' ＩＰ法入力データリスト
''' </summary>
''' ------------------------------------------------------------------------------
Public Class IPSheet

#Region "処理"

    ''' <summary>
    ''' Runs in order: get document, dialog, write, close; each failure prints to the command line
    ''' and stops.
    ''' </summary>
    <CommandMethod("AECCJPIPSHEET")> _
   Public Sub AeccJpIPSheet()

        Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("AECCJPIPSHEET 処理開始しました." & vbCrLf)

        '==============================================================================================================================
        '//// 初期化
        '==============================================================================================================================
        Dim sRet As String = ""


        Dim oAeccDoc As CivilDocument = Nothing
        ' AeccInitialize returns "" on success, otherwise the error description.
        sRet = AeccInitialize(oAeccDoc)
        If sRet <> "" Then
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("AeccInitialize" & " インスタンス初期化エラー 番号：" & sRet & vbNewLine)
            Exit Sub
        End If

        '//// 初期処理
        Dim oFile As StreamWriter = Nothing
        Dim sAlignmentName As String = ""

        ' Initialize signals cancel by leaving oFile Nothing; sAlignmentName "" selects every
        ' centerline alignment.
        Call Initialize(oFile, sAlignmentName, oAeccDoc)
        If oFile Is Nothing Then
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("*ｷｬﾝｾﾙ*" & vbCrLf)
            Exit Sub
        End If


        '//// 出力ファイルへ書き出す
        sRet = WriteData(oFile, sAlignmentName, oAeccDoc)
        If sRet <> "" Then
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("機能：[出力ファイルへ書き出すエラー] エラー内容：[" & sRet & "]" & vbNewLine)
            ' The file is still closed so partial output is flushed and the handle released;
            ' Final's own result is ignored here.
            Call Final(oFile)
            Exit Sub
        End If

        '//// 出力ファイル閉じる
        sRet = Final(oFile)
        If sRet <> "" Then
            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("機能：[出力ファイル閉じるエラー] エラー内容：[" & sRet & "]" & vbNewLine)
            Exit Sub
        End If



        Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("AECCJPIPSHEET コマンド処理を完了しました." & vbCrLf)

    End Sub
#End Region

#Region "Initialize"
    ''' <summary>
    ''' Fills the combo with centerline names, shows the dialog modally and, on OK, opens the chosen
    ''' path with append False, so an existing file is overwritten, in Shift_JIS.
    ''' </summary>
    Private Sub Initialize(ByRef oFile As StreamWriter, ByRef sAlignmentName As String, ByRef oAeccDoc As CivilDocument)
        Dim Dlg As New Window

        Dim oAlignmentsList As New ArrayList
        Call GetAlignments(oAeccDoc, oAlignmentsList)

        Dlg.Text = "ＩＰ法入力データリスト"

        Dlg.AlignComboBox.Items.Clear()
        Dim sAlignment As String
        For Each sAlignment In oAlignmentsList
            Dlg.AlignComboBox.Items.Add(sAlignment)
        Next

        ' With no alignments the combo is left with no selection.
        If oAlignmentsList.Count > 0 Then Dlg.AlignComboBox.SelectedIndex = 0

        ' Any result other than OK, including the cancel button, leaves oFile Nothing, which the
        ' caller treats as cancel.
        If Application.ShowModalDialog(Dlg) <> DialogResult.OK Then
            oFile = Nothing
            Exit Sub
        End If

        oFile = New StreamWriter(Dlg.sFileName, False, Encoding.GetEncoding("Shift_JIS"))

        ' sAlignmentName stays "" when RadioButton1 is checked, matching the value the dialog
        ' itself stored.
        If Dlg.RadioButton1.Checked = False Then
            sAlignmentName = Dlg.sAlignmentName
        Else
            sAlignmentName = ""
        End If

    End Sub
#End Region

#Region "AeccInitialize"
    ''' <summary>
    ''' Any exception while reading CivilApplication.ActiveDocument jumps to L0 and returns its
    ''' description; "" means oAeccDoc was set.
    ''' </summary>
    Private Function AeccInitialize(ByRef oAeccDoc As CivilDocument) As String
        On Error GoTo L0
        Err.Clear()
        oAeccDoc = CivilApplication.ActiveDocument

        Return ""
L0:
        Return Err.Description
    End Function
#End Region

#Region "Final"
    ''' <summary>
    ''' Flush comes before Close; any failure is returned as text rather than thrown.
    ''' </summary>
    Private Function Final(ByRef oFile As StreamWriter) As String
        On Error GoTo L0
        Err.Clear()
        oFile.Flush()
        oFile.Close()
        Return ""
L0:
        Return Err.Description
    End Function
#End Region


#Region "WriteAlignmentData"
    ''' <summary>
    ''' Writes one alignment's block: name line, pitch and start station line, column title, one row
    ''' per line entity, then two blank lines. Returns "" or the error text.
    ''' </summary>
    Private Function WriteAlignmentData(ByRef oFile As StreamWriter, ByRef sAlignmentName As String, _
                                        ByRef oAeccDoc As CivilDocument, ByRef oAeccAlignment As Autodesk.Civil.Land.DatabaseServices.Alignment) As String


        Try
            Err.Clear()
            WriteAlignmentData = ""

            Dim d_Interval As Double
            ' Pitch falls back to 100.0 if StationIndexIncrement throws; it is both printed and
            ' used as the divisor in FormatStation.
            Try
                d_Interval = oAeccAlignment.StationIndexIncrement
            Catch
                d_Interval = 100.0
            End Try

            '//// 路線名出力
            oFile.WriteLine("路線名," & oAeccAlignment.Name)

            '//// 緩和曲線種類,,ピッチ,**m,開始測点,***
            oFile.WriteLine("緩和曲線種類,,ピッチ," & d_Interval & ",開始測点," & FormatStation(oAeccAlignment.StartingStation, d_Interval))


            Dim lIdx As Integer
            Dim lPt As Integer
            Dim oAeccEntities As AlignmentEntityCollection
            Dim oAeccEntity As AlignmentEntity
            Dim sDirection As String
            Dim d_len As Double
            Dim d_dirc As Double

            Dim oAeccLine As Autodesk.Civil.Land.DatabaseServices.AlignmentLine
            Dim sngPoint1 As Autodesk.AutoCAD.Geometry.Point2d
            Dim sngPoint2 As Autodesk.AutoCAD.Geometry.Point2d

            '//// タイトル
            oFile.WriteLine("No.,X座標,Y座標,角度指示,IP方向角,IP間距離")


            '//// 接続線形あるかどうか
            oAeccEntities = oAeccAlignment.Entities
            lIdx = GetFirstEntityID(oAeccEntities)
            ' 0 or less means no first entity; GoTo L0 leaves the Try normally, returning the
            ' message without the blank lines, and WriteData then stops all output.
            If lIdx <= 0 Then
                WriteAlignmentData = "開始エンティティが存在しません！"
                GoTo L0
            End If


            ' lPt counts output rows; it grows only for line entities, so arcs and spirals get no
            ' row.
            lPt = 0
            Do While lIdx > 0

                oAeccEntity = oAeccEntities.EntityAtId(lIdx)

                ' The next ID is read before this entity is handled, so skipping it still
                ' advances; a failure here sets 0 and ends the loop.
                Try
                    lIdx = oAeccEntity.EntityAfter
                Catch
                    lIdx = 0
                End Try

                '//// 直線
                If oAeccEntity.EntityType = AlignmentEntityType.Line Then
                    ' The number is taken before the points are read, so a skipped line still uses
                    ' up its number.
                    lPt = lPt + 1

                    oAeccLine = oAeccEntity
                    Try
                        If oAeccLine Is Nothing Then GoTo ContinueLine
                        sngPoint1 = oAeccLine.PassThroughPoint1
                        sngPoint2 = oAeccLine.PassThroughPoint2
                    Catch
                        GoTo ContinueLine
                    End Try
                    d_dirc = oAeccLine.Direction
                    ' Degrees-minutes-seconds text with precision 6 is reshaped: the d and ' marks
                    ' become "-" and the " mark is dropped, so 45d30'15" becomes 45-30-15.
                    sDirection = Autodesk.AutoCAD.Runtime.Converter.AngleToString(d_dirc, AngularUnitFormat.DegreesMinutesSeconds, 6)
                    sDirection = sDirection.Replace("d", "-")
                    sDirection = sDirection.Replace("'", "-")
                    sDirection = sDirection.Replace(Chr(34), "")

                    ' Planar distance between the two pass-through points, e.g. (0,0) to (3,4)
                    ' gives 5.
                    d_len = Math.Sqrt(Math.Pow(sngPoint2.X - sngPoint1.X, 2) + Math.Pow(sngPoint2.Y - sngPoint1.Y, 2))

                    ' The X座標 column gets the point's Y and the Y座標 column its X, each rounded to
                    ' 4 decimals; the 角度指示 column stays empty.
                    oFile.WriteLine(lPt & "," & Math.Round(sngPoint1.Y, 4) & "," & Math.Round(sngPoint1.X, 4) & ",," & sDirection & "," & Math.Round(d_len, 4))

                    ' When nothing follows, the end point of this line is written as one more
                    ' numbered row with empty angle, direction and length; if the last entity is
                    ' not a line, no such row is written.
                    If lIdx <= 0 Then
                        lPt = lPt + 1
                        oFile.WriteLine(lPt & "," & Math.Round(sngPoint2.Y, 4) & "," & Math.Round(sngPoint2.X, 4) & ",,,")
                    End If

                End If

ContinueLine:
            Loop
            oFile.WriteLine("")
            oFile.WriteLine("")

L0:
        Catch
            WriteAlignmentData = Err.Description
        End Try


    End Function
#End Region

#Region "WriteData"
    ''' <summary>
    ''' Writes the file title, then, inside one open-close transaction, each matching alignment's
    ''' block; the first failing block is rethrown so the loop stops and its message is returned.
    ''' </summary>
    Private Function WriteData(ByRef oFile As StreamWriter, ByRef sAlignmentName As String, _
                               ByRef oAeccDoc As CivilDocument) As String
        Err.Clear()
        WriteData = ""

        oFile.WriteLine("IP法入力データリスト")
        oFile.WriteLine("")

        Using oDbTrans As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartOpenCloseTransaction()
            Try

                Dim ObjectId As ObjectId
                Dim oAeccAlignment As Autodesk.Civil.Land.DatabaseServices.Alignment
                For Each ObjectId In oAeccDoc.GetAlignmentIds()
                    oAeccAlignment = oDbTrans.GetObject(ObjectId, OpenMode.ForRead)

                    '//// 非表示になるかどうか
                    If (oAeccAlignment.AlignmentType = Autodesk.Civil.Land.DatabaseServices.AlignmentType.Centerline And sAlignmentName = "") Or _
                        (sAlignmentName <> "" And sAlignmentName = oAeccAlignment.Name) Then

                        WriteData = WriteAlignmentData(oFile, sAlignmentName, oAeccDoc, oAeccAlignment)
                        If WriteData <> "" Then
                            ' Throwing sends the returned message into the Catch, where
                            ' Err.Description yields the same text.
                            Throw New System.Exception(WriteData)
                        End If
                    End If

                Next
                WriteData = ""

            Catch
                WriteData = Err.Description
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Collects centerline alignment names in document order for the combo; an exception ends the
    ''' listing silently, keeping the names gathered so far.
    ''' </summary>
    Private Sub GetAlignments(ByRef oAeccDoc As CivilDocument, ByRef oArrayList As ArrayList)
        Dim i As Integer
        Dim oAeccAlignment As Autodesk.Civil.Land.DatabaseServices.Alignment

        oArrayList.Clear()

        Using oDbTrans As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartOpenCloseTransaction()
            Try
                For i = 0 To oAeccDoc.GetAlignmentIds.Count - 1
                    oAeccAlignment = oDbTrans.GetObject(oAeccDoc.GetAlignmentIds.Item(i), OpenMode.ForRead)
                    If oAeccAlignment.AlignmentType = Autodesk.Civil.Land.DatabaseServices.AlignmentType.Centerline Then
                        oArrayList.Add(oAeccAlignment.Name)
                    End If
                Next

            Catch
            End Try
        End Using

    End Sub
#End Region

#Region "FormatStation"
    ''' <summary>
    ''' Splits a station into whole pitches and remainder: pitch 100 and station 1234.567 give 12
    ''' and 34.57, so "12+34.57". Int floors, so -50 gives "-1+50"; pitch 0 returns "" instead of
    ''' dividing.
    ''' </summary>
    Private Function FormatStation(ByRef dStation As Double, ByRef dInterval As Double) As String

        Dim dOutStation As Double

        If dInterval = 0 Then
            Return ""
        End If

        Dim lKP As Long = Int(dStation / dInterval)
        dOutStation = dStation - Int(dStation / dInterval) * dInterval
        dOutStation = Math.Round(dOutStation, 2)

        Return lKP & "+" & dOutStation

    End Function
#End Region

#Region "GetFirstEntityID"
    '  接続線形あるかどうか
    Private Function GetFirstEntityID(ByRef oAlignmentEntities As AlignmentEntityCollection) As Integer

        Try
            ' If First or EntityId throws, 0 is returned, which the caller reads as no entities.
            Return oAlignmentEntities.First.EntityId
        Catch
            Return 0
        End Try

    End Function
#End Region

End Class
