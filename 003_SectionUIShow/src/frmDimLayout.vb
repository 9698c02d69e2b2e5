' Lays out annotation on roadway cross-sections through the AutoCAD COM interop.
' drwSubAssemblyCodes reads a picked subassembly's links and points, and drwCodes draws a stack of
' text labels at each chosen point; every label carries AeccJpDimCodes xdata holding the base
' point, the subassembly name and the offset. LayoutSecDim, DefRwElev and DefSlopeGrade let the
' user pick those labels, read the xdata back from them, and draw a dimension, an elevation leader
' or a slope caption. Each of these three writes AeccJpDimDefine xdata onto the new entity in the
' same 17-item, brace-grouped layout. Code labels must therefore exist before the layout buttons
' can do anything. Text sizes always come from DIMTXT times DIMSCALE, with a zero scale treated as
' 1.
Option Strict Off
Option Explicit On
Imports Autodesk.AutoCAD.Interop.Common
Public Class frmDimLayout

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Application name under which drwCodes writes xdata on every code label, and the name each
    ''' selection loop passes to GetXData; labels already in a drawing are found only while this
    ''' string is unchanged.
    ''' </summary>
    Public Const gAeccJpDimCodes As String = "AeccJpDimCodes"
    Public Const gProjectName As String = "横断寸法レイアウト"
    ''' <summary>
    ''' Application name that heads the xdata the layout routines attach to the dimension, leader
    ''' text or caption they create.
    ''' </summary>
    Public Const gAeccJpDimDefine As String = "AeccJpDimDefine"
    ''' <summary>
    ''' Seven-decimal value used for the angle ranges and rotations in DefSlopeGrade.
    ''' </summary>
    Public Const PI As Double = 3.1415926

    'メソッドテスト現況プロファイルのオフセットが有効か？
    Function checkpt(ByVal ptval As Object) As Boolean
        ' Err is cleared first so that only a failure of the index below can turn the result
        ' False, not an error left over from an earlier call.
        Err.Clear()
        On Error Resume Next
        checkpt = True '0以上
        Dim val As Double = 0
        ' Any value that can be indexed at 1 passes. Nothing or a scalar (for example, what a
        ' cancelled point prompt can leave behind) raises an error here, and Resume Next routes it
        ' to the False branch.
        val = ptval(1) '挿入点
        If Err.Number <> 0 Then
            Err.Clear()
            checkpt = False
        Else

        End If
    End Function

    ''' <summary>
    ''' Computes where an elevation MText should sit beside inInsPt. Y is raised by one text height
    ''' plus gap. X moves right by arrow size plus gap when LorR &gt; 0, or left by that amount plus
    ''' the text's bounding-box width when LorR &lt; 0. Example: DIMTXT 2.5, DIMASZ 2.5, DIMGAP 0.5,
    ''' DIMSCALE 1, text width 6, inInsPt (100,50): the right side gives (103,53); the left side
    ''' gives 100-(2.5+0.5+6), that is (91,53).
    ''' </summary>
    Private Function LeaderInsertPoint(ByVal inMtext As Autodesk.AutoCAD.Interop.Common.AcadMText, _
                                       ByVal inInsPt As Object, _
                                       ByVal LorR As Integer) As Object

        Dim acadApp As Autodesk.AutoCAD.Interop.AcadApplication _
            = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        '3Dライブラリ・ドキュメント
        Dim acad3DApp As Autodesk.AECC.Interop.UiRoadway.AeccRoadwayApplication
        Dim acad3Ddoc As Autodesk.AECC.Interop.UiRoadway.AeccRoadwayDocument
        acad3DApp = acadApp.GetInterfaceObject("AeccXUiRoadway.AeccRoadwayApplication.7.0")
        acad3Ddoc = acad3DApp.ActiveDocument
        'AutoCADライブラリ・ドキュメント
        Dim doc As Autodesk.AutoCAD.Interop.AcadDocument = acadApp.ActiveDocument

        Dim MTlen As Double
        Dim MTHgt As Double
        Dim MTGap As Double
        Dim DimScale As Double
        Dim minpt, maxpt As Object '座標値
        minpt = Nothing
        maxpt = Nothing
        ' The MText must already be in model space for its bounding box to exist; only the box's X
        ' extent is used, as the text width.
        inMtext.GetBoundingBox(minpt, maxpt) 'ノーテイション座標
        DimScale = acad3Ddoc.GetVariable("DIMSCALE")
        ' A DIMSCALE of 0 would zero every size below, so it is treated as 1.
        If DimScale = 0 Then DimScale = 1
        MTHgt = acad3Ddoc.GetVariable("DIMTXT") * DimScale    'リーダーの折れ曲がり高さを文字高さとする
        MTlen = acad3Ddoc.GetVariable("DIMASZ") * DimScale      '矢印長さ
        MTGap = acad3Ddoc.GetVariable("DIMGAP") * DimScale

        Dim ptA(2) As Double
        Dim MTWidth As Double

        MTWidth = maxpt(0) - minpt(0)


        ptA(1) = inInsPt(1) + (MTHgt + MTGap)

        ' With LorR = 0 neither branch runs and ptA(0) stays 0; ptA(2) is 0 in every case.
        If LorR < 0 Then
            ptA(0) = inInsPt(0) - (MTlen + MTGap + MTWidth)
        ElseIf LorR > 0 Then
            ptA(0) = inInsPt(0) + (MTlen + MTGap)
        End If


        ' The result is a new three-element Double array, which DefRwElev passes straight to
        ' AddMText as the insertion point.
        Return ptA

    End Function

    ''' <summary>
    ''' Draws an elevation leader. The user picks a code label and then a point. An MText goes
    ''' beside that point, a leader runs from the label's stored point to the text, and
    ''' AeccJpDimDefine xdata is written onto the MText.
    ''' </summary>
    Private Sub DefRwElev()
        Dim acadApp As Autodesk.AutoCAD.Interop.AcadApplication _
            = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        '3Dライブラリ・ドキュメント
        Dim acad3DApp As Autodesk.AECC.Interop.UiRoadway.AeccRoadwayApplication
        Dim acad3Ddoc As Autodesk.AECC.Interop.UiRoadway.AeccRoadwayDocument
        acad3DApp = acadApp.GetInterfaceObject("AeccXUiRoadway.AeccRoadwayApplication.7.0")
        acad3Ddoc = acad3DApp.ActiveDocument
        'AutoCADライブラリ・ドキュメント
        Dim doc As Autodesk.AutoCAD.Interop.AcadDocument = acadApp.ActiveDocument
        Dim acadEntity As Autodesk.AutoCAD.Interop.Common.AcadEntity
        Dim acadLine As Autodesk.AutoCAD.Interop.Common.AcadLine
        Dim acadText As Autodesk.AutoCAD.Interop.Common.AcadText
        Dim acadUtil As Autodesk.AutoCAD.Interop.AcadUtility  'ユーテイリテイー
        Dim acadModel As Autodesk.AutoCAD.Interop.Common.AcadModelSpace
        acadUtil = doc.Utility
        acadModel = doc.ModelSpace
        Dim acadEditor As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor


        Dim DimAng As Double
        Dim DimLength As Double
        Dim originPt As Object
        Dim centerdimpt As Object  '開始点
        Dim acadMtext As Autodesk.AutoCAD.Interop.Common.AcadMText
        Dim newInsert As Object  '文字列の記入位置
        Dim leaderPt() As Double
        Dim orCode As String
        Dim DimScale As Double
        Dim MTHgt As Double
        Dim rwInType As String
        Dim xdataType As Object = Nothing
        Dim xdataValue As Object = Nothing
        acadEntity = Nothing
        Dim acadPoint As Object = Nothing
        Dim orPtOffset As Double

        Err.Clear()
        On Error Resume Next
        ' Prompts until a text entity carrying AeccJpDimCodes xdata is picked. A non-text pick
        ' simply prompts again, and a text without that xdata shows a message first. Any GetEntity
        ' error, such as a cancelled pick, leaves the sub.
        Do
            acadUtil.GetEntity(acadEntity, acadPoint, "コード文字を選択>")
            If Err.Number <> 0 Then
                Exit Sub
            End If
            If acadEntity.ObjectName = "AcDbText" Then
                acadText = acadEntity
                acadText.GetXData(gAeccJpDimCodes, xdataType, xdataValue)
                If IsNothing(xdataType) Then
                    MsgBox("コード文字が不正です。", MsgBoxStyle.Critical, gProjectName)
                Else
                    Exit Do
                End If
            End If
        Loop

        ' The indices follow the layout drwCodes writes: 1 is the label's base point, 2 is the
        ' subassembly name string, and 3 is the offset.
        originPt = xdataValue(1)
        orCode = xdataValue(2)
        orPtOffset = xdataValue(3)

        On Error Resume Next
        ' originPt is the base point for the rubber band, so the prompt drags from the label's
        ' stored point, not from where the label text sits.
        centerdimpt = acadUtil.GetPoint(originPt, "寸法記入位置>") '引き出し線開始点
        If Err.Number <> 0 Then
            Exit Sub
        End If
        ' A returned value that cannot be indexed as a point ends the sub before anything is
        ' drawn.
        If checkpt(centerdimpt) = False Then
            Exit Sub
        End If

        'ノーテーションの記入位置
        On Error GoTo NoCalc
        ' The text goes to the right when the picked point lies right of the label's point;
        ' otherwise, including equal X, it goes to the left.
        If originPt(0) < centerdimpt(0) Then
            rwInType = "R"
        Else
            rwInType = "L"
        End If
        '*****寸法の重複部の大きさ*****
        MTHgt = acad3Ddoc.GetVariable("DIMTXT")
        DimScale = acad3Ddoc.GetVariable("DIMSCALE")
        If DimScale = 0 Then DimScale = 1
        MTHgt = MTHgt * DimScale

        ' This MText exists only so LeaderInsertPoint can measure its width. The attachment point
        ' is set before measuring so the box matches the final alignment. The MText is then
        ' deleted.
        acadMtext = acadModel.AddMText(centerdimpt, 0, "標高") '仮表示
        acadMtext.Height = MTHgt ' 高さを設定
        If rwInType = "L" Then
            acadMtext.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointBottomRight
            newInsert = LeaderInsertPoint(acadMtext, centerdimpt, -1)
        Else
            acadMtext.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointBottomLeft
            newInsert = LeaderInsertPoint(acadMtext, centerdimpt, 1)
        End If
        acadMtext.Delete()

        ' Recreated at the computed point with the same height and attachment, so its width
        ' matches the one that was measured.
        acadMtext = acadModel.AddMText(newInsert, 0, "標高") '再作成
        acadMtext.Height = MTHgt ' 高さを設定
        If rwInType = "L" Then
            acadMtext.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointBottomRight
        Else
            acadMtext.AttachmentPoint = Autodesk.AutoCAD.Interop.Common.AcAttachmentPoint.acAttachmentPointBottomLeft
        End If
        '*********************************
        '＊＊＊＊リーダーポイントの定義
        ReDim leaderPt(5)
        ' AddLeader takes a flat list of XYZ triples: the label point first, then the text
        ' insertion point with Z forced to 0.
        leaderPt(0) = originPt(0)
        leaderPt(1) = originPt(1)
        leaderPt(2) = originPt(2)
        leaderPt(3) = newInsert(0)
        leaderPt(4) = newInsert(1)
        leaderPt(5) = 0
        'lineを作り角度を取得する（元の点から引き出し線開始点の角度）
        acadLine = acadModel.AddLine(originPt, centerdimpt)
        ' A temporary line supplies the angle and length from the label point to the picked point,
        ' and is deleted straight away.
        DimAng = acadLine.Angle
        DimLength = acadLine.Length
        acadLine.Delete()

        ' Passing the MText as the annotation ties the leader to that text.
        acadEntity = acadModel.AddLeader(leaderPt, acadMtext, Autodesk.AutoCAD.Interop.Common.AcLeaderType.acLineWithArrow)
        '拡張データを定義
        Dim sector(0 To 16) As Short
        ' Each sector entry is the DXF group code for the val entry at the same index, so the two
        ' arrays must stay paired. The layout is the 1001 app name, a 1002 brace group of four
        ' strings (code, label text, two empty), a group of four reals (offset, 0, angle, length),
        ' and a group of two points (label point, picked point).
        Dim val(0 To 16)
        sector(0) = 1001
        val(0) = gAeccJpDimDefine
        sector(1) = 1002
        val(1) = "{"
        sector(2) = 1000
        val(2) = orCode
        sector(3) = 1000
        ' acadText is still the label accepted by the selection loop.
        val(3) = acadText.TextString
        sector(4) = 1000
        val(4) = ""
        sector(5) = 1000
        val(5) = ""
        sector(6) = 1002
        val(6) = "}"
        '定義
        sector(7) = 1002
        val(7) = "{"
        sector(8) = 1040
        val(8) = orPtOffset  '値を書き込む
        sector(9) = 1040
        val(9) = 0#
        sector(10) = 1040
        val(10) = DimAng
        sector(11) = 1040
        val(11) = DimLength
        sector(12) = 1002
        val(12) = "}"
        '座標値
        sector(13) = 1002
        val(13) = "{"
        sector(14) = 1010
        val(14) = originPt '値を書き込む
        sector(15) = 1010
        val(15) = centerdimpt
        sector(16) = 1002
        val(16) = "}"
        ' The xdata goes on the MText, not on the leader.
        acadMtext.SetXData(sector, val)
        acadApp.Update()

