' Writes a marker into the extended data of section views the user picks in the drawing, tying
' each view to a corridor chosen by name in ComboBox1. A button handler hides the form and then
' calls SecViewOverwite_Set or SecViewOverwite_Clear. Each of these looks up the corridor handle
' through getCorridorHandle, fills a reusable selection set via initSSb with on-screen picks
' limited to section views, and writes the same three XData items onto each picked entity. The two
' paths differ only in the final flag: 1 to set and 0 to clear.
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AECC.Interop
Imports Autodesk.AECC.Interop.Roadway
Imports Autodesk.AECC.Interop.UiRoadway


Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Class frmStyleOverwirte
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Registered application name that opens each XData record written here (group code 1001).
    ''' Both write paths use the same name, so a clear lands on the record that a set wrote.
    ''' </summary>
    Public Const gAeccJpSectionView As String = "AeccJpSectionView"

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Walks the corridors of the active roadway document in order and returns the handle of the
    ''' first one whose name equals cname. Returns an empty string when no name matches.
    ''' </summary>
    Public Function getCorridorHandle(ByVal cname As String) As String

        Dim oAcadApp As Autodesk.AutoCAD.Interop.AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        Dim mAeccApp As AeccRoadwayApplication = oAcadApp.GetInterfaceObject("AeccXUiRoadway.AeccRoadwayApplication.7.0")
        Dim c3dDoc As Autodesk.AECC.Interop.UiRoadway.AeccRoadwayDocument = mAeccApp.ActiveDocument
        Dim Corridors As AeccCorridors = c3dDoc.Corridors

        Dim icount As Long
        icount = Corridors.Count
        For Each objC As AeccCorridor In Corridors
            If objC.Name = cname Then
                Return objC.Handle
            End If
        Next
        Return ("")
    End Function

    ''' <summary>
    ''' Reuses the named selection set if the document already has one, otherwise creates it. The
    ''' set is emptied in either case, so picks from an earlier run are not carried into the next
    ''' write.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Sub initSSb(ByVal c3dDoc As Autodesk.AECC.Interop.UiRoadway.AeccRoadwayDocument, _
                   ByVal ssName As String, ByRef outSS As Autodesk.AutoCAD.Interop.AcadSelectionSet)
        Dim ss As Autodesk.AutoCAD.Interop.AcadSelectionSets = c3dDoc.SelectionSets()
        Dim selset As Autodesk.AutoCAD.Interop.AcadSelectionSet

        ' ssName という名前の選択セットがすでに存在するかチェックする
        On Error Resume Next
        ' Item raises an error for an unknown name. With Resume Next active the error is only
        ' recorded, and Err.Number then sends control to the Add path.
        selset = ss.Item(ssName)
        If Err.Number <> 0 Then
            ' 該当する選択セットが存在しないため、新規作成する
            selset = ss.Add(ssName)
        End If
        selset.Clear()
        On Error GoTo 0

        ' 戻り値の設定
        outSS = selset
    End Sub

    Public Sub SecViewOverwite_Set()

        ' Without a corridor name there is no handle to store, so nothing is selected or written.
        If ComboBox1.Text = "" Then
            Exit Sub
        End If

        Dim oAcadApp As Autodesk.AutoCAD.Interop.AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        Dim mAeccApp As AeccRoadwayApplication
        mAeccApp = oAcadApp.GetInterfaceObject("AeccXUiRoadway.AeccRoadwayApplication.7.0")
        Dim c3dDoc As Autodesk.AECC.Interop.UiRoadway.AeccRoadwayDocument
        Dim acaEd As Editor = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor()

        c3dDoc = mAeccApp.ActiveDocument
        Dim cHandle As String = ""

        cHandle = getCorridorHandle(ComboBox1.Text)

        Dim SelectSetFilterType(0) As Short
        Dim SelectSetFilterData(0) As Object
        Dim ent As Autodesk.AutoCAD.Interop.Common.AcadEntity
        Err.Clear()
        On Error Resume Next
        ' Group code 0 filters on entity type, so only section view objects can enter the
        ' selection set.
        SelectSetFilterType(0) = 0
        SelectSetFilterData(0) = "AECC_GRAPH_SECTION_VIEW"
        Dim outSS As Autodesk.AutoCAD.Interop.AcadSelectionSet = Nothing
        Me.initSSb(c3dDoc, "SecView", outSS)
        outSS.SelectOnScreen(SelectSetFilterType, SelectSetFilterData)

        Dim TypeArray(2) As Short

        Dim DataArray(2) As Object

        ' The record holds group 1001 with the application name, group 1005 with the corridor
        ' handle as a database handle, and group 1070 with a 16-bit integer flag, here 1 to mark
        ' the view.
        TypeArray(0) = 1001
        DataArray(0) = gAeccJpSectionView
        TypeArray(1) = 1005
        DataArray(1) = cHandle
        TypeArray(2) = 1070
        DataArray(2) = 1

        ' Setting XData for an application name replaces that application's earlier values on the
        ' entity. A view that cannot take it is left as it was, and the user is told.
        Err.Clear()
        ' Resume Next is still active, so a failing entity does not stop the loop. The remaining
        ' entities are still written, and one message is shown afterwards if any write failed.
        For Each ent In outSS
            ent.SetXData(TypeArray, DataArray)
        Next
        If Err.Number <> 0 Then MsgBox("拡張データの書き込みに失敗しました。", MsgBoxStyle.Critical, Me.Text)

    End Sub

    Public Sub SecViewOverwite_Clear()

        If ComboBox1.Text = "" Then
            Exit Sub
        End If

        Err.Clear()
        Dim oAcadApp As Autodesk.AutoCAD.Interop.AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        Dim mAeccApp As AeccRoadwayApplication
        mAeccApp = oAcadApp.GetInterfaceObject("AeccXUiRoadway.AeccRoadwayApplication.7.0")
        Dim c3dDoc As Autodesk.AECC.Interop.UiRoadway.AeccRoadwayDocument
        Dim acaEd As Editor = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor()

        c3dDoc = mAeccApp.ActiveDocument

        Dim cHandle As String = ""

        cHandle = getCorridorHandle(ComboBox1.Text)

        Dim SelectSetFilterType(0) As Short
        Dim SelectSetFilterData(0) As Object
        Dim ent As Autodesk.AutoCAD.Interop.Common.AcadEntity
        SelectSetFilterType(0) = 0
        SelectSetFilterData(0) = "AECC_GRAPH_SECTION_VIEW"
        On Error Resume Next
        Dim outSS As Autodesk.AutoCAD.Interop.AcadSelectionSet = Nothing
        Me.initSSb(c3dDoc, "SecView", outSS)
        outSS.SelectOnScreen(SelectSetFilterType, SelectSetFilterData)

        Dim TypeArray(2) As Short

        Dim DataArray(2) As Object

        ' This is the same record as the set path, but with flag 0. The view therefore keeps an
        ' entry under this application name, now holding the flag 0 and the selected corridor's
        ' handle.
        TypeArray(0) = 1001
        DataArray(0) = gAeccJpSectionView
        TypeArray(1) = 1005
        DataArray(1) = cHandle
        TypeArray(2) = 1070
        DataArray(2) = 0

        Err.Clear()
        For Each ent In outSS
            ent.SetXData(TypeArray, DataArray)
        Next
        If Err.Number <> 0 Then MsgBox("拡張データの書き込みに失敗しました。", MsgBoxStyle.Critical, Me.Text)

    End Sub

    ''' <summary>
    ''' Hides the form without writing anything.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        TopMost = False
        Me.Hide()
    End Sub

    Private Sub Rewrite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rewrite.Click
        ' The form is dropped from topmost and hidden before the on-screen selection starts, so
        ' the drawing can be reached while picking.
        TopMost = False
        Me.Hide()
        SecViewOverwite_Set()
    End Sub

    Private Sub kaijyo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles kaijyo.Click
        TopMost = False
        Me.Hide()
        Call SecViewOverwite_Clear()

    End Sub

End Class
