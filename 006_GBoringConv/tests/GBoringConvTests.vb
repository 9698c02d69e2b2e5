Imports System.IO
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports Xunit

''' <summary>
''' GBoringConv's dialog and wizard, and GBTest, on the example delivery folder (data\delivery: two
''' borings, B-1 on JGD2000 and B-2 on the Tokyo datum, two core photos of B-1). Paths are typed in
''' the host's form, with backslashes.
''' </summary>
Public Class GBoringConvTests
    Friend Shared ReadOnly Plugin As String = GetType(GBoringConv.Com).Assembly.Location
    ''' <summary>
    ''' A fresh temporary folder for each test instance (xUnit builds a new instance per test), so
    ''' one test's SDF files and delivery copies never meet another's.
    ''' </summary>
    Private ReadOnly Work As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' Every CreateAndAdd picks this path for SDF作成, and Features reads this file, so each
    ''' assertion on an "_FDO_1" class reads from it.
    ''' </summary>
    Friend ReadOnly Sdf As String = HostPath(Path.Combine(Work, "FDO_1.sdf"))
    ''' <summary>
    ''' Ends with a backslash, so that folder &amp; "INDEX_D.XML" forms a path; the plug-in is
    ''' expected to record the folder in exactly this form (see the path and grid assertions of the
    ''' first test).
    ''' </summary>
    Friend Shared ReadOnly Delivery As String = HostPath(HostRun.Data("delivery")) & "\"

    Public Sub New()
        Directory.CreateDirectory(Work)
    End Sub

    ''' <summary>
    ''' Only swaps separators: a Windows path passes through unchanged, while "/tmp/x/FDO_1.sdf"
    ''' becomes "\tmp\x\FDO_1.sdf".
    ''' </summary>
    Friend Shared Function HostPath(unixPath As String) As String
        Return unixPath.Replace("/"c, "\"c)
    End Function

    ''' <summary>
    ''' PerformClick raises Click as a user's click would, but only when the button can be selected
    ''' (visible and enabled), so a disabled button does nothing here.
    ''' </summary>
    Friend Shared Sub Click(form As Form, button As String)
        HostRun.Find(Of Button)(form, button).PerformClick()
    End Sub

    ''' <summary>Reads a message box's text and closes it.</summary>
    Friend Shared Function Message(into As List(Of String)) As DialogStep
        ' The text is read before Close, and the list is filled while the run goes on, so callers
        ' assert on it only after HostRun.Run returns.
        Return New DialogStep("MessageBoxForm", Sub(f)
                                                    into.Add(HostRun.MessageText(f))
                                                    f.Close()
                                                End Sub)
    End Function

    ''' <summary>In Dialog1: SDF作成 with the SDF path, then 電子納品データ追加 with the folder's INDEX_D.XML.</summary>
    Friend Function CreateAndAdd(folder As String, ParamArray more() As DialogStep) As DialogStep()
        ' Fixed order: Button_Create, a file dialog answered with Sdf, Button_Add, then a file
        ' dialog answered with the folder's INDEX_D.XML. The folder must end with a separator
        ' because it is concatenated with the file name; the steps in more follow, starting again
        ' from Dialog1.
        Return New DialogStep() {
            New DialogStep("Dialog1", Sub(f) Click(f, "Button_Create")),
            New DialogStep("DialogForm", Sub(f) HostRun.ChooseFile(f, Sdf)),
            New DialogStep("Dialog1", Sub(f) Click(f, "Button_Add")),
            New DialogStep("DialogForm", Sub(f) HostRun.ChooseFile(f, folder & "INDEX_D.XML"))}.Concat(more).ToArray()
    End Function

    ''' <summary>Then SDF更新, and Yes to connecting the SDF.</summary>
    Friend Function UpdateAndConnect(ParamArray more() As DialogStep) As DialogStep()
        ' Always works on the example Delivery folder. The confirmation box is answered by setting
        ' DialogResult to Yes rather than by closing it.
        Return CreateAndAdd(Delivery, {
            New DialogStep("Dialog1", Sub(f) Click(f, "Button_Update")),
            New DialogStep("MessageBoxForm", Sub(f) f.DialogResult = DialogResult.Yes)}.Concat(more).ToArray())
    End Function

    ''' <summary>Features of a class of the SDF file, each as its values by name.</summary>
    Friend Function Features(className As String) As List(Of Dictionary(Of String, String))
        ' Single throws unless exactly one Class has that name attribute, and ToDictionary throws
        ' on two Values with the same name. Features keep the file's order, which is why the tests
        ' read borings(0) as B-1.
        Return XDocument.Load(Sdf).Descendants("Class").Single(Function(c) c.@name = className).Elements("Feature").
            Select(Function(f) f.Elements("Value").ToDictionary(Function(v) v.@name, Function(v) v.Value)).ToList()
    End Function

    ''' <summary>A grid row's cells as text.</summary>
    Friend Shared Function Row(grid As DataGridView, index As Integer) As String()
        Return grid.Rows(index).Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.Value)).ToArray()
    End Function

    ''' <summary>
    ''' ADESETCRDSYS with JGD2K-09-7P comes before GBoringConv so that the workspace has a
    ''' coordinate system; without it the update is refused (see
    ''' UpdateStopsWithoutAWorkspaceCoordinateSystem).
    ''' </summary>
    <Fact>
    Public Sub UpdateFillsTheSdfAndConnectsItToTheMap()
        Dim listed As String = Nothing, delivered As String() = Nothing, second = HostPath(Path.Combine(Work, "FDO_2.sdf"))
        Dim run = HostRun.Run(Nothing, Plugin, {"ADESETCRDSYS", "JGD2K-09-7P", "GBoringConv"},
                              UpdateAndConnect(New DialogStep("Dialog1", Sub(f)
                                                                             Click(f, "Button_Close")
                                                                             HostRun.Type("GBoringConv")
                                                                         End Sub),
                                               New DialogStep("Dialog1", Sub(f)
                                                                             ' Read while the second dialog is open, before
                                                                             ' Button_Create adds FDO_2 to it; the values are
                                                                             ' checked after the run.
                                                                             listed = CStr(HostRun.Find(Of DataGridView)(f, "DataGridView1").Rows(0).Cells(0).Value)
                                                                             delivered = Row(HostRun.Find(Of DataGridView)(f, "DataGridView2"), 0)
                                                                             Click(f, "Button_Create")
                                                                         End Sub),
                                               New DialogStep("DialogForm", Sub(f) HostRun.ChooseFile(f, second)),
                                               New DialogStep("Dialog1", Sub(f) Click(f, "Button_Update")),
                                               Message(New List(Of String))))
        ' The plug-in reports the path as it was chosen, so the expected text is built from Sdf in
        ' host form.
        Assert.Contains("SDFファイル " & Sdf & " を更新しました。", run.Output)
        ' SDF更新 after SDF作成 writes the new SDF; FDO_1 keeps its records (below).
        Assert.Contains("SDFファイル " & second & " を更新しました。", run.Output)
        Dim borings = Features("ボーリング情報_FDO_1")
        Assert.Equal({"B-1", "B-2"}, borings.Select(Function(b) b("ボーリング名")))
        Assert.Equal({"新測地系", "旧測地系"}, borings.Select(Function(b) b("測地系")))
        ' B-1 counts the two core photos and B-2 none, which matches the example delivery.
        Assert.Equal({"2", "0"}, borings.Select(Function(b) b("コア写真枚数")))
        ' Both borings point to record id 1, the only record (checked below).
        Assert.Equal({"1", "1"}, borings.Select(Function(b) b("電子納品情報ID")))
        Assert.Equal("見本川堤防地質調査業務", borings(1)("業務名称"))
        ' Plane zone IX: B-1 from JGD2000, B-2 from the Tokyo datum (some 400 m off if taken as JGD2000).
        Assert.Equal({-17719.0, -38187.0, -15336.0, -39999.0}, borings.SelectMany(Function(b) {Math.Round(Double.Parse(b("東座標"))), Math.Round(Double.Parse(b("北座標")))}))
        Dim records = Features("電子納品情報_FDO_1")
        Assert.Equal("1", records.Single()("id"))
        ' The record keeps the folder with its trailing backslash, equal to Delivery.
        Assert.Equal(Delivery, records.Single()("path"))
        Assert.Equal({"1", "1"}, {records.Single()("メディア番号"), records.Single()("メディア総枚数")})
        ' The dialog opened again lists the SDF of the map's layers and its delivery record.
        Assert.Equal("FDO_1.sdf", listed)
        ' Only the first five cells of the grid row are checked; the media cell shows 1/1 for the
        ' record's number 1 and total 1.
        Assert.Equal({"見本川堤防地質調査業務", "", "1/1", Delivery, "1"}, delivered.Take(5))
    End Sub

    <Fact>
    Public Sub GBTestSetsPlaneZoneIIAndWritesTheProduct()
        ' The empty string answers ADESETCRDSYS, so the command only reports the coordinate system
        ' that GBTest left.
        Dim run = HostRun.Run(Nothing, Plugin, {"GBTest", "ADESETCRDSYS", ""})
        ' The four lines GBTest prints must appear one after another, joined by CRLF.
        Assert.Contains("Civil 3D" & vbCrLf & "Software\Autodesk\AutoCAD\R18.0\ACAD-8000:411" & vbCrLf & "R18.0" & vbCrLf & "ACAD-8000:411", run.Output)
        Assert.Contains("現在の座標系: JGD2K-02-7P", run.Output)
    End Sub

    ''' <summary>A copy of the example's INDEX_D.XML in a folder of the run, with one text replaced.</summary>
    Private Function IndexWith(folder As String, text As String, replacement As String) As String
        ' Only INDEX_D.XML is copied. Tests that need BORING.XML in the folder copy it with
        ' DeliveryFileWith, and a folder without it stands for a delivery with no borings. The
        ' result ends with a backslash, ready for CreateAndAdd.
        DeliveryFileWith(folder, "INDEX_D.XML", text, replacement)
        Return HostPath(Path.Combine(Work, folder)) & "\"
    End Function

    ''' <summary>A copy of one file of the example delivery (its path in the delivery) in a folder of the run, with one text replaced.</summary>
    Private Sub DeliveryFileWith(folder As String, name As String, text As String, replacement As String)
        ' The name may include a subfolder ("BORING/BORING.XML"), so its directory is created
        ' first.
        Dim copy = Path.Combine(Work, folder, name)
        Directory.CreateDirectory(Path.GetDirectoryName(copy))
        ' Replace changes every occurrence; when the text is absent, the copy equals the example,
        ' which the cut-short test relies on.
        File.WriteAllText(copy, File.ReadAllText(HostRun.Data("delivery/" & name)).Replace(text, replacement))
    End Sub

    ''' <summary>Opens the wizard (ベースマップ設定) on a folder and acts in it.</summary>
    Private Function Wizard(folder As String, ParamArray steps() As DialogStep) As DialogStep()
        ' Btn_BMP opens the wizard from Dialog1 after the SDF is created and the folder added.
        Return CreateAndAdd(folder, {New DialogStep("Dialog1", Sub(f) Click(f, "Btn_BMP"))}.Concat(steps).ToArray())
    End Function

    <Fact>
    Public Sub AutoSettingSetsTheNearestPlaneZoneAndMetres()
        ' The drawing starts as a bare root element; its saved form is read afterwards through
        ' run.Drawing.
        Dim message As String = Nothing, drawing = Path.Combine(Work, "new.xml")
        File.WriteAllText(drawing, "<Drawing/>")
        Dim run = HostRun.Run(drawing, Plugin, {"GBoringConv"},
                              Wizard(Delivery, New DialogStep("WizardForm", Sub(f)
                                                                                Click(f, "Btn_1")
                                                                                message = HostRun.Find(Of Label)(f, "MsgLabel").Text
                                                                                ' SAVE is typed after ADESETCRDSYS so that the
                                                                                ' drawing settings written by the wizard reach the
                                                                                ' file that is checked below.
                                                                                HostRun.Type("ADESETCRDSYS", "", "SAVE")
                                                                            End Sub)))
        Assert.EndsWith("JGD2K-09-7P" & vbCrLf & "Japan Geodetic Datum 2000 (7 Parameter Transform) Plane No.09", message)
        Assert.Contains("現在の座標系: JGD2K-09-7P", run.Output)
        ' If SettingsDrawing is missing, Element gives Nothing and reading its attributes throws,
        ' failing the test.
        Dim settings = XDocument.Load(run.Drawing).Root.Element("SettingsDrawing")
        Assert.Equal({"aeccDrawingUnitsMeters", "aecc0_000", "aecc0_000", "aecc0_000"},
                     {settings.@drawingUnits, settings.@coordinatePrecision, settings.@elevationPrecision, settings.@distancePrecision})
    End Sub

    <Fact>
    Public Sub AutoSettingTakesTheZoneOfTheBoxOrNoneForAnErrorValue()
        Dim messages As New List(Of String)
        ' The same step serves both runs and adds one message each, so messages(0) comes from the
        ' first run and messages(1) from the second.
        Dim read = New DialogStep("WizardForm", Sub(f)
                                                    Click(f, "Btn_1")
                                                    messages.Add(HostRun.Find(Of Label)(f, "MsgLabel").Text)
                                                End Sub)
        ' Sapporo: nearer the origin of zone XII (142°15', 44°) than XI's or XIII's.
        Dim sapporo = IndexWith("sapporo", "<西側境界座標経度>1393700</西側境界座標経度>" & vbLf & "<東側境界座標経度>1394100</東側境界座標経度>" & vbLf & "<北側境界座標緯度>354000</北側境界座標緯度>" & vbLf & "<南側境界座標緯度>353800",
                                "<西側境界座標経度>1412000</西側境界座標経度>" & vbLf & "<東側境界座標経度>1412200</東側境界座標経度>" & vbLf & "<北側境界座標緯度>430500</北側境界座標緯度>" & vbLf & "<南側境界座標緯度>430300")
        HostRun.Run(Nothing, Plugin, {"GBoringConv"}, Wizard(sapporo, read))
        ' Only the north latitude is set to a value outside any range, and the other three bounds
        ' stay as in the example.
        Dim unknown = IndexWith("unknown", "<北側境界座標緯度>354000<", "<北側境界座標緯度>9999999<")
        ' The second run chooses the same Sdf path, so the first run's file is removed and SDF作成
        ' again starts with no file there.
        File.Delete(Sdf)
        HostRun.Run(Nothing, Plugin, {"GBoringConv"}, Wizard(unknown, read))
        Assert.EndsWith("JGD2K-12-7P" & vbCrLf & "Japan Geodetic Datum 2000 (7 Parameter Transform) Plane No.12", messages(0))
        Assert.EndsWith("領域情報がありません。［手動設定］してください。", messages(1))
    End Sub

    <Fact>
    Public Sub ManualSettingShowsTheProjectionSetByAdeSetCrdSys()
        Dim message As Label = Nothing
        Dim run = HostRun.Run(Nothing, Plugin, {"GBoringConv"},
                              Wizard(Delivery, New DialogStep("WizardForm", Sub(f)
                                                                                ' A reference to the label is kept because its text
                                                                                ' changes after Btn_2, and it is read once the run
                                                                                ' has ended.
                                                                                message = HostRun.Find(Of Label)(f, "MsgLabel")
                                                                                ' Typed before Btn_2 is clicked; the output below
                                                                                ' shows this code answering the ADESETCRDSYS prompt
                                                                                ' that follows.
                                                                                HostRun.Type("JGD2K-05-7P")
                                                                                Click(f, "Btn_2")
                                                                            End Sub)))
        ' Line endings are normalised to LF so that the expected text matches either ending. The
        ' current system is empty because ADESETCRDSYS was not run first.
        Assert.Contains("コマンド: ADESETCRDSYS" & vbLf & "現在の座標系: " & vbLf & "座標系コード: JGD2K-05-7P", run.Output.Replace(vbCrLf, vbLf))
        Assert.EndsWith("JGD2K-05-7P" & vbCrLf & "Japan Geodetic Datum 2000 (7 Parameter Transform) Plane No.05", message.Text)
    End Sub

    <Fact>
    Public Sub SettingWritesTheAreaKmlAndImportSendsImportGEData()
        Dim message As Label = Nothing, opening As New List(Of String)
        Dim run = HostRun.Run(Nothing, Plugin, {"GBoringConv"},
                              Wizard(Delivery, New DialogStep("WizardForm", Sub(f) Click(f, "Btn_4")),
                                     New DialogStep("WizardForm", Sub(f) Click(f, "Btn_2")),
                                     GBoringConvTests.Message(opening),
                                     New DialogStep("WizardForm", Sub(f)
                                                                      message = HostRun.Find(Of Label)(f, "MsgLabel")
                                                                      Click(f, "Btn_4")
                                                                      Click(f, "Btn_3")
                                                                  End Sub)))
        ' "." does not match a newline, so the capture stays within the line. Without a match,
        ' Groups(1).Value is empty and the StartsWith check below fails.
        Dim kml = Text.RegularExpressions.Regex.Match(run.Output, "KMLファイル (.*BORING_MAP\.kml) を作成しました。").Groups(1).Value
        Assert.StartsWith(HostPath(Path.GetDirectoryName(Plugin)) & "\Support\", kml)
        ' The ring: north-west, south-west, south-east, north-east, north-west (longitude first).
        Dim ring = File.ReadAllLines(kml).SkipWhile(Function(l) Not l.Contains("<coordinates>")).Skip(1).Take(5).Select(Function(l) l.Trim())
        ' 139.6166… is 139°37' and 139.6833… is 139°41'; 35.6666… is 35°40' and 35.6333… is
        ' 35°38'. These are the example's box bounds 1393700, 1394100, 354000 and 353800.
        Assert.Equal({"139.616666666667,35.6666666666667", "139.616666666667,35.6333333333333", "139.683333333333,35.6333333333333",
                      "139.683333333333,35.6666666666667", "139.616666666667,35.6666666666667"}, ring)
        ' The host cannot hand the file to a program, so the plug-in says so.
        Assert.StartsWith("ファイル（" & kml & ")を開くことができません。", opening.Single())
        Assert.Contains("コマンド: ImportGEData", run.Output)
        Assert.EndsWith("読み込みが終了しました。［終了］でダイアログを閉じてください。", message.Text)
    End Sub

    <Fact>
    Public Sub UpdateStopsWithoutAWorkspaceCoordinateSystem()
        Dim messages As New List(Of String)
        Dim run = HostRun.Run(Nothing, Plugin, {"GBoringConv"},
                              CreateAndAdd(Delivery, New DialogStep("Dialog1", Sub(f) Click(f, "Button_Update")), Message(messages)))
        ' Without ADESETCRDSYS before GBoringConv, the update is refused with this message.
        Assert.StartsWith("ワークスペースに座標系が設定されていません。", messages.Single())
        Assert.DoesNotContain("を更新しました。", run.Output)
        ' The class is present in the created SDF but holds no features; Features needs the class
        ' itself to exist.
        Assert.Empty(Features("ボーリング情報_FDO_1"))
    End Sub

    <Fact>
    Public Sub UpdateRefusesAnIncompleteMediaSet()
        Dim messages As New List(Of String)
        ' The index now claims two media while the folder is medium 1, so the set is incomplete.
        Dim disc = IndexWith("disc1", "<メディア総枚数>1<", "<メディア総枚数>2<")
        HostRun.Run(Nothing, Plugin, {"ADESETCRDSYS", "JGD2K-09-7P", "GBoringConv"},
                    CreateAndAdd(disc, New DialogStep("Dialog1", Sub(f) Click(f, "Button_Update")), Message(messages)))
        Assert.Equal("メディア枚数が不足しています。SDFファイルを更新できません。", messages.Single())
        Assert.Empty(Features("電子納品情報_FDO_1"))
    End Sub

    <Fact>
    Public Sub UpdateTakesEachFoldersOwnIndexAndEmptyElements()
        ' Folder a: no contractor and no log file for B-1; folder b: another delivery with no BORING.XML.
        Dim a = IndexWith("a", "<受注者名>見本地質株式会社</受注者名>", "<受注者名/>")
        ' Copied into a\BORING, so folder a has its own BORING.XML, with B-1's log file name
        ' emptied.
        DeliveryFileWith("a", "BORING/BORING.XML", "<電子柱状図ファイル名>BRL0001.PDF</電子柱状図ファイル名>", "<電子柱状図ファイル名/>")
        ' Every "見本" in b's index becomes "別", so b's business name and contractor differ from
        ' a's.
        Dim b = IndexWith("b", "見本", "別")
        HostRun.Run(Nothing, Plugin, {"ADESETCRDSYS", "JGD2K-09-7P", "GBoringConv"},
                    CreateAndAdd(a, New DialogStep("Dialog1", Sub(f) Click(f, "Button_Add")),
                                 New DialogStep("DialogForm", Sub(f) HostRun.ChooseFile(f, b & "INDEX_D.XML")),
                                 New DialogStep("Dialog1", Sub(f) Click(f, "Button_Update")),
                                 Message(New List(Of String))))
        Dim borings = Features("ボーリング情報_FDO_1")
        Assert.Equal({"", "BRD0001.P21"}, {borings(0)("電子柱状図ファイル名"), borings(0)("電子簡略柱状図ファイル名")})
        ' Both borings come from folder a, whose contractor is empty; folder b adds no borings
        ' because it has no BORING.XML.
        Assert.Equal({"", ""}, borings.Select(Function(x) x("受注者名")))
        Dim records = Features("電子納品情報_FDO_1")
        ' Records follow the order in which the folders were added.
        Assert.Equal({"見本川堤防地質調査業務", "別川堤防地質調査業務"}, records.Select(Function(r) r("業務名称")))
        Assert.Equal({"", "別地質株式会社"}, records.Select(Function(r) r("受注者名")))
    End Sub

    <Fact>
    Public Sub UpdateSaysWhenItFailsPartWay()
        Dim messages As New List(Of String)
        ' The example's INDEX_D.XML with a BORING.XML cut short after B-2.
        Dim cut = IndexWith("cut", "<", "<")
        ' Removing the closing root tag leaves BORING.XML unfinished after B-2, so reading it
        ' fails part way through.
        DeliveryFileWith("cut", "BORING/BORING.XML", "</地質情報管理ファイル>", "")
        Dim run = HostRun.Run(Nothing, Plugin, {"ADESETCRDSYS", "JGD2K-09-7P", "GBoringConv"},
                              CreateAndAdd(cut, New DialogStep("Dialog1", Sub(f) Click(f, "Button_Update")), Message(messages)))
        Assert.StartsWith("SDFファイルを更新できませんでした。", messages.Single())
        Assert.DoesNotContain("を更新しました。", run.Output)
    End Sub

    <Fact>
    Public Sub ConnectMakesLayersForLinesAreasAndMixedGeometry()
        Dim layers As New List(Of String)
        ' Before SDF更新 the SDF's two classes are set to other geometry kinds: lines and areas, then
        ' points or lines and all kinds.
        For Each kinds In {({"2", "4"}), ({"3", "7"})}
            Dim geometry = kinds
            ' Each pass creates the SDF again from nothing, so the second pass does not start from
            ' the first pass's file.
            File.Delete(Sdf)
            HostRun.Run(Nothing, Plugin, {"ADESETCRDSYS", "JGD2K-09-7P", "GBoringConv"},
                        CreateAndAdd(Delivery, New DialogStep("Dialog1", Sub(f)
                                                                              Dim doc = XDocument.Load(Sdf)
                                                                              ' The first two Geometry properties, in document
                                                                              ' order, get the pass's kinds; an SDF with fewer
                                                                              ' than two would throw on the index.
                                                                              Dim properties = doc.Descendants("Property").Where(Function(p) p.@type = "Geometry").ToList()
                                                                              properties(0).@geometryTypes = geometry(0)
                                                                              properties(1).@geometryTypes = geometry(1)
                                                                              ' The SDF is edited and saved after SDF作成 and the
                                                                              ' add, and before Button_Update reads it.
                                                                              doc.Save(Sdf)
                                                                              Click(f, "Button_Update")
                                                                          End Sub),
                                     New DialogStep("MessageBoxForm", Sub(f) f.DialogResult = DialogResult.Yes),
                                     New DialogStep("Dialog1", Sub(f) layers.Add(String.Join(",", Autodesk.Gis.Map.Platform.AcMapMap.GetCurrentMap().GetLayers().Select(Function(l) l.Name))))))
        Next
        Assert.Equal({"ボーリング情報_FDO_1,電子納品情報_FDO_1", "ボーリング情報_FDO_1,電子納品情報_FDO_1"}, layers)
    End Sub

    <Fact>
    Public Sub CreateTakesASixthSdfButNotOneAlreadyListed()
        Dim steps As New List(Of DialogStep), listed As String() = Nothing, messages As New List(Of String)
        For i = 1 To 7
            ' The seventh pass chooses FDO_1 again, a file already listed in the dialog.
            Dim name = HostPath(Path.Combine(Work, "FDO_" & If(i = 7, 1, i) & ".sdf"))
            steps.Add(New DialogStep("Dialog1", Sub(f)
                                                    ' Overwritten at each open of Dialog1, so the value
                                                    ' kept is the list seen just before the seventh
                                                    ' create: the six files made before it.
                                                    listed = HostRun.Find(Of DataGridView)(f, "DataGridView1").Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(0).Value)).ToArray()
                                                    Click(f, "Button_Create")
                                                End Sub))
            steps.Add(New DialogStep("DialogForm", Sub(f) HostRun.ChooseFile(f, name)))
        Next
        steps.Add(New DialogStep("MessageBoxForm", Sub(f) f.DialogResult = DialogResult.Yes))
        steps.Add(Message(messages))
        HostRun.Run(Nothing, Plugin, {"GBoringConv"}, steps.ToArray())
        Assert.Equal({"FDO_1.sdf", "FDO_2.sdf", "FDO_3.sdf", "FDO_4.sdf", "FDO_5.sdf", "FDO_6.sdf"}, listed)
        ' The sixth create wrote its file, and the seventh, on FDO_1, was refused with the single
        ' message below.
        Assert.True(File.Exists(Path.Combine(Work, "FDO_6.sdf")))
        Assert.Equal("接続中のファイルと同じファイルは作成できません。", messages.Single())
    End Sub
End Class