' Any error after the point prompt jumps here and ends the sub without an update; entities already
' added stay in the drawing.
NoCalc:
    End Sub
    ''' <summary>
    ''' Dimensions between two code labels. The user picks the inner label, then the outer label,
    ''' then the dimension-line position. The dimension is horizontal when spopt1 is checked,
    ''' otherwise aligned. Its text is overridden with both labels' strings, and AeccJpDimDefine
    ''' xdata is stored on it.
    ''' </summary>
    Private Sub LayoutSecDim()
        Dim acadApp As Autodesk.AutoCAD.Interop.AcadApplication _
           = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        '3Dライブラリ・ドキュメント
        Dim acad3DApp As Autodesk.AECC.Interop.UiRoadway.AeccRoadwayApplication
        Dim acad3Ddoc As Autodesk.AECC.Interop.UiRoadway.AeccRoadwayDocument

        acad3DApp = acadApp.GetInterfaceObject("AeccXUiRoadway.AeccRoadwayApplication.7.0")
        acad3Ddoc = acad3DApp.ActiveDocument
        'AutoCADライブラリ・ドキュメント
        Dim doc As Autodesk.AutoCAD.Interop.AcadDocument = acadApp.ActiveDocument
        Dim acadEntity As Autodesk.AutoCAD.Interop.Common.AcadEntity
        Dim acadLine As Autodesk.AutoCAD.Interop.Common.AcadLine
        Dim acadText, acadText1 As Autodesk.AutoCAD.Interop.Common.AcadText
        Dim acadDim As Autodesk.AutoCAD.Interop.Common.AcadDimension

        Dim acadUtil As Autodesk.AutoCAD.Interop.AcadUtility  'ユーテイリテイー
        Dim acadModel As Autodesk.AutoCAD.Interop.Common.AcadModelSpace
        acadUtil = doc.Utility
        acadModel = doc.ModelSpace
        Dim acadEditor As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor


        Dim DimAng As Double
        Dim dimLineAng As Double
        Dim orSlope As String
        Dim orCode As String
        Dim orOffset As Double
        Dim originPt As Object
        Dim centerdimpt As Object  '開始点
        Dim dimpt As Object
        Dim DimLength As Double
        Dim orPtOffset As Double
        Dim DimScale As Double
        Dim MTHgt As Double
        Dim pbDimflg As Boolean  '平行寸法
        Dim xdataType As Object = Nothing
        Dim xdataValue As Object = Nothing
        acadEntity = Nothing
        Dim acadPoint As Object = Nothing

        Err.Clear()
        On Error Resume Next
        Do
            acadUtil.GetEntity(acadEntity, acadPoint, "内側のコード文字を選択>")
            If Err.Number <> 0 Then
                Exit Sub
            End If
            If acadEntity.ObjectName = "AcDbText" Then
                acadText = acadEntity
                acadText.GetXData(gAeccJpDimCodes, xdataType, xdataValue)
                If IsNothing(xdataType) Then
                    MsgBox("コード文字が不正です。", MsgBoxStyle.Critical, gProjectName)
                Else
                    Exit Do
                End If
            End If
        Loop
        originPt = xdataValue(1)
        orCode = xdataValue(2)
        orPtOffset = xdataValue(3)

        ' Same selection rule as the first loop; Resume Next is still active here, so a cancelled
        ' pick exits through the Err test.
        Do
            acadUtil.GetEntity(acadEntity, acadPoint, "外側のコード文字を選択>")
            If Err.Number <> 0 Then
                Exit Sub
            End If
            If acadEntity.ObjectName = "AcDbText" Then
                acadText1 = acadEntity
                acadText1.GetXData(gAeccJpDimCodes, xdataType, xdataValue)
                If IsNothing(xdataType) Then
                    MsgBox("コード文字が不正です。", MsgBoxStyle.Critical, gProjectName)
                Else
                    Exit Do
                End If
            End If
        Loop
        ' From here until the next On Error line, failures raise normally instead of being
        ' skipped.
        On Error GoTo 0

        ' The outer label's xdata replaces the inner's: its point becomes the dimension's second
        ' point, and its name and offset are kept as orSlope and orOffset.
        centerdimpt = xdataValue(1)
        orSlope = xdataValue(2)
        orOffset = xdataValue(3)
        'lineを作り角度を取得する
        acadLine = acadModel.AddLine(originPt, centerdimpt)
        DimAng = acadLine.Angle
        acadLine.Delete()
        ' The override joins the two labels' strings with a semicolon; labels "A" and "B" give
        ' "A;B".
        Dim orcode1 As String = acadText.TextString & ";" & acadText1.TextString

        ' btdimset sends both spopt1 and spopt2 here, so spopt1 alone decides horizontal versus
        ' aligned.
        pbDimflg = spopt1.Checked
        On Error Resume Next
        dimpt = acadUtil.GetPoint(centerdimpt, "寸法記入位置>") '引き出し線開始点
        If Err.Number <> 0 Then
            Exit Sub
        End If
        If checkpt(dimpt) = False Then
            Exit Sub
        End If

        'ノーテーションの記入位置
        On Error GoTo NoMtext

        '＊＊＊＊寸法取りの実行
        acadLine = acadModel.AddLine(originPt, dimpt)
        ' Angle and length are measured from the inner label's point to the chosen dimension
        ' position.
        dimLineAng = acadLine.Angle
        DimLength = acadLine.Length
        acadLine.Delete()
        '*****寸法の重複部の大きさ*****
        MTHgt = acad3Ddoc.GetVariable("DIMTXT")
        DimScale = acad3Ddoc.GetVariable("DIMSCALE")
        If DimScale = 0 Then DimScale = 1
        '*********************************
        If pbDimflg = True Then
            ' Both helpers pass dimpt as the point the dimension line goes through.
            acadDim = drwDimHor(originPt, centerdimpt, dimpt)
        Else
            acadDim = drwDimAln(originPt, centerdimpt, dimpt)
        End If

        '＊＊＊＊拡張データの登録
        '拡張データを定義
        Dim sector(0 To 16) As Short
        Dim val(0 To 16)
        sector(0) = 1001
        val(0) = gAeccJpDimDefine
        sector(1) = 1002
        val(1) = "{"
        sector(2) = 1000
        val(2) = orCode
        sector(3) = 1000
        val(3) = acadText.TextString
        sector(4) = 1000
        val(4) = orSlope
        sector(5) = 1000
        val(5) = acadText1.TextString
        sector(6) = 1002
        val(6) = "}"
        '定義
        sector(7) = 1002
        val(7) = "{"
        sector(8) = 1040
        val(8) = orPtOffset  '値を書き込む
        sector(9) = 1040
        val(9) = orOffset
        sector(10) = 1040
        ' Stores the difference between the label-to-label direction and the label-to-position
        ' direction. Example: labels level (0) with the position straight above (π/2) gives −π/2.
        val(10) = DimAng - dimLineAng
        sector(11) = 1040
        val(11) = DimLength
        sector(12) = 1002
        val(12) = "}"
        '座標値
        sector(13) = 1002
        val(13) = "{"
        sector(14) = 1010
        val(14) = originPt '値を書き込む
        sector(15) = 1010
        val(15) = centerdimpt
        sector(16) = 1002
        val(16) = "}"
        With acadDim
            ' The override replaces the measured distance with the two label strings.
            .TextOverride = orcode1
            .SetXData(sector, val)
        End With

        ' Redraws the dimension so the override and xdata take effect on screen.
        acadDim.Update()
        '＊＊＊＊
