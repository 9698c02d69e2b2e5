Imports System.IO
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.Gis.Map.Platform
Imports Xunit

''' <summary>
''' GBoringPublish and the boring context menu, on the map that GBoringConv connects from the
''' example delivery folder. A boring is selected by the handle of its feature's entity (B-1 is
''' feature 1, B-2 feature 2); the menu's items are numbered as CONTEXTMENU lists them.
''' </summary>
Public Class BoringMenuTests
    ''' <summary>
    ''' Each test gets its own instance, so this helper is fresh per test; it supplies the
    ''' UpdateAndConnect and CreateAndAdd step sequences that connect the example delivery before a
    ''' test's own dialog steps run.
    ''' </summary>
    Private ReadOnly Conv As New GBoringConvTests()

    ''' <summary>The handle of a boring feature's entity in the drawing.</summary>
    Private Shared Function Boring(id As Integer) As String
        ' Scans every FeatureEntity in the working drawing for the one on the boring layer whose
        ' FeatureId is the number as text. Single throws when none or several match, so this only
        ' works once the map is connected.
        Return HostApplicationServices.WorkingDatabase.Objects.OfType(Of FeatureEntity)().
            Single(Function(e) e.LayerName = "ボーリング情報_FDO_1" AndAlso e.FeatureId = CStr(id)).HandleText
    End Function

    ''' <summary>Connects the example, then types the lines made from the handles of B-1 and B-2.</summary>
    Private Function Run(drawing As String, lines As Func(Of String, String, String()), ParamArray steps() As DialogStep) As HostRun
        ' The handles are looked up inside the Dialog1 step's lambda, that is, only when the
        ' dialog appears after connection. Looking them up here, before the run starts, would find
        ' no feature entities. The caller's steps follow that first Dialog1 step in the order
        ' given.
        Return HostRun.Run(drawing, GBoringConvTests.Plugin, {"ADESETCRDSYS", "JGD2K-09-7P", "GBoringConv"},
                           Conv.UpdateAndConnect({New DialogStep("Dialog1", Sub(f) HostRun.Type(lines(Boring(1), Boring(2))))}.Concat(steps).ToArray()))
    End Function

    ''' <summary>Reads every row of a form's grid and closes the form.</summary>
    Private Shared Function Grid(form As String, name As String, into As List(Of String())) As DialogStep
        ' The returned step can be queued for a form or have its Action called directly, as the
        ' reports test does. Closing the form is what lets the host go on to the next command.
        Return New DialogStep(form, Sub(f)
                                        Dim view = HostRun.Find(Of DataGridView)(f, name)
                                        ' An empty grid adds nothing, so a caller sees zero rows
                                        ' rather than an error.
                                        For i = 0 To view.RowCount - 1
                                            into.Add(GBoringConvTests.Row(view, i))
                                        Next
                                        f.Close()
                                    End Sub)
    End Function

    ''' <summary>Double-clicks the first cell of a grid's row.</summary>
    Private Shared Sub DoubleClick(view As DataGridView, row As Integer)
        ' OnCellDoubleClick is protected, so it is reached through reflection. It raises
        ' CellDoubleClick for column 0 of the given row as a user's double-click would, with no
        ' mouse or visible window.
        view.GetType().GetMethod("OnCellDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(view, {New DataGridViewCellEventArgs(0, row)})
    End Sub

    <Fact>
    Public Sub PublishWritesAPlacemarkPerBoring()
        ' A fresh GUID name keeps runs from reading a KML left by an earlier one.
        Dim kml = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".kml")
        Dim opening As New List(Of String)
        ' The run uses no drawing file. The steps type the publish command, answer the save dialog
        ' with the host's form of the temp path, then catch the one message that follows.
        Dim run = HostRun.Run(Nothing, GBoringConvTests.Plugin, {"ADESETCRDSYS", "JGD2K-09-7P", "GBoringConv"},
                              Conv.UpdateAndConnect(New DialogStep("Dialog1", Sub(f) HostRun.Type("GBoringPublish")),
                                                    New DialogStep("DialogForm", Sub(f) HostRun.ChooseFile(f, GBoringConvTests.HostPath(kml))),
                                                    GBoringConvTests.Message(opening)))
        Assert.Contains("KMLファイル " & GBoringConvTests.HostPath(kml) & " を作成しました。", run.Output)
        ' Placemarks are looked up in the KML 2.1 namespace; elements in any other namespace would
        ' not match and the list would be empty.
        Dim placemarks = XDocument.Load(kml).Descendants("{http://earth.google.com/kml/2.1}Placemark").ToList()
        Assert.Equal({"B-1", "B-2"}, placemarks.Select(Function(p) p.Elements().First().Value))
        ' XElement.Value joins all descendant text, so the link inside the first placemark's
        ' description is found without parsing its HTML.
        Assert.Contains("<a href=""" & GBoringConvTests.Delivery & "BORING\LOG\BRL0001.PDF""", placemarks(0).Value)
        ' Degrees as delivered, whatever the datum: longitude, latitude.
        Assert.Equal({"139.637638888889,35.6556388888889", "139.667222222222,35.6361111111111"}, placemarks.Select(Function(p) p.Descendants().Single(Function(e) e.Name.LocalName = "coordinates").Value))
        ' After writing, the plug-in tries to open the KML. The host cannot do this, so exactly
        ' one "cannot open" message naming the new file is expected.
        Assert.StartsWith("ファイル（" & GBoringConvTests.HostPath(kml) & ")を開くことができません。", opening.Single())
    End Sub

    <Fact>
    Public Sub CorePhotosListsTheBoringsPhotosAndOpensOne()
        Dim rows As New List(Of String()), opening As New List(Of String)
        ' On B-1, which has core photos, menu item 3 is the core photo list. Compare B-2 below,
        ' where photos are skipped and 3 is test info.
        Run(Nothing, Function(b1, b2) {"SELECT", b1, "CONTEXTMENU", "3"},
            New DialogStep("ShowListForm", Sub(f)
                                               Dim view = HostRun.Find(Of DataGridView)(f, "ListGridView")
                                               For i = 0 To view.RowCount - 1
                                                   rows.Add(GBoringConvTests.Row(view, i))
                                               Next
                                               ' The rows are read before the double-click and the
                                               ' form is closed after it. Opening the photo yields
                                               ' the message checked below.
                                               DoubleClick(view, 0)
                                               f.Close()
                                           End Sub),
            GBoringConvTests.Message(opening))
        ' Each row reads file name, then the top and bottom depths the photo covers.
        Assert.Equal({"CP010001.JPG", "0.00", "5.00"}, rows(0))
        Assert.Equal({"CP010002.JPG", "5.00", "10.00"}, rows(1))
        Assert.Equal(2, rows.Count)
        Assert.StartsWith("ファイル（" & GBoringConvTests.Delivery & "BORING\PIC\CP010001.JPG)を開くことができません。", opening.Single())
    End Sub

    <Fact>
    Public Sub CorePhotosOfATwoDiscDeliveryOpenThePhotoFromTheDiscs()
        ' Disc 1 of 2 holds the borings and their photos, disc 2 only its INDEX_D.XML.
        Dim source = HostRun.Data("delivery"), work = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        ' The relative part keeps its leading separator, so concatenating it to the disc1 folder
        ' rebuilds the same tree. For example, source\BORING\PIC\x.JPG becomes
        ' work\disc1\BORING\PIC\x.JPG.
        For Each f In Directory.GetFiles(source, "*", SearchOption.AllDirectories)
            Dim copy = Path.Combine(work, "disc1") & f.Substring(source.Length)
            Directory.CreateDirectory(Path.GetDirectoryName(copy))
            File.Copy(f, copy)
        Next
        Directory.CreateDirectory(Path.Combine(work, "disc2"))
        ' Raising the total media count to 2 makes disc 1's index claim a two-disc delivery.
        Dim index = File.ReadAllText(Path.Combine(source, "INDEX_D.XML")).Replace("<メディア総枚数>1<", "<メディア総枚数>2<")
        File.WriteAllText(Path.Combine(work, "disc1", "INDEX_D.XML"), index)
        ' Disc 2 gets the same index with its media number changed to 2, and no other files.
        File.WriteAllText(Path.Combine(work, "disc2", "INDEX_D.XML"), index.Replace("<メディア番号>1<", "<メディア番号>2<"))
        ' The trailing backslash matches the prefix form used in the plug-in's file messages, so
        ' the assertion can concatenate relative paths directly.
        Dim disc1 = GBoringConvTests.HostPath(Path.Combine(work, "disc1")) & "\", opening As New List(Of String)
        ' The list for disc 1 is created first. Button_Add adds disc 2's index, Button_Update
        ' refreshes, and the Yes answer confirms the message box before B-1's core photos are
        ' requested.
        HostRun.Run(Nothing, GBoringConvTests.Plugin, {"ADESETCRDSYS", "JGD2K-09-7P", "GBoringConv"},
                    Conv.CreateAndAdd(disc1,
                                      New DialogStep("Dialog1", Sub(f) GBoringConvTests.Click(f, "Button_Add")),
                                      New DialogStep("DialogForm", Sub(f) HostRun.ChooseFile(f, GBoringConvTests.HostPath(Path.Combine(work, "disc2", "INDEX_D.XML")))),
                                      New DialogStep("Dialog1", Sub(f) GBoringConvTests.Click(f, "Button_Update")),
                                      New DialogStep("MessageBoxForm", Sub(f) f.DialogResult = DialogResult.Yes),
                                      New DialogStep("Dialog1", Sub(f) HostRun.Type("SELECT", Boring(1), "CONTEXTMENU", "3")),
                                      New DialogStep("ShowListForm", Sub(f)
                                                                         ' Only the first photo is opened here; the rows
                                                                         ' themselves are covered by the single-disc test.
                                                                         DoubleClick(HostRun.Find(Of DataGridView)(f, "ListGridView"), 0)
                                                                         f.Close()
                                                                     End Sub),
                                      GBoringConvTests.Message(opening)))
        ' The photo is looked for in each disc's folder, not beside the first disc's list file.
        Assert.StartsWith("ファイル（" & disc1 & "BORING\PIC\CP010001.JPG,", opening.Single())
    End Sub

    <Fact>
    Public Sub TestInfoShowsEachKindOfTestOnItsTab()
        ' There is one list per tab grid, GridView0 to GridView4, in tab order.
        Dim tabs = Enumerable.Range(0, 5).Select(Function(i) New List(Of String())).ToArray()
        ' For B-1, item 4 is test info, because item 3 is taken by core photos.
        Run(Nothing, Function(b1, b2) {"SELECT", b1, "CONTEXTMENU", "4"},
            New DialogStep("TestInfoForm", Sub(f)
                                               For i = 0 To 4
                                                   Dim view = HostRun.Find(Of DataGridView)(f, "GridView" & i)
                                                   For r = 0 To view.RowCount - 1
                                                       tabs(i).Add(GBoringConvTests.Row(view, r))
                                                   Next
                                               Next
                                               f.Close()
                                           End Sub))
        ' The first tab holds one load test row of seven columns: depth, kind, then its numeric
        ' results as displayed.
        Assert.Equal({"6.50", "普通載荷", "120", "850", "14500", "16000", "21000"}, tabs(0).Single())
        Assert.Equal({"3.00", "4.00", "2.1E-04"}, tabs(1).Single())
        ' P and S waves share a tab, each row named by its kind.
        Assert.Equal({New String() {"P波試験", "0.00", "10.00", "1500"}, New String() {"S波試験", "0.00", "10.00", "210"}}, tabs(2))
        Assert.Equal({"現場密度試験", "1.00", "1.30", "1.82g/cm3"}, tabs(3).Single())
        ' The last tab is the water level: date and depth.
        Assert.Equal({"2009-10-05", "2.45"}, tabs(4).Single())
    End Sub

    <Fact>
    Public Sub TestInfoOpensWithEmptyTabsForABoringWithOnlyAWaterLevel()
        Dim counts As Integer() = Nothing, water As String() = Nothing
        ' B-2 has no core photos, so its item 3 is already test info.
        Dim run = Me.Run(Nothing, Function(b1, b2) {"SELECT", b2, "CONTEXTMENU", "3"},
                         New DialogStep("TestInfoForm", Sub(f)
                                                            ' Each grid's RowCount is taken before the form
                                                            ' closes. Any grid missing by name would fail here
                                                            ' rather than count as empty.
                                                            counts = Enumerable.Range(0, 5).Select(Function(i) HostRun.Find(Of DataGridView)(f, "GridView" & i).RowCount).ToArray()
                                                            water = GBoringConvTests.Row(HostRun.Find(Of DataGridView)(f, "GridView4"), 0)
                                                            f.Close()
                                                        End Sub))
        Assert.Equal({0, 0, 0, 0, 1}, counts)
        Assert.Equal({"2009-10-06", "1.80"}, water)
        ' QUIT in the output shows the session ran on to its end after the form with empty tabs
        ' closed.
        Assert.Contains("コマンド: QUIT", run.Output)
    End Sub

    <Fact>
    Public Sub ReportsAndOtherResultsAreListed()
        Dim reports As New List(Of String()), others As New List(Of String())
        ' Item 5 on B-2 lists reports. The form's step then asks for item 7 while B-2 is still
        ' selected.
        Run(Nothing, Function(b1, b2) {"SELECT", b2, "CONTEXTMENU", "5"},
            New DialogStep("ShowListForm", Sub(f)
                                               ' The Grid step's action is reused directly, so
                                               ' reading and closing happen before the next menu
                                               ' command is typed.
                                               Grid("ShowListForm", "ListGridView", reports).Action(f)
                                               ' The second ShowListForm, for other results, is
                                               ' handled by the separate Grid step queued after
                                               ' this one.
                                               HostRun.Type("CONTEXTMENU", "7")
                                           End Sub),
            Grid("ShowListForm", "ListGridView", others))
        Assert.Equal({"REPORT01.PDF", "見本川堤防地質調査報告書"}, reports.Single())
        Assert.Equal({"OTHR0001.PDF", "現場写真帳"}, others.Single())
    End Sub

    <Fact>
    Public Sub FileItemsOpenTheBoringsFiles()
        Dim opening As New List(Of String)
        ' Each of the six file items on B-1 tries to open one file, giving one message each. That
        ' is why the Message step is repeated six times.
        Run(Nothing, Function(b1, b2) {"SELECT", b1, "CONTEXTMENU", "1", "CONTEXTMENU", "2", "CONTEXTMENU", "5", "CONTEXTMENU", "7", "CONTEXTMENU", "9", "CONTEXTMENU", "10"},
            Enumerable.Repeat(GBoringConvTests.Message(opening), 6).ToArray())
        ' The host cannot hand a file to a program, so the plug-in names the file it tried.
        Dim tried = opening.Select(Function(m) m.Substring(0, m.IndexOf(")を開くことができません。")).Replace("ファイル（" & GBoringConvTests.Delivery, ""))
        ' The paths appear in item order: items 1, 2, 5, 7, 9 and 10.
        Assert.Equal({"BORING\LOG\BRL0001.PDF", "BORING\DRA\BRD0001.P21", "BORING\DATA\BED0001.XML", "BORING\TEST\STLIST.PDF", "\INDEX_D.XML", "BORING\BORING.XML"}, tried)
    End Sub

    <Fact>
    Public Sub MenuHidesUnlessOneBoringIsSelectedAndCorePhotosNeedPhotos()
        ' The drawing holds only an alignment with handle A0, giving a selectable object that is
        ' not a map feature.
        Dim drawing = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xml")
        File.WriteAllText(drawing, "<Drawing><Alignment handle=""A0"" name=""側道"" /></Drawing>")
        ' The menu is asked for three times: with A0, with both borings selected together, and
        ' with B-2 alone. The empty line answers the last menu without choosing an item.
        Dim run = Me.Run(drawing, Function(b1, b2) {"SELECT", "A0", "CONTEXTMENU", "SELECT", b1 & " " & b2, "CONTEXTMENU", "SELECT", b2, "CONTEXTMENU", ""})
        ' The output is split at each CONTEXTMENU echo, the text before the first is dropped, and
        ' each piece is cut at the next command prompt. Line endings are normalised to LF so the
        ' texts compare exactly.
        Dim menus = run.Output.Split({"コマンド: CONTEXTMENU"}, StringSplitOptions.None).Skip(1).Select(Function(m) m.Remove(m.IndexOf("コマンド: ")).Replace(vbCrLf, vbLf)).ToList()
        ' An alignment is no feature, and two borings are too many.
        Assert.Equal({vbLf & "選べるメニュー項目はありません。" & vbLf, vbLf & "選べるメニュー項目はありません。" & vbLf}, menus.Take(2))
        ' B-2 has no core photos.
        Assert.StartsWith(vbLf & "ボーリング詳細情報" & vbLf & "  1. 電子柱状図" & vbLf & "  2. 電子簡略柱状図" & vbLf & "  -  コア写真" & vbLf & "  3. 試験情報他" & vbLf, menus(2))
    End Sub
End Class
