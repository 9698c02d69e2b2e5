' Adds a submenu to the right-click menu of AutoCAD Map entities that opens files belonging to one
' selected boring feature. Init registers the extension and Terminate removes it, and the Popup
' handler decides on each right-click whether the submenu shows. Each Click handler follows the
' same chain. GetActiveFeatureProperty reads the delivery ID, a class code and one column from the
' selected feature on a layer whose name contains ボーリング情報. GetFilePath turns that ID into a base
' folder through the matching 電子納品情報 layer, and the handler then appends a fixed subfolder and
' file name. Each feature lookup locks the active document and releases the lock in Finally.
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.Windows

Imports OSGeo.FDO
Imports OSGeo.MapGuide

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports adsk = Autodesk.AutoCAD.ApplicationServices
Imports aed = Autodesk.AutoCAD.EditorInput
Imports acm = Autodesk.AutoCAD.Colors
Imports acd = Autodesk.AutoCAD.DatabaseServices
Imports adm = Autodesk.AutoCAD.Windows.Data
Imports axacddm = Autodesk.AutoCAD.Interop.Common.AcColor 'colors

Imports Autodesk.Gis.Map.Platform
Imports Autodesk.Gis.Map.Platform.Interop

Imports GBoringConv.Set_BaseMap

Public Class BoringContextMenu

	''' <summary>
	''' Declared WithEvents so that its Popup event reaches the handler below; Terminate sets it to
	''' Nothing after unregistering it.
	''' </summary>
	Private WithEvents _acContextMenuBoring As New ContextMenuExtension

	Private WithEvents _muiBoring As MenuItem
	Private WithEvents _BoringLog As MenuItem
	Private WithEvents _sBoringLog As MenuItem
	Private WithEvents _CorePict As MenuItem
	Private WithEvents _TestInfo As MenuItem
	Private WithEvents _BoringExchangeDat As MenuItem
	Private _line As MenuItem
	Private WithEvents _Report As MenuItem
	Private WithEvents _TestResultPreview As MenuItem
	Private WithEvents _OtherReports As MenuItem
	Private WithEvents _IndexD_Xml As MenuItem
	Private WithEvents _Boring_Xml As MenuItem


	''' <summary>
	''' Each folder segment after BORING starts with a backslash, so BORING &amp; LOG gives
	''' "BORING\LOG" and a file name is added after one more "\".
	''' </summary>
	Private Const BORING As String = "BORING"
	Private Const DATA As String = "\DATA"
	Private Const LOG As String = "\LOG"
	Private Const DRA As String = "\DRA"
	Private Const PIC As String = "\PIC"
	Private Const TEST As String = "\TEST"
	Private Const OTHRS As String = "\OTHRS"

	Public Const CPIC As String = "コア写真"
	Public Const REPT As String = "報告書"
	Public Const OREP As String = "その他の地質・土質調査成果"

	''' <summary>
	''' Column names read from the boring layer. Index 0 is the sequence number and index 1 is the
	''' delivery ID. GetActiveFeatureProperty picks indexes 2 to 5 as iMode + 1 for modes 1 to 4, so
	''' mode 3 reads index 4, コア写真枚数.
	''' </summary>
	Dim BoringInfo() As String = {
	 "ボーリング連番",
	 "電子納品情報ID",
	 "電子柱状図ファイル名",
	 "電子簡略柱状図ファイル名",
	 "コア写真枚数",
	 "ボーリング交換用データファイル名"
	}


	''' <summary>
	''' File names that the Click handlers place either at the root of the base folder or under a
	''' BORING subfolder.
	''' </summary>
	Const INDEX_FILE As String = "INDEX_D.XML"
	Public Const CORPIC_FILE As String = "COREPIC.XML"
	Public Const REPORT_FILE As String = "REPORT.XML"
	Public Const STLIST_FILE As String = "STLIST.PDF"
	Public Const OTHR_FILE As String = "OTHRFLS.XML"
	Const BORING_FILE As String = "BORING.XML"

	Private _promptResult As aed.PromptSelectionResult


	''' <summary>
	''' Builds the submenu tree once and attaches it to the extension. An exception here is caught
	''' and ignored, which leaves the menu unregistered.
	''' </summary>
	Public Sub Init()
		Try

			_muiBoring = New MenuItem("ボーリング詳細情報")
			_BoringLog = New MenuItem("電子柱状図")
			_sBoringLog = New MenuItem("電子簡略柱状図")

			_CorePict = New MenuItem(CPIC)
			_TestInfo = New MenuItem("試験情報他")
			_BoringExchangeDat = New MenuItem("ボーリング交換用データ")
			' Has empty text and is not WithEvents, so it has no Click handler; it separates the
			' per-boring entries from the report entries below it.
			_line = New MenuItem("")
			_Report = New MenuItem(REPT)
			_TestResultPreview = New MenuItem("土質試験結果一覧表")
			_OtherReports = New MenuItem(OREP)
			_IndexD_Xml = New MenuItem("業務管理ファイル")
			_Boring_Xml = New MenuItem("地質情報管理ファイル")

			_muiBoring.MenuItems.Add(_BoringLog)
			_muiBoring.MenuItems.Add(_sBoringLog)

			_muiBoring.MenuItems.Add(_CorePict)
			_muiBoring.MenuItems.Add(_TestInfo)
			_muiBoring.MenuItems.Add(_BoringExchangeDat)

			_muiBoring.MenuItems.Add(_line)


			_muiBoring.MenuItems.Add(_Report)
			_muiBoring.MenuItems.Add(_TestResultPreview)
			_muiBoring.MenuItems.Add(_OtherReports)
			_muiBoring.MenuItems.Add(_IndexD_Xml)
			_muiBoring.MenuItems.Add(_Boring_Xml)


			_acContextMenuBoring.MenuItems.Add(_muiBoring)

			' Registering against the Entity class makes the extension appear for any entity, so
			' the Popup handler must hide the submenu when it does not apply.
			Application.AddObjectContextMenuExtension(Autodesk.AutoCAD.Runtime.RXObject.GetClass(GetType(Entity)), _acContextMenuBoring)

		Catch ex As Exception

		Finally

		End Try

	End Sub

	''' <summary>
	''' Unregisters with the same RXClass used in Init; clearing the field makes a second call do
	''' nothing.
	''' </summary>
	Public Sub Terminate()
		If _acContextMenuBoring IsNot Nothing Then
			Application.RemoveObjectContextMenuExtension(Autodesk.AutoCAD.Runtime.RXObject.GetClass(GetType(Entity)), _acContextMenuBoring)
			_acContextMenuBoring = Nothing
		End If
	End Sub


	''' ----------------------------------------------------------------------------
	''' <summary>
	''' 選択されているフィーチャを取得する
	''' </summary>
	Private Function GetFeatureSelection() As MgSelectionBase


		Dim ed As aed.Editor = Application.DocumentManager.MdiActiveDocument.Editor
		' SelectImplied returns the selection made before the right-click. An Error or Cancel
		' status yields Nothing.
		Dim psr As aed.PromptSelectionResult = ed.SelectImplied()

		If psr.Status = aed.PromptStatus.Error Or psr.Status = aed.PromptStatus.Cancel Then
			Return Nothing
		Else
			Dim ss As aed.SelectionSet = psr.Value

			For Each so As aed.SelectedObject In ss

				Dim oid As ObjectId = so.ObjectId

				' Objects whose entity type code is 0 or 1 are passed over. The first other object
				' supplies the result from its subentities and later objects are not examined, so
				' the result is Nothing when no object qualifies.
				Dim et As Integer = AcMapFeatureEntityService.GetEntityType(oid)
				If et = 0 Or et = 1 Then
				Else
					Return AcMapFeatureEntityService.GetFeatures(so.GetSubentities)
				End If
			Next
			Return Nothing
		End If
	End Function


	Private Sub _acContextMenuBoring_Popup(sender As Object, e As EventArgs) Handles _acContextMenuBoring.Popup
		' Index 0 is _muiBoring, the only item Init adds to the extension.
		Dim Menu As MenuItem = CType(sender, ContextMenuExtension).MenuItems(0)

		Dim acDoc As adsk.Document = adsk.Application.DocumentManager.MdiActiveDocument
		' Every Exit Sub below still runs Finally, which releases this lock.
		Dim acDocLock As DocumentLock = acDoc.LockDocument()

		Try
			Dim i As Integer

			'ボーリング情報レイヤが無ければ抜ける
			Dim acCurrentMap As AcMapMap = AcMapMap.GetCurrentMap
			Dim mgLayers As MgLayerCollection = acCurrentMap.GetLayers

			' Layers are matched by substring, so every layer whose name contains ボーリング情報 counts
			' as a boring layer.
			Dim strBoringLayers As New Collections.Specialized.StringCollection
			For i = 0 To mgLayers.Count - 1
				If Not mgLayers.Item(i).Name.Contains("ボーリング情報") Then
					Continue For
				End If

				strBoringLayers.Add(mgLayers.Item(i).Name)
			Next
			If strBoringLayers.Count < 1 Then
				Menu.Visible = False
				Exit Sub
			End If
			'選択されているフィーチャを取得
			Dim acSet As MgSelectionBase = Nothing
			Dim selectFilter As String = ""
			Dim featureLayer As MgLayerBase = Nothing
			Dim className As String = ""
			Dim sTotalFilter As String = ""
			acSet = GetFeatureSelection()
			If acSet Is Nothing Then
				Menu.Visible = False
			Else
				' Filters from all boring layers are joined, so features selected on several
				' boring layers all end up in one string.
				For i = 0 To strBoringLayers.Count - 1
					featureLayer = mgLayers.GetItem(strBoringLayers.Item(i))
					className = featureLayer.GetFeatureClassName()
					selectFilter = acSet.GenerateFilter(featureLayer, className)
					sTotalFilter &= selectFilter
				Next

			End If

			If sTotalFilter = "" Then
				Menu.Visible = False
				Exit Sub
			End If

			' Removes the last "id=" and looks for another one. A combined filter with two id=
			' terms still holds one after the removal and hides the menu, while a filter with one
			' term does not. A non-empty filter without "id=" makes LastIndexOf return -1, Remove
			' throws, and Catch disables the menu.
			If sTotalFilter.Remove(sTotalFilter.LastIndexOf("id="), 3).Contains("id=") Then
				'複数選択
				Menu.Visible = False
			Else

				Menu.Enabled = True
				Menu.Visible = True

				Dim id As Integer
				Dim sprop As String = ""
				Dim result As Boolean
				' Mode 3 returns the core photo count as text. Val("3") is 3 and enables the item;
				' "" or "0" gives 0 and disables it.
				result = GetActiveFeatureProperty(3, id, sprop)
				If Val(sprop) > 0 Then
					_CorePict.Enabled = True
				Else
					_CorePict.Enabled = False
				End If


			End If


		Catch ex As Exception
			' On any failure the submenu stays visible in the state it already had but is
			' disabled.
			Menu.Enabled = False
		Finally
			acDocLock.Dispose()
		End Try


	End Sub

	''' <summary>　電子柱状図　開く</summary>
	Private Sub _BoringLog_OnClick(Sender As Object, e As System.EventArgs) Handles _BoringLog.Click
		Dim result As Boolean
		Dim id As Integer
		Dim sprop As String = ""

		Dim sClassCode As String = ""

		' The return value is not checked. When no feature is found, id stays 0 and sprop stays
		' empty, and the path becomes base\BORING\LOG\ with no file name.
		result = GetActiveFeatureProperty(1, id, sprop, sClassCode)
		Dim sPath As String = GetFilePath(id, sClassCode)

		Dim sFilePath As String = JoinFilePath(sPath, BORING & LOG & "\" & sprop)
		result = DoChkFileExist(sFilePath, True, True)
	End Sub

	Private Sub _sBoringLog_OnClick(Sender As Object, e As System.EventArgs) Handles _sBoringLog.Click
		Dim result As Boolean
		Dim id As Integer
		Dim sprop As String = ""
		Dim sClassCode As String = ""

		' Mode 2 reads the simplified log file name, which lives under BORING\DRA instead of
		' BORING\LOG.
		result = GetActiveFeatureProperty(2, id, sprop, sClassCode)
		Dim sPath As String = GetFilePath(id, sClassCode)

		Dim sFilePath As String = JoinFilePath(sPath, BORING & DRA & "\" & sprop)
		result = DoChkFileExist(sFilePath, True, True)

	End Sub

	Private Sub _CorePict_Click(sender As Object, e As System.EventArgs) Handles _CorePict.Click
		Dim result As Boolean
		Dim iRec As Integer
		Dim iId As Integer
		Dim sprop As String = ""
		Dim sClassCode As String = ""
		' iRec starts at 0 because the optional default of -1 applies only when the argument is
		' omitted. It keeps 0 when the sequence number column is absent, and is passed on as the
		' list form's CurrentId.
		result = GetActiveFeatureProperty(3, iId, sprop, sClassCode, iRec)

		Try
			Dim sPath As String = GetFilePath(iId, sClassCode)
			sPath = JoinFilePath(sPath, BORING & PIC & "\" & CORPIC_FILE)

			' A False result ends the handler before any form is built.
			If Not DoChkFileExist(sPath, False, True) Then Exit Sub

			' ShowListForm takes its input through these members, which are set before New, so the
			' new instance sees this document, file and record.
			ShowListForm.CurrentCom = CPIC
			ShowListForm.CurrentFile = sPath
			ShowListForm.CurrentId = iRec

			Dim fr As New ShowListForm()
			ShowModalDialog(fr)
			result = SetActiveForm(fr.Text)

		Catch ex As Exception
		Finally

		End Try
	End Sub

	Private Sub _Testinfo_Click(sender As Object, e As System.EventArgs) Handles _TestInfo.Click
		Dim result As Boolean
		Dim iId As Integer
		Dim sprop As String = ""
		Dim sClassCode As String = ""
		' Mode 4 reads the exchange data file name, and the test information form reads that file
		' from BORING\DATA.
		result = GetActiveFeatureProperty(4, iId, sprop, sClassCode)

		Try

			Dim sPath As String = GetFilePath(iId, sClassCode)
			sPath = JoinFilePath(sPath, BORING & DATA & "\" & sprop)

			If Not DoChkFileExist(sPath, False, True) Then Exit Sub

			TestInfoForm.CurrentFile = sPath

			Dim fr As New TestInfoForm()
			ShowModalDialog(fr)
			result = SetActiveForm(fr.Text)

		Catch ex As Exception
		Finally

		End Try
	End Sub

	Private Sub _BoringExchangeDat_Click(sender As Object, e As EventArgs) Handles _BoringExchangeDat.Click
		Dim result As Boolean
		Dim iId As Integer
		Dim sprop As String = ""
		Dim sClassCode As String = ""
		' Builds the same path as the test information handler but passes it straight to
		' DoChkFileExist with True as the second argument instead of showing a form.
		result = GetActiveFeatureProperty(4, iId, sprop, sClassCode)

		Try

			Dim sPath As String = GetFilePath(iId, sClassCode)
			sPath = JoinFilePath(sPath, BORING & DATA & "\" & sprop)

			result = DoChkFileExist(sPath, True, True)

		Catch ex As Exception
		Finally

		End Try
	End Sub

	Private Sub _Report_Click(sender As Object, e As EventArgs) Handles _Report.Click
		Dim result As Boolean
		Dim iId As Integer
		Dim sClassCode As String = ""
		' Mode 0 fills only the ID and class code. The literal "" stands in for sProp, so nothing
		' is read into it. CurrentId -1 here, unlike the record number passed for core photos.
		result = GetActiveFeatureProperty(0, iId, "", sClassCode)

		Try

			Dim sPath As String = GetFilePath(iId, sClassCode)
			sPath = JoinFilePath(sPath, INDEX_FILE)

			If Not DoChkFileExist(sPath, False, True) Then Exit Sub

			ShowListForm.CurrentCom = REPT
			ShowListForm.CurrentFile = sPath
			ShowListForm.CurrentId = -1

			Dim fr As New ShowListForm()
			ShowModalDialog(fr)
			result = SetActiveForm(fr.Text)


		Catch ex As Exception
		Finally

		End Try
	End Sub


	Private Sub _TestResultPreview_Click(sender As Object, e As EventArgs) Handles _TestResultPreview.Click
		Dim result As Boolean
		Dim iId As Integer
		Dim sClassCode As String = ""
		result = GetActiveFeatureProperty(0, iId, "", sClassCode)
		Dim sPath As String = GetFilePath(iId, sClassCode)

		' The soil test summary is a fixed file name, STLIST.PDF, under BORING\TEST, so no column
		' is read for it.
		Dim sFilePath As String = JoinFilePath(sPath, BORING & TEST & "\" & STLIST_FILE)
		result = DoChkFileExist(sFilePath, True, True)

	End Sub

	Private Sub _OtherReports_Click(sender As Object, e As EventArgs) Handles _OtherReports.Click
		Dim result As Boolean
		Dim iId As Integer
		Dim sClassCode As String = ""
		result = GetActiveFeatureProperty(0, iId, "", sClassCode)
		Try

			Dim sPath As String = GetFilePath(iId, sClassCode)
			' Other survey results are listed from OTHRFLS.XML under BORING\OTHRS.
			sPath = JoinFilePath(sPath, BORING & OTHRS & "\" & OTHR_FILE)

			If Not DoChkFileExist(sPath, False, True) Then Exit Sub

			ShowListForm.CurrentCom = OREP
			ShowListForm.CurrentFile = sPath
			ShowListForm.CurrentId = -1

			Dim fr As New ShowListForm()
			ShowModalDialog(fr)
			result = SetActiveForm(fr.Text)

		Catch ex As Exception
		Finally

		End Try
	End Sub

	Private Sub _IndexD_Xml_Click(sender As Object, e As EventArgs) Handles _IndexD_Xml.Click
		Dim result As Boolean
		Dim iId As Integer
		Dim sClassCode As String = ""
		result = GetActiveFeatureProperty(0, iId, "", sClassCode)
		Try

			Dim sPath As String = GetFilePath(iId, sClassCode)
			sPath = JoinFilePath(sPath, "\" & INDEX_FILE)

			DoChkFileExist(sPath, True, True)


		Catch ex As Exception
		Finally

		End Try

	End Sub

	Private Sub _Boring_Xml_Click(sender As Object, e As EventArgs) Handles _Boring_Xml.Click
		Dim result As Boolean
		Dim iId As Integer
		Dim sClassCode As String = ""
		result = GetActiveFeatureProperty(0, iId, "", sClassCode)

		Try

			Dim sPath As String = GetFilePath(iId, sClassCode)
			' BORING.XML sits directly in the BORING folder, one level below the base folder.
			sPath = JoinFilePath(sPath, BORING & "\" & BORING_FILE)

			DoChkFileExist(sPath, True, True)

		Catch ex As Exception
		Finally

		End Try
	End Sub




	''' 選択中フィーチャのプロパティ値取得
	Private Function GetActiveFeatureProperty(iMode As Integer, ByRef id As Integer, ByRef sProp As String, Optional ByRef sClassCode As String = "", Optional ByRef iSeqNo As Integer = -1) As Boolean

		' Returns True once a boring layer produces a filter for the selection, even if the query
		' then returns no rows. It returns False when no boring layer exists, when nothing is
		' selected, or on any exception. Outputs whose column is absent keep the caller's values.
		Dim acDoc As adsk.Document = adsk.Application.DocumentManager.MdiActiveDocument
		Dim acDocLock As DocumentLock = acDoc.LockDocument()
		Try
			Dim acCurrentMap As AcMapMap = AcMapMap.GetCurrentMap
			Dim m_FSvc As MgFeatureService = CType(AcMapServiceFactory.GetService(OSGeo.MapGuide.MgServiceType.FeatureService), MgFeatureService)

			Dim mgLayers As MgLayerCollection = acCurrentMap.GetLayers

			Dim i As Integer

			Dim strDesignLayers As New Collections.Specialized.StringCollection
			For i = 0 To mgLayers.Count - 1
				If Not mgLayers.Item(i).Name.Contains("ボーリング情報") Then
					Continue For
				End If
				strDesignLayers.Add(mgLayers.Item(i).Name)
			Next

			' Exit Function returns the default False, and Finally still releases the lock.
			If strDesignLayers.Count < 1 Then Exit Function

			Dim featureLayer As MgLayerBase = Nothing
			Dim className As String = ""
			Dim selectFilter As String = ""
			Dim b_Finded As Boolean = False
			'選択されているフィーチャを取得
			Dim selection As MgSelectionBase = GetFeatureSelection()

			If selection Is Nothing Then
				b_Finded = False
			Else
				' The first boring layer that yields a filter wins. Its name minus ボーリング情報 becomes
				' the class code, so layer "ボーリング情報A" gives "A", which GetFilePath turns into
				' layer "電子納品情報A".
				For i = 0 To strDesignLayers.Count - 1
					featureLayer = mgLayers.GetItem(strDesignLayers.Item(i))
					className = featureLayer.GetFeatureClassName()
					selectFilter = selection.GenerateFilter(featureLayer, className)

					If selectFilter <> "" Then
						sClassCode = strDesignLayers.Item(i).Replace("ボーリング情報", "")
						b_Finded = True
						Exit For
					End If

				Next
			End If


			If b_Finded Then 'フィルタが作られているってことは選択フィーチャがある

				'パスを取得するためのクエリオプションを定義
				Dim queryOptions As MgFeatureQueryOptions = New MgFeatureQueryOptions
				queryOptions.SetFilter(selectFilter)
				Dim featureResId As MgResourceIdentifier = New MgResourceIdentifier(featureLayer.GetFeatureSourceId())

				Dim featureReader As MgFeatureReader = m_FSvc.SelectFeatures(featureResId, className, queryOptions)

				Dim strTemp As New Collections.Specialized.StringCollection


				' The column names are collected so that a column missing from the class is
				' skipped rather than read.
				For i = 0 To featureReader.GetPropertyCount - 1
					strTemp.Add(featureReader.GetPropertyName(i))
				Next
				' Mode 0 maps to the ID column, but the iMode > 0 test below keeps it from being
				' copied into sProp.
				Dim sProperty As String = BoringInfo(iMode + 1)

				' If the filter matches several rows, the values of the last row win. Finally
				' closes the reader when a value fails to read as well.
				Try
					While featureReader.ReadNext()
						'ボーリング連番を取る
						If strTemp.Contains(BoringInfo(0)) Then iSeqNo = featureReader.GetInt32(BoringInfo(0))
						'電子納品情報のidを取る
						If strTemp.Contains(BoringInfo(1)) Then id = featureReader.GetInt32(BoringInfo(1))

						' The photo count column is read as Int32 and converted to a string on
						' assignment, so a count of 4 becomes "4".
						If iMode = 3 And strTemp.Contains(sProperty) Then
							sProp = featureReader.GetInt32(sProperty)
						ElseIf iMode > 0 And strTemp.Contains(sProperty) Then
							sProp = featureReader.GetString(sProperty)
						End If
					End While
				Finally
					featureReader.Close()
				End Try

				Return True
			End If

			Return False


		Catch ex As Exception
			Return False
		Finally
			acDocLock.Dispose()
		End Try
	End Function


	''' <summary>
	''' Returns the path column of the row with this id in layer 電子納品情報 plus the class code. The
	''' result is empty when the layer or the row is missing, or when any step throws.
	''' </summary>
	Private Function GetFilePath(id As Integer, sClassCode As String) As String
		Dim acDoc As adsk.Document = adsk.Application.DocumentManager.MdiActiveDocument
		Dim acDocLock As DocumentLock = acDoc.LockDocument()

		Dim path As String = ""
		Try
			Dim acCurrentMap As AcMapMap = AcMapMap.GetCurrentMap
			Dim m_FSvc As MgFeatureService = CType(AcMapServiceFactory.GetService(OSGeo.MapGuide.MgServiceType.FeatureService), MgFeatureService)

			Dim mgLayers As MgLayerCollection = acCurrentMap.GetLayers

			' A missing layer throws here, and Catch leaves the path empty.
			Dim featureLayer As MgLayerBase = mgLayers.GetItem("電子納品情報" & sClassCode)

			Dim className As String = featureLayer.GetFeatureClassName()

			'パスを取得するためのクエリオプションを定義
			Dim queryOptions As MgFeatureQueryOptions = New MgFeatureQueryOptions
			' Builds a numeric equality filter, so id 12 becomes "id = 12".
			queryOptions.SetFilter("id = " & id)
			Dim featureResId As MgResourceIdentifier = New MgResourceIdentifier(featureLayer.GetFeatureSourceId())

			Dim featureReader As MgFeatureReader = m_FSvc.SelectFeatures(featureResId, className, queryOptions)

			Dim spath As String = ""

			' When no row matches, the path stays empty. Any exception also ends with an empty
			' path, and Finally closes the reader.
			Try
				While featureReader.ReadNext()


					id = featureReader.GetInt32("id") '電子納品情報のidを取る
					spath = featureReader.GetString("path")
				End While
			Finally
				featureReader.Close()
			End Try

			path = spath

		Catch ex As Exception
		Finally
			acDocLock.Dispose()
		End Try

		Return path

	End Function


End Class