NoMtext:
    End Sub

    ''' <summary>
    ''' Adds a horizontal (rotated, angle 0) dimension from originPt to centerdimpt, its dimension
    ''' line through dimpt.
    ''' </summary>
    Private Function drwDimHor(ByVal originPt As Object, ByVal centerdimpt As Object, ByVal dimpt As Object) As Autodesk.AutoCAD.Interop.Common.AcadDimension
        Dim acadApp As Autodesk.AutoCAD.Interop.AcadApplication _
           = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        Dim doc As Autodesk.AutoCAD.Interop.AcadDocument = acadApp.ActiveDocument
        ' Rotation 0 measures only the X distance: points (0,0) and (10,5) give 10.
        drwDimHor = doc.ModelSpace.AddDimRotated(originPt, centerdimpt, dimpt, 0.0#)
    End Function

    ''' <summary>
    ''' Adds an aligned dimension from originPt to centerdimpt, its dimension line through dimpt.
    ''' </summary>
    Private Function drwDimAln(ByVal originPt As Object, ByVal centerdimpt As Object, ByVal dimpt As Object) As Autodesk.AutoCAD.Interop.Common.AcadDimension
        Dim acadApp As Autodesk.AutoCAD.Interop.AcadApplication _
           = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        Dim doc As Autodesk.AutoCAD.Interop.AcadDocument = acadApp.ActiveDocument
        ' Measures the true distance between the points: (0,0) and (10,5) give about 11.18.
        drwDimAln = doc.ModelSpace.AddDimAligned(originPt, centerdimpt, dimpt)
    End Function

    'メソッドテスト法面勾配を記入
    Private Sub DefSlopeGrade()
        ' Places a caption between an inner and an outer code label. The caption sits at the
        ' midpoint of the line joining the labels' points, lifted off that line by half a text
        ' height, and is rotated to the line. It is tagged with AeccJpDimDefine xdata.
        Dim acadApp As Autodesk.AutoCAD.Interop.AcadApplication _
          = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        '3Dライブラリ・ドキュメント
        Dim acad3DApp As Autodesk.AECC.Interop.UiRoadway.AeccRoadwayApplication
        Dim acad3Ddoc As Autodesk.AECC.Interop.UiRoadway.AeccRoadwayDocument

        acad3DApp = acadApp.GetInterfaceObject("AeccXUiRoadway.AeccRoadwayApplication.7.0")
        acad3Ddoc = acad3DApp.ActiveDocument
        'AutoCADライブラリ・ドキュメント
        Dim doc As Autodesk.AutoCAD.Interop.AcadDocument = acadApp.ActiveDocument
        Dim acadEntity As Autodesk.AutoCAD.Interop.Common.AcadEntity
        Dim acadLine As Autodesk.AutoCAD.Interop.Common.AcadLine
        Dim acadText, acadText1, acadText2 As Autodesk.AutoCAD.Interop.Common.AcadText

        Dim acadUtil As Autodesk.AutoCAD.Interop.AcadUtility  'ユーテイリテイー
        Dim acadModel As Autodesk.AutoCAD.Interop.Common.AcadModelSpace
        acadUtil = doc.Utility
        acadModel = doc.ModelSpace
        Dim acadEditor As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor


        Dim DimAng As Double
        Dim orSlope As String
        Dim orCode As String
        Dim orOffset As Double
        Dim originPt As Object
        Dim centerdimpt As Object  '開始点
        Dim leaderpt As Object
        Dim slopestr As String
        Dim orPtOffset As Double
        Dim DimScale As Double
        Dim MTHgt As Double
        Dim ptA() As Double
        Dim hAng As Double
        Dim LineAngle As Double

        Dim xdataType As Object = Nothing
        Dim xdataValue As Object = Nothing
        acadEntity = Nothing
        Dim acadPoint As Object = Nothing


        Err.Clear()
        On Error Resume Next
        Do
            acadUtil.GetEntity(acadEntity, acadPoint, "内側のコード文字を選択>")
            If Err.Number <> 0 Then
                Exit Sub
            End If
            If acadEntity.ObjectName = "AcDbText" Then
                acadText = acadEntity
                acadText.GetXData(gAeccJpDimCodes, xdataType, xdataValue)
                If IsNothing(xdataType) Then
                    MsgBox("コード文字が不正です。", MsgBoxStyle.Critical, gProjectName)
                Else
                    Exit Do
                End If
            End If
        Loop

        originPt = xdataValue(1)
        orCode = xdataValue(2)
        orPtOffset = xdataValue(3)
        Do
            acadUtil.GetEntity(acadEntity, acadPoint, "外側のコード文字を選択>")
            If Err.Number <> 0 Then
                Exit Sub
            End If
            If acadEntity.ObjectName = "AcDbText" Then
                acadText1 = acadEntity
                acadText1.GetXData(gAeccJpDimCodes, xdataType, xdataValue)
                If IsNothing(xdataType) Then
                    MsgBox("コード文字が不正です。", MsgBoxStyle.Critical, gProjectName)
                Else
                    Exit Do
                End If
            End If
        Loop

        centerdimpt = xdataValue(1)
        orSlope = xdataValue(2)
        orOffset = xdataValue(3)
        ' DimAng stays 0 and is stored as the fourth real in the xdata.
        DimAng = 0

        'lineを作り角度を取得する
        acadLine = acadModel.AddLine(originPt, centerdimpt)
        hAng = acadLine.Angle
        acadLine.Delete()
        slopestr = acadText.TextString & ";" & acadText1.TextString


        ReDim ptA(2)
        '寸法の交点を求める（文字位置を決める)
        Dim X1 As Double : X1 = originPt(0) - centerdimpt(0)
        Dim Y1 As Double : Y1 = originPt(1) - centerdimpt(1)

        If X1 < 0 Then
            ptA(0) = originPt(0) + Math.Abs(X1) / 2
        Else
            ptA(0) = originPt(0) - Math.Abs(X1) / 2
        End If
        If Y1 < 0 Then
            ptA(1) = originPt(1) + Math.Abs(Y1) / 2
        Else
            ptA(1) = originPt(1) - Math.Abs(Y1) / 2
        End If
        'lineを作り角度を取得する（回転角度用）
        acadLine = acadModel.AddLine(originPt, centerdimpt)
        LineAngle = acadLine.Angle
        acadLine.Delete()
        ' Angles from π/2 up to 1.5π are turned by π, so the caption faces the other way along the
        ' same line. Example: a line pointing left (π) becomes 2π, the same direction as
        ' horizontal. Other ranges are kept as they are.
        If LineAngle >= 0.0# And LineAngle < PI / 2 Then
            'そのまま
            LineAngle = LineAngle
        ElseIf LineAngle >= PI / 2 And LineAngle < PI * 1.5 Then  '1.5ΠはΠ+1/2Π
            'ラインより、Ｙ軸方向に１８０度回転
            LineAngle = LineAngle + PI
        ElseIf LineAngle >= PI * 1.5 And LineAngle < PI * 2 Then  '2ΠはΠ+Π
            LineAngle = LineAngle
        End If

        MTHgt = acad3Ddoc.GetVariable("DIMTXT")
        DimScale = acad3Ddoc.GetVariable("DIMSCALE")
        If DimScale = 0 Then DimScale = 1

        ' Moves perpendicular to the line (angle + π/2) by half the scaled text height. With
        ' DIMTXT 2.5 and scale 1, that is 1.25 units.
        leaderpt = acadUtil.PolarPoint(ptA, LineAngle + PI / 2, MTHgt * DimScale * 0.5)
        '法面勾配のテキスト
        Dim codestr As String = ""
        ' When neither option is checked, codestr stays empty and an empty text is placed.
        If spopt4.Checked = True Then
            codestr = "道路勾配"
        ElseIf spopt5.Checked = True Then
            codestr = "法面勾配"
        End If
        acadText2 = acadModel.AddText(codestr, leaderpt, MTHgt * DimScale)
        With acadText2
            ' Bottom-centre alignment with TextAlignmentPoint set to leaderpt puts leaderpt at the
            ' middle of the text's baseline.
            .Alignment = Autodesk.AutoCAD.Interop.Common.AcAlignment.acAlignmentBottomCenter
            .TextAlignmentPoint = leaderpt
            ' The rotation pivots on leaderpt, so the text keeps its offset along the line's normal.
            .Rotate(leaderpt, LineAngle)
            .Update()
        End With


        'リーダーポイントの定義
        '拡張データを定義
        Dim sector(0 To 16) As Short
        Dim val(0 To 16)
        sector(0) = 1001
        val(0) = gAeccJpDimDefine
        sector(1) = 1002
        val(1) = "{"
        sector(2) = 1000
        val(2) = orCode
        sector(3) = 1000
        val(3) = acadText.TextString
        sector(4) = 1000
        val(4) = orSlope
        sector(5) = 1000
        val(5) = acadText1.TextString
        sector(6) = 1002
        val(6) = "}"
        '定義
        sector(7) = 1002
        val(7) = "{"
        sector(8) = 1040
        val(8) = orPtOffset  '値を書き込む
        sector(9) = 1040
        val(9) = orOffset
        sector(10) = 1040
        ' Unlike LayoutSecDim, the real group here holds the label-to-label angle and a zero, not
        ' an angle difference and a length.
        val(10) = hAng
        sector(11) = 1040
        val(11) = DimAng
        sector(12) = 1002
        val(12) = "}"
        '座標値
        sector(13) = 1002
        val(13) = "{"
        sector(14) = 1010
        val(14) = originPt '値を書き込む
        sector(15) = 1010
        val(15) = centerdimpt
        sector(16) = 1002
        val(16) = "}"

        With acadText2
            ' The xdata goes on the caption text itself.
            .SetXData(sector, val)
        End With


    End Sub


    'サブアセンブリーコードの表示
    Private Sub drwSubAssemblyCodes()
        ' Labels a picked subassembly at a picked insertion point. For each link carrying a Top
        ' code, it draws labels at the link's first two points. It then draws labels at every
        ' subassembly point with one of the listed codes. Offset becomes X and elevation becomes Y
        ' from the insertion point.
        Dim acadApp As Autodesk.AutoCAD.Interop.AcadApplication _
            = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        '3Dライブラリ・ドキュメント
        Dim acad3DApp As Autodesk.AECC.Interop.UiRoadway.AeccRoadwayApplication
        Dim acad3Ddoc As Autodesk.AECC.Interop.UiRoadway.AeccRoadwayDocument

        acad3DApp = acadApp.GetInterfaceObject("AeccXUiRoadway.AeccRoadwayApplication.7.0")
        acad3Ddoc = acad3DApp.ActiveDocument
        'AutoCADライブラリ・ドキュメント
        Dim doc As Autodesk.AutoCAD.Interop.AcadDocument = acadApp.ActiveDocument
        Dim acadUtil As Autodesk.AutoCAD.Interop.AcadUtility  'ユーテイリテイー
        Dim acadModel As Autodesk.AutoCAD.Interop.Common.AcadModelSpace
        acadUtil = doc.Utility
        acadModel = doc.ModelSpace

        Dim Osmode As Integer '現在のオブジェクトスナップ設定
        Dim acadEditor As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        Dim acadEntity As Autodesk.AutoCAD.Interop.Common.AcadEntity = Nothing
        Dim insertPt As Object
        Dim sbAsb As Autodesk.AECC.Interop.Roadway.AeccSubassembly
        Dim baseRWLink As Autodesk.AECC.Interop.Roadway.AeccRoadwayLink
        Dim acadPoint As Object = Nothing
        Dim startRwcodes, linkRwcodes, endRwcodes As Autodesk.AECC.Interop.Roadway.AeccRoadwayCodes
        Dim rwOffset, rwStartOffset As Double '現在のポイントのオフセット
        Dim rwEndOffset As Double
        Dim rwEcol As Autodesk.AECC.Interop.Roadway.AeccRoadwayPoint
        Dim rwCode As Autodesk.AECC.Interop.Roadway.AeccRoadwayCodes
        Dim breakFlg As Boolean
        Dim rwCodeStr As String

        Dim StartPt(2), EndPt(2) As Double
        Dim ptAy() As Double
        Dim prevRWPtCode As Autodesk.AECC.Interop.Roadway.AeccRoadwayCodes

        Err.Clear()
        ' The current OSMODE is saved before being changed for the picks; NoCommand puts it back.
        Osmode = acad3Ddoc.GetVariable("OSMODE")
        acad3Ddoc.SetVariable("OSMODE", 64)  '基準点スナップ
        ' A failed entity pick goes straight to NoCommand, so OSMODE is still restored.
        On Error GoTo NoCommand
        acad3Ddoc.Utility.GetEntity(acadEntity, acadPoint, "サブアセンブリを選択>")
        On Error Resume Next
        ' No base point is given, so the prompt has no rubber band.
        insertPt = acad3Ddoc.Utility.GetPoint(, "挿入位置>") '基準点
        If Err.Number <> 0 Then
            GoTo NoCommand
        End If
        If checkpt(insertPt) = False Then
            GoTo NoCommand
        End If

        ' Picks that are not a subassembly draw nothing and fall through to the OSMODE restore.
        If acadEntity.ObjectName = "AeccDbSubassembly" Then  'サブアセンブリ
            sbAsb = acadEntity
            prevRWPtCode = Nothing
            Dim cdName
            'まずはトップのコードを基準に挿入する
            For Each baseRWLink In sbAsb.Links
                breakFlg = False
                For Each cdName In baseRWLink.RoadwayCodes
                    If cdName = "Top" Or cdName = "トップ" Then
                        breakFlg = True
                        Exit For
                    End If
                Next
                If breakFlg = True Then
                    linkRwcodes = baseRWLink.RoadwayCodes
                    ' Points 0 and 1 are taken as the link's two ends. rwEndOffset holds point
                    ' 1's offset.
                    startRwcodes = baseRWLink.Points.Item(0).RoadwayCodes
                    rwStartOffset = baseRWLink.Points.Item(0).Offset
                    ' Offset maps to X and elevation to Y, both measured from the insertion point;
                    ' Z is 0.
                    StartPt(0) = rwStartOffset + insertPt(0)
                    StartPt(1) = (baseRWLink.Points.Item(0).Elevation) + insertPt(1)
                    StartPt(2) = 0

                    endRwcodes = baseRWLink.Points.Item(1).RoadwayCodes
                    rwEndOffset = baseRWLink.Points.Item(1).Offset
                    EndPt(0) = rwEndOffset + insertPt(0)
                    EndPt(1) = (baseRWLink.Points.Item(1).Elevation) + insertPt(1)
                    EndPt(2) = 0
                    ' The first Top link draws both ends. A later link whose start codes equal the
                    ' previous end codes draws only its end. Example: links P→Q and Q→R, where Q's
                    ' codes match, give one label stack each at P, Q and R.
                    If prevRWPtCode Is Nothing Then
                        drwCodes(acad3Ddoc, acadModel, StartPt, startRwcodes, rwStartOffset, ACAD_COLOR.acByBlock, sbAsb.Name)
                        drwCodes(acad3Ddoc, acadModel, EndPt, endRwcodes, rwEndOffset, ACAD_COLOR.acByBlock, sbAsb.Name)
                    Else
                        If CompareRwCode(prevRWPtCode, startRwcodes) = False Then
                            drwCodes(acad3Ddoc, acadModel, StartPt, startRwcodes, rwStartOffset, ACAD_COLOR.acByBlock, sbAsb.Name)
                            drwCodes(acad3Ddoc, acadModel, EndPt, endRwcodes, rwEndOffset, ACAD_COLOR.acByBlock, sbAsb.Name)
                        Else
                            drwCodes(acad3Ddoc, acadModel, EndPt, endRwcodes, rwEndOffset, ACAD_COLOR.acByBlock, sbAsb.Name)
                        End If
                    End If
                    ' Only Top links update prevRWPtCode, so a non-Top link between two Top links
                    ' does not reset the comparison.
                    prevRWPtCode = endRwcodes
                End If
            Next

            For Each rwEcol In sbAsb.Points
                ' ReDim gives each point its own array, since drwCodes stores the passed array in
                ' xdata.
                ReDim ptAy(2)
                rwCode = rwEcol.RoadwayCodes
                rwOffset = rwEcol.Offset
                ptAy(0) = rwOffset + insertPt(0)
                ptAy(1) = (rwEcol.Elevation) + insertPt(1)
                ptAy(2) = 0
                'ポイントが有効な最後の値
                For Each rwCodeStr In rwCode   ''ポイントが持つコードをチェック
                    ' IndexOf(...) = 0 is a prefix test, so any code starting with "Lane" or its
                    ' Japanese equivalent matches, as well as the exact names listed.
                    If rwCodeStr = "BaseAxisOffset" Or rwCodeStr = "SH_In" Or _
                       rwCodeStr.IndexOf("Lane") = 0 Or _
                       rwCodeStr = "回転軸位置" Or rwCodeStr = "内側路肩" Or _
                       rwCodeStr.IndexOf("車線") = 0 Then
                        drwCodes(acad3Ddoc, acadModel, ptAy, rwCode, rwOffset, ACAD_COLOR.acByBlock, sbAsb.Name)
                        ' The point's whole stack is drawn once, however many of its codes match.
                        Exit For
                    End If
                Next

            Next
        End If


        ' Update runs only on the success path; the early exits skip it.
        acadApp.Update()
NoCommand:

        ' Reached both after drawing and from every GoTo NoCommand, so the user's snap setting is
        ' always put back once the first prompt has run.
        acad3Ddoc.SetVariable("OSMODE", Osmode)
    End Sub

    ''' <summary>
    ''' Draws one text per code in rwCodes, stacked upward from insPt 1.5 text heights apart. Each
    ''' text is bottom-centre aligned and tagged with AeccJpDimCodes xdata: the base point, the
    ''' subassembly name and inOffset. Every label in a stack therefore carries the base point, not
    ''' its own position. Example: DIMTXT 2.5 and DIMSCALE 2 give height 5 and labels at Y, Y+7.5
    ''' and Y+15.
    ''' </summary>
    Private Sub drwCodes(ByVal c3dDoc As Autodesk.AECC.Interop.UiRoadway.AeccRoadwayDocument, _
                         ByVal acModel As Autodesk.AutoCAD.Interop.Common.AcadModelSpace, _
                         ByVal insPt As Object, _
                         ByVal rwCodes As Autodesk.AECC.Interop.Roadway.AeccRoadwayCodes, _
                         ByVal inOffset As Double, _
                         ByVal txtColor As ACAD_COLOR, ByVal SubAssemblyName As String)

        Dim ptAy(2) As Double
        Dim acadText As Autodesk.AutoCAD.Interop.Common.AcadText
        Dim rwCodeTemp As Object
        Dim rwCodeStr As String
        Dim col As Object
        Dim tmpStr As String
        Dim DimScale As Double
        Dim MTHgt As Double
        Dim sector(0 To 3) As Short
        Dim vals(0 To 3)



        ' The point is copied so that raising ptAy for each label leaves insPt, which goes into
        ' the xdata, at the base point.
        ptAy(0) = insPt(0)
        ptAy(1) = insPt(1)
        ptAy(2) = insPt(2)
        col = ptAy


        MTHgt = c3dDoc.GetVariable("DIMTXT")
        DimScale = c3dDoc.GetVariable("DIMSCALE")
        If DimScale = 0 Then DimScale = 1

        '拡張データを定義
        sector(0) = 1001  '文字列
        vals(0) = gAeccJpDimCodes
        sector(1) = 1010 '座標
        vals(1) = insPt
        sector(2) = 1000 'アセンブリー
        vals(2) = SubAssemblyName
        sector(3) = 1040 '実数

        tmpStr = ""

        For Each rwCodeTemp In rwCodes
            rwCodeStr = rwCodeTemp
            acadText = acModel.AddText(rwCodeStr, ptAy, MTHgt * DimScale)
            With acadText
                .Alignment = Autodesk.AutoCAD.Interop.Common.AcAlignment.acAlignmentBottomCenter
                .TextAlignmentPoint = ptAy
                .color = txtColor
                vals(3) = inOffset
                .SetXData(sector, vals)
                .Update()
            End With
            ' An empty rwCodes draws nothing; each label moves the next one up by 1.5 scaled text
            ' heights.
            ptAy(1) = ptAy(1) + MTHgt * DimScale * 1.5
        Next

    End Sub
    'コードの比較
    Private Function CompareRwCode(ByVal Codes1 As Autodesk.AECC.Interop.Roadway.AeccRoadwayCodes, ByVal Codes2 As Autodesk.AECC.Interop.Roadway.AeccRoadwayCodes) As Boolean
        ' Equal only when both collections have the same count and the same string at each index,
        ' so order matters; two empty collections compare equal.
        If Codes1.Count <> Codes2.Count Then
            CompareRwCode = False
        Else
            For i As Integer = 0 To Codes1.Count - 1
                If Codes1.Item(i) <> Codes2.Item(i) Then
                    CompareRwCode = False
                    Exit Function
                End If
            Next
            CompareRwCode = True
        End If
    End Function

    Private Sub btclose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btclose.Click
        ' The form is hidden, not closed, so the buttons can show it again with its option
        ' settings kept.
        Me.TopMost = False
        Me.Hide()

    End Sub

    Private Sub btdimset_Click(ByVal sender As System.Object, ByVal e As _
               System.EventArgs) Handles btdimset.Click
        ' The form is hidden while the user picks in the drawing and shown again afterwards.
        ' spopt1 and spopt2 lead to dimensions, spopt3 to elevation leaders, and anything else to
        ' slope captions, whose text is chosen by spopt4 or spopt5.
        Me.Hide()
        If spopt1.Checked = True Or spopt2.Checked = True Then
            Call LayoutSecDim()
        ElseIf spopt3.Checked = True Then
            Call DefRwElev()
        Else
            Call DefSlopeGrade()
        End If
        Me.Show()

    End Sub

    Private Sub btshowcode_Click(ByVal sender As Object, ByVal e As _
              System.EventArgs) Handles btshowcode.Click
        Me.Hide()
        ' Code labels drawn here are what the layout routines later require the user to pick.
        Call drwSubAssemblyCodes()
        Me.Show()

    End Sub

End Class
