' Edits a list of element codes, names and layer names held in objInfo, along with a layer mode.
' Load copies objInfo.ElmCode into ListView1, sets the radio buttons from LayerMode, and fills
' cmbLayList with the layer names of the working AutoCAD database. Selecting a row preloads the
' hidden combo with that row's layer. Double-clicking shows the combo over the row, and choosing a
' layer writes it into the row and hides the combo. Closing rebuilds the collection from the rows
' and writes it and the mode back to objInfo, so objInfo must be set before the form is shown.
Imports System.Windows.Forms
Imports System.ComponentModel

Public Class frmListView
    ''' <summary>
    ''' Must be assigned before Load runs; Load reads ElmCode and LayerMode from it, and Closing
    ''' replaces both.
    ''' </summary>
    Public objInfo As CdmInfo
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.Size = New System.Drawing.Size(274, 352)
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        Dim lvColl As ListView.SelectedListViewItemCollection
        lvColl = sender.SelectedItems
        Try
            Dim lvItem As ListViewItem
            ' Hides the combo on every selection change, so it appears again only after a
            ' double-click.
            cmbLayList.Visible = False
            If lvColl.Count > 0 Then
                lvItem = lvColl.Item(0)
                ' Column 2 holds the layer name, so the combo opens on the row's current layer.
                cmbLayList.Text = lvItem.SubItems(2).Text
            End If
        Catch objEx As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(objEx.Message)
        End Try
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        Dim lvColl As ListView.SelectedListViewItemCollection
        Dim lvItem As ListViewItem
        lvColl = sender.SelectedItems
        lvItem = lvColl.Item(0)
        Dim cPos As New Point
        cPos.X = 0
        Try
            ' Left and Top are relative to the parent, so the combo lines up over the row when
            ' both controls share one container.
            cPos.X = ListView1.Left
            ' The row's bounds are in the list's client area, below its header and scrolled with it.
            cPos.Y = ListView1.Top + lvItem.Bounds.Top
            cmbLayList.Location = cPos
            cmbLayList.Visible = True
        Catch e1 As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(e1.Message, MsgBoxStyle.Critical, "frmListView_DoubleClick")
        End Try
    End Sub

    Private Sub frmListView_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim lvws As Windows.Forms.ListView.ListViewItemCollection
            lvws = ListView1.Items
            ' Load fires once, so rows edited in the list are kept when the form regains focus.
            lvws.Clear()
            Dim kind As CdmInfo.StElmCodeName
            Dim stm As ListViewItem
            ' Each entry becomes one row with the code as text in column 0, the name in column 1
            ' and the layer in column 2; Closing reads the same columns back.
            For Each kind In objInfo.ElmCode
                stm = New ListViewItem(CStr(kind.Code))
                stm.SubItems.Add(kind.Name)
                stm.SubItems.Add(kind.LayerName)
                lvws.Add(stm)
            Next
            lvws = Nothing
            ' LayerMode 0 selects rgpKind; any other value selects rgpLayerList, and Closing
            ' writes back only 0 or 1.
            If objInfo.LayerMode = 0 Then
                Me.rgpKind.Checked = True
                Me.rgpLayerList.Checked = False
            Else
                Me.rgpKind.Checked = False
                Me.rgpLayerList.Checked = True
            End If
        Catch e1 As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(e1.Message, MsgBoxStyle.Critical, "frmListView_Activated1")
        End Try
        ' A separate Try lets the combo still be filled after the first block reports an AutoCAD
        ' error.
        Try
            initLayerListCombo(cmbLayList)
            ' TopItem is Nothing for an empty list; otherwise the combo starts on the first
            ' visible row's layer.
            If ListView1.TopItem IsNot Nothing Then cmbLayList.Text = ListView1.TopItem.SubItems.Item(2).Text
            cmbLayList.MaxDropDownItems = 30
            cmbLayList.Visible = False
        Catch e2 As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(e2.Message, MsgBoxStyle.Critical, "frmListView_Activated2")
        End Try
        Return
    End Sub

    ''' <summary>
    ''' Reads the layer table and each layer record for reading inside one transaction and appends
    ''' each name to the combo. Nothing is cleared first. Finally disposes the transaction whether
    ''' or not the loop completed.
    ''' </summary>
    Private Sub initLayerListCombo(ByRef cmbLayLst As ComboBox)
        Dim actDB As Autodesk.AutoCAD.DatabaseServices.Database
        Dim myTrans As Autodesk.AutoCAD.DatabaseServices.Transaction
        actDB = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
        Dim tmgr As Autodesk.AutoCAD.DatabaseServices.TransactionManager
        tmgr = actDB.TransactionManager
        myTrans = tmgr.StartTransaction
        Try
            Dim layertbl As Autodesk.AutoCAD.DatabaseServices.LayerTable
            layertbl = _
                tmgr.GetObject(actDB.LayerTableId, _
                    Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, False)
            Dim layerId As Autodesk.AutoCAD.DatabaseServices.ObjectId
            Dim LayerTblRec As Autodesk.AutoCAD.DatabaseServices.LayerTableRecord
            For Each layerId In layertbl
                LayerTblRec = _
                tmgr.GetObject(layerId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead, False)
                cmbLayLst.Items.Add(LayerTblRec.Name)
            Next
            myTrans.Commit()
        Catch e As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(e.Message)
        Finally
            myTrans.Dispose()
        End Try
    End Sub

    Private Sub cmbLayList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbLayList.SelectedIndexChanged
        Dim cmbBox As ComboBox
        cmbBox = CType(sender, System.Windows.Forms.ComboBox)
        Try
            ' Writes the chosen layer into column 2 of the selected row, which Closing reads back
            ' as LayerName. Load's text can choose a layer while no row is selected.
            If ListView1.SelectedItems.Count > 0 Then ListView1.SelectedItems.Item(0).SubItems.Item(2).Text = cmbBox.Text
            ' Hides the combo after each choice, so the next edit needs another double-click.
            cmbLayList.Visible = False
        Catch e1 As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(e1.Message, MsgBoxStyle.Critical, "cmbLayList_SelectedIndexChanged")
        End Try
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub ListView1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.Resize
        ' Only writes the form width to the trace listeners; no layout is done here.
        Trace.WriteLine("Resize>" & Format(Me.Width, "0"))
    End Sub

    Private Sub frmListView_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Items are keyed by name, so a second row with the same name makes Add throw an
        ' ArgumentException, which the AutoCAD-only Catch does not handle.
        Dim myElmC As New Collection
        Try
            Dim mnu As CdmInfo.StElmCodeName
            Dim lvm As ListViewItem
            For Each lvm In ListView1.Items
                mnu.Code = CdmInfo.TryStrToInt(lvm.Text)
                mnu.Name = lvm.SubItems.Item(1).Text
                mnu.LayerName = lvm.SubItems.Item(2).Text
                myElmC.Add(mnu, mnu.Name)
            Next
            ' Replaces objInfo.ElmCode on every close, whether or not anything was edited, keeping
            ' the list's row order.
            objInfo.ElmCode = myElmC
            ' Maps the radio state back to 0 for rgpKind and 1 otherwise, the reverse of Load.
            If Me.rgpKind.Checked Then
                objInfo.LayerMode = 0
            Else
                objInfo.LayerMode = 1
            End If
        Catch e1 As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(e1.Message, MsgBoxStyle.Critical, "frmListView_Closing")
        End Try
    End Sub
End Class
