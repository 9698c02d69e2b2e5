' Lets the user pick either one DM-type file or a folder of them, shows the choice as a checkbox
' tree, and draws the checked content through CdmInfo into AutoCAD. Picking a file reads it once
' with ReadReal off to fill the tree with per-code element counts. Picking a folder lists its
' files as tree nodes. Either pick sets Me.Tag, which the load button uses to run the single-file
' or folder drawing pass. Both passes re-read with ReadReal on, route each element record by
' RecType to a CdmInfo drawing call, then call AcUpdate. oDmInfo, fDmOpt and Me.Tag are shared by
' all handlers, and fDmOpt is dereferenced without a null check, so it must be assigned before
' folder selection or the folder option.
Imports System.Data

Partial Public Class frmDmTree

    Friend Structure sDrwOpt
        Dim dim3d As Boolean
    End Structure

    ''' <summary>
    ''' The CdmInfo currently in use: replaced on each file pick and on each folder entry while
    ''' loading, and disposed when the form closes.
    ''' </summary>
    Friend oDmInfo As CdmInfo = Nothing

    ''' <summary>
    ''' Options object; it is handed to CdmInfo as optDM before each drawing read, and supplies the
    ''' folder extension filter and remembered folder path.
    ''' </summary>
    Friend fDmOpt As COptionDm = Nothing

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。
        txFileName.Text = ""
        ' Makes the client area exactly as wide as the file name box, keeping the height.
        Me.ClientSize = New Size(txFileName.Width, Me.ClientSize.Height)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        SelectDmfile()
    End Sub

    Private Sub SelectDmfile()
        ' Stays disabled if the dialog is cancelled, even if a file was loaded earlier.
        btn読込.Enabled = False
        With Me.OpnDlg
            .Title = "DMファイルを選択"
            .Filter = "DM(*.dm;*.dmf;*.kih;*.sin)|*.dm;*.dmf;*.kih;*.sin|全て(*.*)|*.*"
            .FilterIndex = 0
        End With

        If OpnDlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim MyFileName As String = OpnDlg.FileName
            txFileName.Text = MyFileName
            ' The first read, with ReadReal off, is used only for Elmnts and ElmCode to build the
            ' tree; LoadSingleFile reads the same file again with ReadReal on.
            oDmInfo = New CdmInfo
            oDmInfo.ReadReal = False
            oDmInfo.ReadDMfile(MyFileName)
            LoadDMTreeView()
            btn読込.Enabled = True
            ' btn読込_Click branches on this value, so the load button always works on the last kind
            ' of pick.
            Me.Tag = "File"
        End If

    End Sub

    Private Sub SelectDmFolder()
        Dim ext As String = "*.*"
        ' Turns the option into a search pattern for Directory.GetFiles; a value matching no case
        ' keeps "*.*".
        Select Case fDmOpt.FolderExt
            Case COptionDm.eFolderSelct.DM : ext = "*.dm"
            Case COptionDm.eFolderSelct.DMF : ext = "*.dmf"
            Case COptionDm.eFolderSelct.SIN : ext = "*.sin"
            Case COptionDm.eFolderSelct.KIH : ext = "*.kih"
            Case COptionDm.eFolderSelct.ALL : ext = "*.*"
        End Select

        Try
            With dlgFolder
                .Description = "DMファイルの保存フォルダを選択" & vbCrLf & _
                                     "対象フォーマット： " & ext
                .ShowNewFolderButton = False
                .SelectedPath = fDmOpt.FloderDefualtPath
                If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                    ' Stored back only on OK, so the next folder dialog opens at the last accepted
                    ' folder.
                    fDmOpt.FloderDefualtPath = .SelectedPath
                    FilesTreeView(.SelectedPath, ext)
                    txFileName.Text = .SelectedPath
                    btn読込.Enabled = True
                    ToolTip1.SetToolTip(txFileName, .SelectedPath)
                    Me.Tag = "Folder"
                End If
            End With

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "MnuFileFolder_Click")
        End Try
    End Sub

    Private Sub btn読込_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn読込.Click
        ' With no pick made yet, Tag matches neither value and the click does nothing.
        If Me.Tag = "File" Then
            LoadSingleFile()
        ElseIf Me.Tag = "Folder" Then
            LoadFolderFiels()
        End If
    End Sub

    Private Sub LoadSingleFile()
        ' The bar sits at (0,0) while drawing and is moved to x=248 once the loop ends.
        Dim Loc As Point = New Point(0, 0)
        With Me.ProgressBar
            .Minimum = 0
            ' Maximum comes from the element count of the earlier tree read; the loop below
            ' increments once per element of the new read.
            .Maximum = oDmInfo.Elmnts.Count
            .Location = Loc
        End With
        Try
            ' The root node made by LoadDMTreeView; its children's check boxes decide which codes
            ' get drawn. If the tree is empty this throws, and the Catch reports it.
            Dim tNode As TreeNode = TrView.Nodes(0)
            With oDmInfo
                .ReadReal = True
                .optDM = fDmOpt
                ' Re-reads the file named in the text box with the options attached, replacing the
                ' element list used by the loop.
                .ReadDMfile(txFileName.Text)
                .CheckTextStyle()        '//Textスタイル


                ' Records other than E1/E2/E6/E5/E7 draw nothing but still advance the progress
                ' bar.
                For Each Iel As CdmInfo.ElemRec In .Elmnts
                    Dim sLayName As String
                    With Iel
                        Select Case .RecType
                            Case "E1", "E2", "E6"
                                ' figCodeName must produce the same text that CHECK_TF cuts from a
                                ' node label before its first "(", or the element is treated as
                                ' unchecked.
                                sLayName = oDmInfo.figCodeName(Iel.LayCode)
                                If CHECK_TF(tNode.Nodes, sLayName) Then
                                    If Not Iel.figData Is Nothing AndAlso Iel.figData.Count > 0 Then
                                        ' The runtime type name of figData(1) picks a 2D or 3D
                                        ' polyline; any other type draws nothing.
                                        Dim fType As String = Iel.figData(1).GetType.Name
                                        Dim LayName As String = oDmInfo.figCodeLayName(Iel.LayCode)
                                        Select Case fType
                                            Case "Point2d"
                                                oDmInfo.Lwply2DPoints(Iel.figData, Iel.ContElv, LayName, 256, False)
                                            Case "Point3d"
                                                oDmInfo.drw3dply(Iel.figData, LayName, 256)
                                        End Select
                                    End If
                                End If

                            Case "E5" ''extrecord
                                sLayName = oDmInfo.figCodeName(Iel.LayCode)
                                If CHECK_TF(tNode.Nodes, sLayName) Then
                                    Dim LayName As String = oDmInfo.figCodeLayName(Iel.LayCode)
                                    If Not Iel.figData Is Nothing Then
                                        oDmInfo.dmSymbol(Iel.figData, Iel.LayCode, Iel.ObjCode, LayName, 256)
                                    End If
                                End If
                            Case "E7"
                                sLayName = oDmInfo.figCodeName(Iel.LayCode)
                                Dim LayName As String = oDmInfo.figCodeLayName(Iel.LayCode)
                                If CHECK_TF(tNode.Nodes, sLayName) Then
                                    If Not Iel.figData Is Nothing Then
                                        oDmInfo.dmDrwDescript(Iel.figData, Iel.LayCode, Iel.ObjCode, LayName, 256)
                                    End If
                                End If
                        End Select
                    End With
                    ProgressBar.Increment(1)
                Next
            End With

            Loc.X = 248
            With Me.ProgressBar
                .Location = Loc
            End With
            ' One AcUpdate after all elements are drawn, not per element.
            oDmInfo.AcUpdate()
            MsgBox("読み込み終了", MsgBoxStyle.Information, "DM読み込み")

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "LoadSingleFile")
            Trace.WriteLine(ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Folder pass: only checked file nodes are read, and there is no per-code filter here, so
    ''' every E1/E2/E6/E5/E7 record in those files is drawn.
    ''' </summary>
    Private Sub LoadFolderFiels()
        Dim LayName As String = ""
        Dim f As New frmDmldMes
        With f
            .Show()
            .txtMesLabel.Text = "描画中…"
            .txtMesLabel.Visible = True
        End With

        Try
            For Each nod As TreeNode In TrView.Nodes(0).Nodes
                ' A new CdmInfo is made for every node, checked or not, and the one before is
                ' disposed. oDmInfo ends up holding the last node's instance, which the layer option
                ' and FormClosing use.
                If oDmInfo IsNot Nothing Then oDmInfo.Dispose()
                oDmInfo = New CdmInfo
                ' Unchecked nodes still get a fresh, unread CdmInfo, and AcUpdate still runs for
                ' them below.
                With nod : If .Checked Then
                        oDmInfo.ReadReal = True
                        oDmInfo.optDM = fDmOpt
                        oDmInfo.CheckTextStyle()
                        ' The path is the text box contents plus the node label, so txFileName
                        ' must still hold the selected folder.
                        oDmInfo.ReadDMfile(txFileName.Text & "\" & .Text)
                        For Each Iel As CdmInfo.ElemRec In oDmInfo.Elmnts
                            With Iel
                                Select Case .RecType
                                    Case "E1", "E2", "E6"
                                        ' Skips to the next element, not the next file.
                                        If .figData Is Nothing Then Continue For
                                        If .figData.Count > 0 Then
                                            Dim fType As String = .figData(1).GetType.Name
                                            LayName = oDmInfo.figCodeLayName(.LayCode)
                                            Select Case fType
                                                Case "Point2d"
                                                    oDmInfo.Lwply2DPoints(.figData, .ContElv, LayName, 256, False)
                                                Case "Point3d"
                                                    oDmInfo.drw3dply(.figData, LayName, 256)
                                            End Select
                                        End If
                                    Case "E5" ''extrecord
                                        LayName = oDmInfo.figCodeLayName(.LayCode)
                                        If Not .figData Is Nothing Then
                                            oDmInfo.dmSymbol(.figData, .LayCode, .ObjCode, LayName, 256)
                                        End If
                                    Case "E7"
                                        LayName = oDmInfo.figCodeLayName(.LayCode)
                                        If Not .figData Is Nothing Then
                                            oDmInfo.dmDrwDescript(.figData, .LayCode, .ObjCode, LayName, 256)
                                        End If

                                End Select
                            End With
                        Next
                    End If
                End With
                oDmInfo.AcUpdate()
            Next

            ' Hidden only when the loop finishes; after an exception, the completion message and
            ' Close below still run.
            f.Hide()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "LoadFolderFiels")
        End Try
        MsgBox("読み込み終了", MsgBoxStyle.Information, "DM読み込み")
        f.Close()
    End Sub

    ''' <summary>
    ''' The tree becomes a root "全て" with one child per matching file. If GetFiles throws, the root
    ''' is never added and the tree stays empty.
    ''' </summary>
    Private Sub FilesTreeView(ByVal folderPath As String, ByVal inExt As String)
        TrView.Nodes.Clear()
        TrView.CheckBoxes = True
        Try
            Dim files As String() = System.IO.Directory.GetFiles(folderPath, inExt)
            Dim nNode As New TreeNode("全て")
            Dim child As TreeNode
            TrView.Nodes.Add(nNode)
            For Each nfile As String In files
                ' The file's name alone: "C:\dm\a.dm" (or "C:\a.dm" in a drive's root) becomes "a.dm".
                child = New TreeNode(System.IO.Path.GetFileName(nfile))
                nNode.Nodes.Add(child)
            Next
            nNode.Expand()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "FilesTreeView")
        End Try
    End Sub

    ''' <summary>
    ''' Labels are built as "Name(Count)", e.g. code A with 12 elements gives "A(12)"; CHECK_TF
    ''' relies on this format. Codes with a zero count get no node, and an empty file leaves the
    ''' tree empty.
    ''' </summary>
    Private Sub LoadDMTreeView()
        TrView.Nodes.Clear()
        TrView.CheckBoxes = True
        If oDmInfo.Elmnts.Count > 0 Then
            Dim Node1 As TreeNode
            Dim nLayName As CdmInfo.StElmCodeName
            Dim Child As TreeNode

            Node1 = New TreeNode("全要素(" & oDmInfo.Elmnts.Count & ")")
            TrView.Nodes.Add(Node1)
            For Each nLayName In oDmInfo.ElmCode
                If nLayName.Count > 0 Then
                    Child = New TreeNode(nLayName.Name & "(" & nLayName.Count & ")")
                    Node1.Nodes.Add(Child)
                End If
            Next
            Node1.Expand()
        End If
    End Sub

    ''' <summary>
    ''' Copies the node's check state to its direct children. Setting Checked in code raises
    ''' AfterCheck for each child, so the change cascades down the whole subtree.
    ''' </summary>
    Private Sub CheckMark(ByRef inNodes As TreeNode)
        Dim Cnod As TreeNode
        Try
            For Each Cnod In inNodes.Nodes
                Cnod.Checked = Cnod.Parent.Checked
            Next
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the Checked state of the first node whose label text before its first "(" equals
    ''' LayName, or False if none match.
    ''' </summary>
    Private Function CHECK_TF(ByVal inNodeColl As TreeNodeCollection, ByVal LayName As String) As Boolean
        Dim sLayName As String
        Try
            For Each Node As TreeNode In inNodeColl
                With Node
                    ' For "A(12)", InStr gives 2 and Left keeps "A"; for "B(x)(3)" the name
                    ' becomes "B". A label without "(" gives a length of -1, which throws: a
                    ' message is shown, the scan stops and False is returned.
                    sLayName = Microsoft.VisualBasic.Left(.Text, InStr(.Text, "(") - 1)
                    If sLayName = LayName Then
                        Return .Checked
                    End If
                End With
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "frmDmTree:CHECK_TF")
        End Try
        Return False
    End Function


    Private Sub TrView_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TrView.AfterCheck
        CheckMark(e.Node)
    End Sub

    Private Sub TrView_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TrView.AfterSelect
        With TrView
            ' The context menu is attached only while the selected node's label begins with "図郭";
            ' any other selection removes it.
            If Microsoft.VisualBasic.Left(TrView.SelectedNode.Text, 2) = "図郭" Then
                .ContextMenu = CntMnu
            Else
                .ContextMenu = Nothing
            End If
        End With
    End Sub

    ''' <summary>
    ''' Unlike MnuOptLay_Click, this opens the list form without setting objInfo.
    ''' </summary>
    Private Sub btn設定_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn設定.Click
        Dim f As New frmListView
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(f)
    End Sub


    Private Sub MnuFileSingle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuFileSingle.Click
        SelectDmfile()
    End Sub

    Private Sub MnuFileFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuFileFolder.Click
        SelectDmFolder()
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        Dim f As New frmMenu
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(f)
    End Sub

    Private Sub MnuOpt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuOpt.Click
    End Sub

    Private Sub MnuOptLay_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuOptLay.Click
        Dim f As New frmListView
        ' Needs a CdmInfo from a file pick or a folder load; before either, only a message is
        ' shown.
        If oDmInfo Is Nothing Then
            MsgBox("ファイルがロードされていません", MsgBoxStyle.Information, "DM読み込み")
        Else
            f.objInfo = oDmInfo
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(f)
        End If
    End Sub

    Private Sub frmDmTree_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
    End Sub

    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        Dim f As New frmAboutDmLoader
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(f)
    End Sub

    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        Dim f As New frmOption
        ' SetData fills the dialog from the current options, and GetData is called afterwards
        ' however the dialog was closed.
        f.SetData(fDmOpt)
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(f)
        f.GetData(Me.fDmOpt)
    End Sub

    Private Sub MnuOptFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuOptFolder.Click
        Dim f As New frmFolderOpt
        With f
            ' Presets the radio button for the current extension. After the dialog, the checked
            ' button is written back; if several were checked, the last matching If wins.
            Select Case fDmOpt.FolderExt
                Case COptionDm.eFolderSelct.DM : .optDm.Checked = True
                Case COptionDm.eFolderSelct.DMF : .optDmf.Checked = True
                Case COptionDm.eFolderSelct.SIN : .optSin.Checked = True
                Case COptionDm.eFolderSelct.KIH : .optKih.Checked = True
                Case COptionDm.eFolderSelct.ALL : .optAll.Checked = True
            End Select

            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(f)

            If .optDm.Checked Then fDmOpt.FolderExt = COptionDm.eFolderSelct.DM
            If .optDmf.Checked Then fDmOpt.FolderExt = COptionDm.eFolderSelct.DMF
            If .optSin.Checked Then fDmOpt.FolderExt = COptionDm.eFolderSelct.SIN
            If .optKih.Checked Then fDmOpt.FolderExt = COptionDm.eFolderSelct.KIH
            If .optAll.Checked Then fDmOpt.FolderExt = COptionDm.eFolderSelct.ALL
        End With

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub frmDmTree_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Releases the CdmInfo still held; in folder mode this is the one made for the last node.
        If Not Me.oDmInfo Is Nothing Then
            Me.oDmInfo.Dispose()
        End If
    End Sub

End Class
