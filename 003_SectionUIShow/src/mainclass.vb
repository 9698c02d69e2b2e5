' Registers three AutoCAD commands: two of them show this class's modeless forms, and the third
' builds a table of slope lengths from picked section views. The style-overwrite command makes
' sure a native module is loaded first. It finds that module's path through a registry value under
' the product key, then refills the form's corridor list before showing it. The slope-length
' command selects section views and reads each view's station and corridor handle from its xdata.
' It sorts the stations, asks for an insertion point and creates a table, then walks the
' corridor's applied subassemblies to sum the slope segment lengths on each side. Both forms are
' created once with the class instance and reused, so control states carry over between showings.
Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Public Class mainclass

    Public oldstatus As Long = 0

    ''' <summary>
    ''' Shared by the layout command, which only shows this instance again, so option choices made
    ''' earlier persist.
    ''' </summary>
    Public pofrm As frmDimLayout = New frmDimLayout
    ''' <summary>
    ''' The style-overwrite command reuses this instance; its ComboBox1 is refilled from the drawing
    ''' each time the form is shown.
    ''' </summary>
    Public pofrm1 As frmStyleOverwirte = New frmStyleOverwirte

    ''' <summary>
    ''' Returns True on the first loaded module whose whole name equals chckName ignoring case, e.g.
    ''' "AeccJpSectionDim.arx" matches "aeccjpsectiondim.ARX"; returns False when no entry matches.
    ''' </summary>
    Private Function existArx(ByVal chckName As String) As Boolean

        Dim ocadapp As Autodesk.AutoCAD.Interop.AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication

        For Each sArx In ocadapp.ListArx

            If LCase(sArx) = LCase(chckName) Then
                existArx = True
                Exit Function
            End If

        Next
        existArx = False

    End Function

    Public Sub loadCustomDraw()

        ' Reads the LOADER value under the HKLM product key's Applications\AeccJpSectionDim and
        ' passes it to LoadArx; oUtil exists only to print the failure message.
        Dim ocadapp As Autodesk.AutoCAD.Interop.AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        Dim oDoc As Autodesk.AutoCAD.Interop.AcadDocument = ocadapp.ActiveDocument
        Dim oUtil As Autodesk.AutoCAD.Interop.AcadUtility = oDoc.Utility

        Dim RegKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine
        Dim regbuf As String = ""
        Try
            Dim TrimChar() As Char = {"\"c}
            Dim sProductKey As String = Autodesk.AutoCAD.Runtime.SystemObjects.DynamicLinker.ProductKey
            ' Trailing backslashes are removed so the join below has exactly one separator: "A\B\"
            ' becomes "A\B", giving "A\B\Applications\AeccJpSectionDim".
            sProductKey = sProductKey.TrimEnd(TrimChar)
            Dim sRegKey As String = sProductKey + "\Applications\AeccJpSectionDim"
            ' OpenSubKey returns Nothing for a missing key, so the GetValue call below then throws
            ' and control lands in the Catch block.
            Dim regApp As Microsoft.Win32.RegistryKey = RegKey.OpenSubKey(sRegKey)

            sRegKey = regApp.GetValue("LOADER")
            ' GetValue returns Nothing for a missing value, which the test after the Try block
            ' handles.
            regbuf = regApp.GetValue("LOADER")
            regApp.Close()
        Catch
            ' Any failure during the registry lookup ends up here; the message is printed on the
            ' command line and no load is attempted.
            oUtil.Prompt(vbCrLf & "レジストリの取得に失敗しました.")
            Return
        End Try
        ' A missing value and an empty value both skip LoadArx, so the command goes on without the
        ' module.
        If regbuf IsNot Nothing Then
            If regbuf = "" Then
            Else
                ocadapp.LoadArx(regbuf)
            End If
        End If

    End Sub

    Private Sub MenuCheck(ByVal isCheck As Boolean)
        ' Sets the check mark of one submenu item, found by exact caption (including the &
        ' accelerator markers) under a top-level menu that is also found by caption.
        Dim ocadapp As Autodesk.AutoCAD.Interop.AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication

        On Error Resume Next
        Dim pop As Autodesk.AutoCAD.Interop.AcadPopupMenuItem
        Dim oMenu As Autodesk.AutoCAD.Interop.AcadPopupMenu = ocadapp.MenuBar.Item("Jツール(&J)")
        ' MenuBar.Item raises an error when no such top menu exists; the error is cleared and the
        ' sub returns without changing anything.
        If Err.Number Then Err.Clear() : Exit Sub
        On Error GoTo 0

        Dim main As Autodesk.AutoCAD.Interop.AcadPopupMenuItem = Nothing
        ' Only the first item with a matching caption is used.
        For Each pop In oMenu
            If pop.Caption = "横断図寸法(&C)" Then
                main = pop : Exit For
            End If
        Next
        Dim sub0 As Autodesk.AutoCAD.Interop.AcadPopupMenuItem = Nothing
        For Each pop In main.SubMenu
            If pop.Caption = "スタイル有効(&E)" Then
                sub0 = pop : Exit For
            End If
        Next
        ' When no submenu item has the expected caption, sub0 stays Nothing and no check state is
        ' changed.
        If Not sub0 Is Nothing Then sub0.Check = isCheck

    End Sub

    <Autodesk.AutoCAD.Runtime.CommandMethod("AECCJPSECTIONDIMLAYOUT")> _
Public Sub AECCJPDIMLAYOUTSHOW()

        ' oacaddb, ocadapp and oed are fetched but the command only works with the form.
        Dim oacaddb As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Dim ocadapp As Autodesk.AutoCAD.Interop.AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        Dim oed As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor

        ' A form that is already open is left as it is, so repeating the command does not open a
        ' second copy.
        If pofrm.Visible = True Then
        Else
            ' At least one of the five options must be selected; when none is, the first option
            ' becomes the default.
            If pofrm.spopt1.Checked = False And pofrm.spopt2.Checked = False And pofrm.spopt3.Checked = False And pofrm.spopt4.Checked = False And pofrm.spopt5.Checked = False Then
                pofrm.spopt1.Checked = True
            End If
            ' TopMost keeps the modeless form above the AutoCAD window while the user works in the
            ' drawing.
            pofrm.TopMost = True
            ' The form is shown modeless with the main window as its owner, so the command returns
            ' right away and the form stays open.
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(Autodesk.AutoCAD.ApplicationServices.Application.MainWindow.Handle, pofrm)
        End If

    End Sub

    <Autodesk.AutoCAD.Runtime.CommandMethod("AECCJPSECTIONDIMSTYLEOVERWRITE")> _
Public Sub AECCJPSTYLEOVERWRITE()

        Dim oapp As Autodesk.AutoCAD.Interop.AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        ' The module must be loaded before the form is used; loadCustomDraw prints a message and
        ' returns if the registry lookup fails.
        If existArx("AeccJpSectionDim.arx") = False Then
            Call loadCustomDraw()
        End If

        Dim oacaddb As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Dim ocadapp As Autodesk.AutoCAD.Interop.AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        Dim oed As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor

        If pofrm1.Visible = True Then
        Else

            ' The corridor list is rebuilt on every showing so that it reflects the corridors in
            ' the current drawing.
            Call combCorridors(pofrm1.ComboBox1)

            pofrm1.TopMost = True
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModelessDialog(Autodesk.AutoCAD.ApplicationServices.Application.MainWindow.Handle, pofrm1)
        End If

    End Sub

    ''' <summary>
    ''' Returns True when element 1 of ptval can be read; any error (e.g. ptval is Nothing or has
    ''' too few elements) is cleared and gives False.
    ''' </summary>
    Function checkpt(ByVal ptval) As Boolean

        Err.Clear()
        On Error Resume Next

        checkpt = True

        Dim zmval As Double = 0.0
        zmval = ptval(1)
        If Err.Number <> 0 Then
            Err.Clear()
            checkpt = False
        Else

        End If

    End Function

    <CLSCompliant(False)> _
    Sub initSSb(ByVal c3dDoc As Autodesk.AECC.Interop.UiRoadway.AeccRoadwayDocument, ByVal ssName As String, ByRef outSS As Autodesk.AutoCAD.Interop.AcadSelectionSet)

        ' Reuses the named selection set of the document or creates it, and always hands back an
        ' empty set through outSS.
        Dim ssets As Autodesk.AutoCAD.Interop.AcadSelectionSets = c3dDoc.SelectionSets

        On Error Resume Next
        ' Item raises an error when no set has this name; it is trapped here and the set is added
        ' instead.
        Dim ss As Autodesk.AutoCAD.Interop.AcadSelectionSet = ssets.Item(ssName)

        If Err.Number Then
            Err.Clear()
            ss = ssets.Add(ssName)
        End If

        ' Clearing makes sure that picks from an earlier run of the command do not carry over.
        ss.Clear()
        On Error GoTo 0

        outSS = ss

    End Sub

    ''' <summary>
    ''' Sorts a ascending and swaps b in the same positions, so b(k) stays paired with a(k); b must
    ''' be at least as long as a. Example: a={3,1,2}, b={"x","y","z"} ends as a={1,2,3},
    ''' b={"y","z","x"}; the third pass makes no swap and exits early.
    ''' </summary>
    Sub BubbleSort(ByRef a() As Double, ByRef b() As String)
        Dim temp As Double
        Dim temp1 As String
        Dim i, j As Integer
        Dim flag As Boolean

        For i = 0 To UBound(a)

            flag = False                         'loop will not bubble until 
            ' Each pass runs from the end down to i, which moves the smallest remaining value into
            ' position i.
            For j = UBound(a) - 1 To i Step -1      'it is told to do so
                If a(j + 1) < a(j) Then
                    temp = a(j + 1)
                    a(j + 1) = a(j)
                    a(j) = temp

                    temp1 = b(j + 1)
                    b(j + 1) = b(j)
                    b(j) = temp1

                    flag = True
                End If
            Next

            ' if flag=false, we are done
            If flag = False Then Exit For
        Next i
    End Sub

    <Autodesk.AutoCAD.Runtime.CommandMethod("AECCJPSECTIONSLOPELENGTHTBL")> _
    Public Sub AECCJPSECTIONSLOPELENGTHTBL()

        Dim oed As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        Dim acadapp As Autodesk.AutoCAD.Interop.AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        ' The Civil 3D roadway COM application is obtained by ProgID; its document supplies
        ' selection sets, corridors and point input.
        Dim aeccApp As Autodesk.AECC.Interop.UiRoadway.AeccRoadwayApplication = acadapp.GetInterfaceObject("AeccXUiRoadway.AeccRoadwayApplication.7.0")

        Dim aeccDoc As Autodesk.AECC.Interop.UiRoadway.AeccRoadwayDocument = aeccApp.ActiveDocument
        Dim acaddoca As Autodesk.AutoCAD.Interop.AcadDocument = acadapp.ActiveDocument
        Dim oms As Autodesk.AutoCAD.Interop.Common.AcadModelSpace = acaddoca.ModelSpace
        Dim omst As Autodesk.AutoCAD.Interop.Common.AcadModelSpace = acaddoca.ModelSpace

        Dim odTable As Autodesk.AutoCAD.Interop.Common.AcadTable

        Dim objSS As Autodesk.AutoCAD.Interop.AcadSelectionSet = Nothing

        ' Group code 0 filters by entity type, so only section view objects can be picked on
        ' screen.
        Dim sGroupCode(0) As Short
        Dim sdataValue(0) As Object
        Err.Clear()
        sGroupCode(0) = 0
        sdataValue(0) = "AECC_GRAPH_SECTION_VIEW"

        Call initSSb(aeccDoc, "SecView", objSS)

        objSS.SelectOnScreen(sGroupCode, sdataValue)

        ' When nothing is picked, the command ends before asking for a point.
        If objSS.Count <= 0 Then Exit Sub

        Dim oStations() As Double = Nothing
        Dim oCorr() As String = Nothing

        Dim oPoint As Object
        Dim dStation As Double
        Dim oSect As Autodesk.AECC.Interop.Land.AeccSectionView
        Dim oTexVal As Double
        Dim oTexScale As Double
        Dim nTag As Long = 0
        ' From here errors are trapped, and the check after reading the xdata decides whether to
        ' abort.
        On Error Resume Next

        For Each oSect In objSS
            ' The two arrays grow by one slot per picked view, with nTag as the shared index.
            ReDim Preserve oStations(0 To nTag)
            ReDim Preserve oCorr(0 To nTag)

            dStation = 0
            dStation = oSect.Parent.Station

            Dim bXDataType() As Short = Nothing
            Dim vXDataValue() As Object = Nothing
            ' Element 0 of the returned xdata is the application name, so element 1 is taken as
            ' the corridor handle that HandleToObject resolves later.
            oSect.GetXData("AeccJpSectionView", bXDataType, vXDataValue)

            oStations(nTag) = dStation
            oCorr(nTag) = vXDataValue(1)

            ' Any error for one view, such as a view without this xdata, aborts the whole command
            ' and no table is made.
            If Err.Number Then
                Err.Clear()
                Exit Sub
            End If

            nTag = nTag + 1
        Next

        ' Rows come out in ascending station order, and each corridor handle moves with its
        ' station.
        Call BubbleSort(oStations, oCorr)

        Dim nIndex As Long
        Dim nIdx As Long
        Err.Clear()

        On Error Resume Next
        ' Cancelling the point prompt raises an error, which ends the command here.
        oPoint = aeccDoc.Utility.GetPoint(, "挿入位置>")
        If Err.Number Then Exit Sub
        If Not checkpt(oPoint) Then Exit Sub

        ' An error while the table is being set up jumps to EndSub, which ends the command.
        On Error GoTo EndSub

        odTable = Nothing

        oTexVal = aeccDoc.GetVariable("DIMTXT")
        oTexScale = aeccDoc.GetVariable("DIMSCALE")

        If UBound(oStations) >= 0 Then
            Dim oDictionaries As Autodesk.AutoCAD.Interop.Common.AcadDictionaries = acaddoca.Database.Dictionaries
            ' The table style is looked up by the current CTABLESTYLE name in the acad_tablestyle
            ' dictionary.
            Dim oTabStyles As Autodesk.AutoCAD.Interop.Common.AcadDictionary = oDictionaries.Item("acad_tablestyle")
            Dim sTabStyleName As Object = aeccDoc.GetVariable("CTABLESTYLE")
            Dim oTabStyle As Autodesk.AutoCAD.Interop.Common.AcadTableStyle = oTabStyles.Item(sTabStyleName)

            ' Rows are the station count plus 3: row 0 holds the title, row 1 the headers, and
            ' rows 2 onward the data, so 4 stations give 6 rows. Row height is 1.5 times and
            ' column width 5 times the title text height.
            odTable = omst.AddTable(oPoint, UBound(oStations) + 3, 3, oTabStyle.GetTextHeight(Autodesk.AutoCAD.Interop.Common.AcRowType.acTitleRow) * 1.5, oTabStyle.GetTextHeight(Autodesk.AutoCAD.Interop.Common.AcRowType.acTitleRow) * 5)
            odTable.StyleName = sTabStyleName
            odTable.SetText(0, 0, "法長一覧表")
            odTable.SetText(1, 0, "Sta")

            odTable.SetText(1, 1, "左")
            odTable.SetText(1, 2, "右")

        End If

        ' Errors no longer abort from here on; a failing call is skipped and the loop goes on with
        ' whatever values are currently set.
        On Error Resume Next

        Dim ollStaOffElev As Object

        For nIndex = 0 To UBound(oStations)
            ' Only the first baseline of the corridor is used.
            Dim oCorrI As Autodesk.AECC.Interop.Roadway.AeccCorridor = aeccDoc.HandleToObject(oCorr(nIndex))
            Dim ollsLine As Autodesk.AECC.Interop.Roadway.AeccBaseline = oCorrI.Baselines.Item(0)

            Dim odValA As Object = ollsLine.GetSortedStations()
            Dim ldstnRfB As Double = oStations(nIndex)
            ' The section station is snapped to a baseline station within 1e-6, so that
            ' AppliedAssembly gets the exact stored value; e.g. 100.0000004 becomes 100.0. With no
            ' match, the section station is used as is.
            For nIdx = 0 To UBound(odValA)
                Dim ldstnRf As Double = odValA(nIdx)
                If Math.Abs(ldstnRf - ldstnRfB) <= 0.000001 Then
                    ldstnRfB = ldstnRf
                    Exit For
                End If
            Next

            Dim lAssmebly As Autodesk.AECC.Interop.Roadway.AeccAppliedAssembly = ollsLine.AppliedAssembly(ldstnRfB)
            Dim lAssmebly1 As Autodesk.AECC.Interop.Roadway.AeccAppliedSubassemblies = lAssmebly.AppliedSubassemblies
            ' The left and right totals start at zero for each station row.
            Dim odLeftLen As Double = 0.0
            Dim ldRightLen As Double = 0.0

            Dim lsCorridorCodeB As String
            ' The b-suffixed values hold the offset and elevation of the last slope start point,
            ' and the plain ones hold those of the current point; element 1 is the offset and
            ' element 2 the elevation.
            Dim ldCF, ldCFb, ldLF, ldLFb As Double

            For Each ppt As Autodesk.AECC.Interop.Roadway.AeccAppliedSubassembly In lAssmebly1

                Dim lCPnts As Autodesk.AECC.Interop.Roadway.AeccCalculatedPoints = ppt.CalculatedPoints

                lsCorridorCodeB = ""
                ' State resets for each subassembly, so a segment never joins points from two
                ' different subassemblies.
                ldLFb = 0.0 : ldCFb = 0.0
                For Each oPnt As Autodesk.AECC.Interop.Roadway.AeccCalculatedPoint In lCPnts

                    Dim oCodes As Autodesk.AECC.Interop.Roadway.AeccCorridorCodes = oPnt.CorridorCodes

                    ' Every code of every point is tested, so a point that carries several codes
                    ' can update the state more than once.
                    For Each olscorridorcode As String In oCodes
                        If olscorridorcode = "Hinge_Fill" Or _
                            olscorridorcode = "Hinge_Cut" Or _
                            olscorridorcode = "法面開始ポイント_盛土" Or _
                            olscorridorcode = "法面開始ポイント_切土" Then

                            ' A hinge point starts a slope; its position becomes the start of the
                            ' next segment.
                            lsCorridorCodeB = olscorridorcode
                            ollStaOffElev = oPnt.GetStationOffsetElevationToBaseline
                            ldLFb = ollStaOffElev(1) : ldCFb = ollStaOffElev(2)

                        ElseIf olscorridorcode = "Bench_In_Fill" Or _
                                olscorridorcode = "Bench_In_Cut" Or _
                                olscorridorcode = "小段_内側_盛土" Or _
                                olscorridorcode = "小段_内側_切土" Or _
                                olscorridorcode = "Bench_In" Or _
                                olscorridorcode = "小段_内側" Then
                            ' An inner bench point ends a slope that began at a hinge or at an
                            ' outer bench point. Its length is sqrt(dOffset²+dElev²): start
                            ' (−5,10) to end (−8,8) adds sqrt(9+4)=3.606.
                            ollStaOffElev = oPnt.GetStationOffsetElevationToBaseline
                            ldLF = ollStaOffElev(1) : ldCF = ollStaOffElev(2)

                            If lsCorridorCodeB = "Hinge_Fill" Or _
                            lsCorridorCodeB = "Hinge_Cut" Or _
                            lsCorridorCodeB = "法面開始ポイント_盛土" Or _
                            lsCorridorCodeB = "法面開始ポイント_切土" Then
                                ' The side comes from the sign of the segment's start offset: a
                                ' negative offset goes to the left column, zero or positive to the
                                ' right.
                                If ldLFb < 0.0 Then
                                    odLeftLen = odLeftLen + Math.Sqrt((ldLF - ldLFb) * (ldLF - ldLFb) + (ldCF - ldCFb) * (ldCF - ldCFb))
                                Else
                                    ldRightLen = ldRightLen + Math.Sqrt((ldLF - ldLFb) * (ldLF - ldLFb) + (ldCF - ldCFb) * (ldCF - ldCFb))
                                End If
                                'bench_1out
                            ElseIf lsCorridorCodeB = "Bench_Out_Fill" Or _
                            lsCorridorCodeB = "Bench_Out_Cut" Or _
                            lsCorridorCodeB = "小段_外側_盛土" Or _
                            lsCorridorCodeB = "小段_外側_切土" Or _
                            lsCorridorCodeB = "Bench_Out" Or _
                            lsCorridorCodeB = "小段_外側" Then
                                If ldLFb < 0.0 Then
                                    odLeftLen = odLeftLen + Math.Sqrt((ldLF - ldLFb) * (ldLF - ldLFb) + (ldCF - ldCFb) * (ldCF - ldCFb))
                                Else
                                    ldRightLen = ldRightLen + Math.Sqrt((ldLF - ldLFb) * (ldLF - ldLFb) + (ldCF - ldCFb) * (ldCF - ldCFb))
                                End If
                            End If

                            lsCorridorCodeB = olscorridorcode
                            ' The inner bench point is kept only as the previous code; the outer
                            ' bench point that follows replaces the start, so the bench width is
                            ' not counted.
                            ldLFb = ldLF : ldCFb = ldCF 'store prev

                        ElseIf olscorridorcode = "Bench_Out_Fill" Or _
                            olscorridorcode = "Bench_Out_Cut" Or _
                            olscorridorcode = "小段_外側_盛土" Or _
                            olscorridorcode = "小段_外側_切土" Or _
                            olscorridorcode = "Bench_Out" Or _
                            olscorridorcode = "小段_外側" Then
                            ' An outer bench point that follows an inner one starts the next slope
                            ' segment at its own position.
                            If lsCorridorCodeB = "Bench_In_Fill" Or _
                                lsCorridorCodeB = "Bench_In_Cut" Or _
                                lsCorridorCodeB = "小段_内側_盛土" Or _
                                lsCorridorCodeB = "小段_内側_切土" Or _
                                lsCorridorCodeB = "Bench_In" Or _
                                lsCorridorCodeB = "小段_内側" Then
                                lsCorridorCodeB = olscorridorcode
                                ollStaOffElev = oPnt.GetStationOffsetElevationToBaseline
                                ldLFb = ollStaOffElev(1) : ldCFb = ollStaOffElev(2)
                            End If
                            ' The code is recorded even without a preceding inner bench point, and
                            ' in that case the start coordinates stay as they were.
                            lsCorridorCodeB = olscorridorcode

                        ElseIf olscorridorcode = "RW_In" Or _
                            olscorridorcode = "擁壁_内側" Then
                            ' A retaining wall inner point ends a segment only when that segment
                            ' started at a fill hinge or fill outer bench point.
                            ollStaOffElev = oPnt.GetStationOffsetElevationToBaseline
                            ldLF = ollStaOffElev(1) : ldCF = ollStaOffElev(2)

                            If lsCorridorCodeB = "Hinge_Fill" Or _
                                lsCorridorCodeB = "法面開始ポイント_盛土" Then
                                If ldLFb < 0.0 Then
                                    odLeftLen = odLeftLen + Math.Sqrt((ldLF - ldLFb) * (ldLF - ldLFb) + (ldCF - ldCFb) * (ldCF - ldCFb))
                                Else
                                    ldRightLen = ldRightLen + Math.Sqrt((ldLF - ldLFb) * (ldLF - ldLFb) + (ldCF - ldCFb) * (ldCF - ldCFb))
                                End If
                                'bench_1in
                            ElseIf lsCorridorCodeB = "Bench_Out_Fill" Or _
                                   lsCorridorCodeB = "小段_外側_盛土" Then
                                If ldLFb < 0.0 Then
                                    odLeftLen = odLeftLen + Math.Sqrt((ldLF - ldLFb) * (ldLF - ldLFb) + (ldCF - ldCFb) * (ldCF - ldCFb))
                                Else
                                    ldRightLen = ldRightLen + Math.Sqrt((ldLF - ldLFb) * (ldLF - ldLFb) + (ldCF - ldCFb) * (ldCF - ldCFb))
                                End If
                            End If
                            lsCorridorCodeB = olscorridorcode
                            ldLFb = ldLF : ldCFb = ldCF

                        ElseIf olscorridorcode = "Daylight_Fill" Or _
                        olscorridorcode = "Daylight_Cut" Or _
                        olscorridorcode = "法面_盛土" Or _
                        olscorridorcode = "法面_切土" Then
                            'bench_1in
                            If lsCorridorCodeB = "Bench_Out_Fill" Or lsCorridorCodeB = "Bench_Out_Cut" Or _
                                lsCorridorCodeB = "小段_外側_盛土" Or _
                                lsCorridorCodeB = "小段_外側_切土" Or _
                                lsCorridorCodeB = "Bench_Out" Or _
                                lsCorridorCodeB = "小段_外側" Then
                                ' A daylight point ends the last slope segment, measured from an
                                ' outer bench point or directly from the hinge.
                                ollStaOffElev = oPnt.GetStationOffsetElevationToBaseline
                                ldLF = ollStaOffElev(1) : ldCF = ollStaOffElev(2)
                                If ldLFb < 0.0 Then
                                    odLeftLen = odLeftLen + Math.Sqrt((ldLF - ldLFb) * (ldLF - ldLFb) + (ldCF - ldCFb) * (ldCF - ldCFb))
                                Else
                                    ldRightLen = ldRightLen + Math.Sqrt((ldLF - ldLFb) * (ldLF - ldLFb) + (ldCF - ldCFb) * (ldCF - ldCFb))
                                End If
                            ElseIf lsCorridorCodeB = "Hinge_Fill" Or _
                            lsCorridorCodeB = "Hinge_Cut" Or _
                            lsCorridorCodeB = "法面開始ポイント_盛土" Or _
                            lsCorridorCodeB = "法面開始ポイント_切土" Then
                                ollStaOffElev = oPnt.GetStationOffsetElevationToBaseline
                                ldLF = ollStaOffElev(1) : ldCF = ollStaOffElev(2)
                                If ldLFb < 0.0 Then
                                    odLeftLen = odLeftLen + Math.Sqrt((ldLF - ldLFb) * (ldLF - ldLFb) + (ldCF - ldCFb) * (ldCF - ldCFb))
                                Else
                                    ldRightLen = ldRightLen + Math.Sqrt((ldLF - ldLFb) * (ldLF - ldLFb) + (ldCF - ldCFb) * (ldCF - ldCFb))
                                End If
                            End If
                            ' After a daylight point no segment is open, so later points add
                            ' nothing until another hinge appears.
                            lsCorridorCodeB = olscorridorcode

                        End If

                    Next
                Next

            Next

            ' Values are rounded to 3 decimals before being written, e.g. 12.34567 becomes
            ' "12.346".
            odTable.SetText(nIndex + 2, 0, CStr(Math.Round(oStations(nIndex), 3)))
            odTable.SetText(nIndex + 2, 1, CStr(Math.Round(odLeftLen, 3)))
            odTable.SetText(nIndex + 2, 2, CStr(Math.Round(ldRightLen, 3)))

        Next 'cal loop

        ' The table graphics are rebuilt once, after all the cells are filled.
        odTable.RecomputeTableBlock(True)

' Target of the On Error GoTo above; the command ends without a table.
EndSub:

    End Sub

    'Dimension style name
    Public Sub combDimStyls(ByVal inCombo As ComboBox)

        ' Lists the dimension style names of the active document in inCombo and tries to keep the
        ' name that was shown before.
        Dim oacadapp As Autodesk.AutoCAD.Interop.AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        Dim oaeccApp As Autodesk.AECC.Interop.UiRoadway.AeccRoadwayApplication = DirectCast(oacadapp.GetInterfaceObject("AeccXUiRoadway.AeccRoadwayApplication.7.0"), Autodesk.AECC.Interop.UiRoadway.AeccRoadwayApplication)

        Dim oaeccDoc As Autodesk.AutoCAD.Interop.AcadDocument = oacadapp.ActiveDocument

        Dim oed As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        Dim ssName As String
        ssName = ""
        ' The current text is saved before the items are cleared, so it can be selected again
        ' afterwards.
        If inCombo.Text <> "" Then
            ssName = inCombo.Text
        End If
        inCombo.Items.Clear()

        On Error Resume Next

        ' If reading DimStyles fails, the list is left empty and the error mode is reset before
        ' returning.
        If IsNothing(oaeccDoc.DimStyles) Then
            Err.Clear()
            On Error GoTo 0
            Exit Sub
        End If
        On Error GoTo 0

        Dim i As Long = 0
        With oaeccDoc.DimStyles
            For i = 0 To .Count - 1
                inCombo.Items.Add(.Item(i).Name)
            Next
        End With
        ' When no name was shown before, the first style is selected.
        If ssName <> "" Then
            inCombo.SelectedItem = ssName
        Else
            inCombo.SelectedIndex = 0
        End If

    End Sub
    'Corridors
    Public Sub combCorridors(ByVal inCombo As ComboBox)

        ' Lists the corridor names and keeps the earlier choice when it still exists; otherwise
        ' the first corridor is selected.
        Dim oacadapp As Autodesk.AutoCAD.Interop.AcadApplication = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        Dim oaeccApp As Autodesk.AECC.Interop.UiRoadway.AeccRoadwayApplication = DirectCast(oacadapp.GetInterfaceObject("AeccXUiRoadway.AeccRoadwayApplication.7.0"), Autodesk.AECC.Interop.UiRoadway.AeccRoadwayApplication)

        Dim oaeccCors As Autodesk.AECC.Interop.Roadway.AeccCorridors
        Dim oaeccDoc As Autodesk.AECC.Interop.UiRoadway.AeccRoadwayDocument = oaeccApp.ActiveDocument
        Dim oed As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        Dim acnt As Long
        Dim sSSname As String
        ' An error while reading Corridors leaves an empty list, and the sub returns at once.
        On Error Resume Next
        oaeccCors = oaeccDoc.Corridors
        If Err.Number <> 0 Then
            Err.Clear()
            On Error GoTo 0
            inCombo.Items.Clear()
            Exit Sub
        End If
        On Error GoTo 0
        If IsNothing(oaeccCors) Then
            inCombo.Items.Clear()
            Exit Sub
        End If
        acnt = oaeccCors.Count()

        sSSname = ""
        ' The current text is read before Clear, since the earlier choice is needed after the
        ' refill.
        If inCombo.Text <> "" Then
            sSSname = inCombo.Text
        End If
        inCombo.Items.Clear()

        For Each oaeccCor As Autodesk.AECC.Interop.Roadway.AeccCorridor In oaeccCors

            inCombo.Items.Add(oaeccCor.Name)

        Next
        ' With no corridor in the drawing, the list stays empty and nothing is selected.
        If inCombo.Items.Count = 0 Then Exit Sub
        Dim nIndex As Integer = 0
        If sSSname <> "" Then
            ' FindStringExact ignores case and returns -1 for a name that no longer exists, which
            ' falls back to index 0.
            nIndex = inCombo.FindStringExact(sSSname)
            If nIndex < 0 Then
                nIndex = 0
            End If

            inCombo.SelectedIndex = nIndex

        Else
            inCombo.SelectedIndex = 0
        End If

    End Sub

End Class
