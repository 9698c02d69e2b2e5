Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports Xunit

''' <summary>
''' Each test starts the plug-in in a host through HostRun.Run with a list of commands and the
''' dialog steps that answer the forms those commands open, then checks the drawing XML written by
''' SAVE, the command output, or the message boxes recorded in Messages.
''' </summary>
Public Class DmLoaderTests
    ''' <summary>
    ''' Every run loads this assembly file, the one holding dmld.dmloader, as the plug-in under
    ''' test; the about test also compares its version.
    ''' </summary>
    Private Shared ReadOnly Plugin As String = GetType(dmld.dmloader).Assembly.Location
    ''' <summary>
    ''' Altered derives temporary variants from this file, and the folder tests list the directory
    ''' that holds it.
    ''' </summary>
    Private Shared ReadOnly Sample As String = HostRun.Data("sample.dm")
    ''' <summary>What the run's message boxes said, as "caption|text".</summary>
    Private ReadOnly Messages As New List(Of String)

    ' ---- acting as the user ----

    Private Shared Function Click(formName As String, name As String) As DialogStep
        ' The step finds the button by name on the named form and presses it with PerformClick,
        ' which raises the button's Click event.
        Return New DialogStep(formName, Sub(f) HostRun.Find(Of Button)(f, name).PerformClick())
    End Function

    ''' <summary>frmDmTree's menu: ファイル(0) 選択/フォルダ選択, オプション(1) 作図/画層/-/フォルダ, 情報(2).</summary>
    Private Shared Function Menu(menuIndex As Integer, itemIndex As Integer) As DialogStep
        ' Indexes are positions, not captions: the separator counts, so Menu(1, 3) reaches フォルダ
        ' and Menu(1, 1) reaches 画層, and reordering the menu shifts every caller. f.Menu is the
        ' form's classic MainMenu.
        Return New DialogStep("frmDmTree", Sub(f) f.Menu.MenuItems(menuIndex).MenuItems(itemIndex).PerformClick())
    End Function

    ''' <summary>
    ''' This is an instance method, unlike the other step builders, because it adds to this test's
    ''' Messages; xUnit creates a new test class instance for each test, so the list starts empty
    ''' every time.
    ''' </summary>
    Private Function Message() As DialogStep
        Return New DialogStep("MessageBoxForm", Sub(f)
                                                    ' The caption|text entry is what the asserts
                                                    ' compare, either whole, as with DM読み込み|読み込み終了, or
                                                    ' by its ending, as with eKeyNotFound.
                                                    Messages.Add(f.Text & "|" & HostRun.MessageText(f))
                                                    f.Close()
                                                End Sub)
    End Function

    ''' <summary>In the open-file dialog: types the path as the file name and clicks Open.</summary>
    Private Shared Function PickFile(path As String) As DialogStep
        Return New DialogStep("DialogForm", Sub(f) HostRun.ChooseFile(f, path))
    End Function

    ''' <summary>In the folder dialog: opens My Computer, the disk holding the file system's root, then each folder of the path; OK.</summary>
    Private Shared Function PickFolder(folder As String) As DialogStep
        Return New DialogStep("DialogForm", Sub(f)
                                                ' Single makes the step fail at once if the dialog
                                                ' holds more or fewer than one tree.
                                                Dim tree = HostRun.AllControls(f).OfType(Of TreeView)().Single()
                                                ' The path is split on / only, so it must be an
                                                ' absolute path with forward slashes;
                                                ' RemoveEmptyEntries drops the empty piece before
                                                ' the leading slash, so /srv/tests/data gives srv,
                                                ' tests and data.
                                                Dim names = folder.Split({"/"c}, StringSplitOptions.RemoveEmptyEntries)
                                                ' My Computer is found by the node's displayed text
                                                ' under the tree's first root; if no such node
                                                ' exists, Single throws.
                                                Dim computer = tree.Nodes(0).Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "My Computer")
                                                computer.Expand()
                                                Dim node As TreeNode = Nothing
                                                ' Every disk is expanded so that its children are
                                                ' listed. The disk chosen is the one whose children
                                                ' include the first folder name; if several match,
                                                ' the last one wins, and if none matches, node stays
                                                ' Nothing and the walk below throws.
                                                For Each disk As TreeNode In computer.Nodes
                                                    disk.Expand()
                                                    If disk.Nodes.Cast(Of TreeNode)().Any(Function(n) n.Text = names(0)) Then node = disk
                                                Next
                                                ' The walk goes down one level per name and expands
                                                ' each node before searching it. First throws when a
                                                ' name is not listed.
                                                For Each name In names
                                                    node.Expand()
                                                    node = node.Nodes.Cast(Of TreeNode)().First(Function(n) n.Text = name)
                                                Next
                                                ' The final folder node is selected before the
                                                ' dialog's AcceptButton is pressed, so that node is
                                                ' the folder chosen.
                                                tree.SelectedNode = node
                                                DirectCast(f.AcceptButton, Button).PerformClick()
                                            End Sub)
    End Function

    ''' <summary>作図オプション: 三次元, 属性値 or 標高値, the unit (MM, CM, M) and the undefined-symbol choice (its button's name).</summary>
    Private Shared Function DrawOptions(threeD As Boolean, attribute As Boolean, unit As String, symbol As String) As DialogStep()
        ' Two steps are returned, the オプション menu click and the frmOption answer, so a caller can
        ' pass the array straight into Load's ParamArray of options.
        Return {Menu(1, 0),
                New DialogStep("frmOption", Sub(f)
                                                HostRun.Find(Of CheckBox)(f, "Chk3D").Checked = threeD
                                                HostRun.Find(Of RadioButton)(f, If(attribute, "OptZokusei", "OptZVal")).Checked = True
                                                ' The unit is appended to optZokusei, so it must be
                                                ' MM, CM or M, spelled as in those control names.
                                                HostRun.Find(Of RadioButton)(f, "optZokusei" & unit).Checked = True
                                                ' symbol is the fallback radio button's own name,
                                                ' such as opt円 or opt未挿入, as the fallback theory
                                                ' passes it.
                                                HostRun.Find(Of RadioButton)(f, symbol).Checked = True
                                                HostRun.Find(Of Button)(f, "btn設定").PerformClick()
                                            End Sub)}
    End Function

    ''' <summary>
    ''' AECCJPDMLD on the example drawing: ファイル選択 of the DM file, the option steps, then the
    ''' groups checked (all when check is Nothing), 読み込み, the closing message and 閉じる. Returns the saved drawing.
    ''' </summary>
    Private Function Load(dm As String, check As Action(Of TreeView), ParamArray options() As DialogStep) As XElement
        ' The steps follow the order in which DMLOAD shows its forms: the file choice, then any
        ' option dialogs, then the group tree, the closing message and 閉じる.
        Dim steps As New List(Of DialogStep) From {Menu(0, 0), PickFile(dm)}
        steps.AddRange(options)
        steps.Add(New DialogStep("frmDmTree", Sub(f)
                                                  Dim tree = HostRun.Find(Of TreeView)(f, "TrView")
                                                  ' Checking only the root is enough to draw every
                                                  ' group; the first test checks just the root and
                                                  ' still asserts entities from all six groups.
                                                  If check Is Nothing Then tree.Nodes(0).Checked = True Else check(tree)
                                                  HostRun.Find(Of Button)(f, "btn読込").PerformClick()
                                              End Sub))
        steps.Add(Message())
        ' Button2 is the tree form's 閉じる, and it is pressed after the closing message has been
        ' recorded.
        steps.Add(Click("frmDmTree", "Button2"))
        ' DMLOAD consumes the steps, and SAVE then writes the drawing that Drawing reads back.
        ' drawing.xml is the fixture: the Llist test shows it holds layers 0, 21 and dm建物記号 and
        ' block 352100.
        Return Drawing(HostRun.Run(HostRun.Data("drawing.xml"), Plugin, {"DMLOAD", "SAVE"}, steps.ToArray()))
    End Function

    ''' <summary>The sample DM file with its text changed (Shift_JIS), in a temporary file.</summary>
    Private Shared Function Altered(from As String, [to] As String) As String
        ' The file is read and written with the same encoding, so every character outside the
        ' replaced text stays as it was.
        Dim sjis = Encoding.GetEncoding(932)
        Dim text = File.ReadAllText(Sample, sjis)
        ' The test fails early if the sample no longer holds the text to replace, instead of
        ' quietly loading an unchanged file.
        Assert.Contains(from, text)
        ' A new GUID name for each call keeps the variants of one test run apart.
        Dim dm = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".dm")
        ' Replace changes every occurrence, so from must appear only once in the sample to alter a
        ' single field.
        File.WriteAllText(dm, text.Replace(from, [to]), sjis)
        Return dm
    End Function

    ' ---- reading the drawing ----

    Private Shared Function Drawing(run As HostRun) As XElement
        ' Every caller's command list includes SAVE, and run.Drawing names the file that SAVE
        ' wrote.
        Return XDocument.Load(run.Drawing).Root
    End Function

    ''' <summary>The model space entities (model space is handle 2) of one kind.</summary>
    Private Shared Function Model(drawing As XElement, kind As String) As List(Of XElement)
        ' Keeping only owner 2 leaves out entities owned by anything else, and an entity with no
        ' owner attribute is dropped. The option theories use drawing.Elements() directly, so they
        ' see every entity.
        Return drawing.Elements(kind).Where(Function(e) CStr(e.Attribute("owner")) = "2").ToList()
    End Function

    ''' <summary>A point as "x,y[,z]", rounded to 3 decimals.</summary>
    Private Shared Function P(point As XElement) As String
        ' Each child element is one coordinate. Parsing and printing with the invariant culture
        ' keeps dots as decimal points, and rounding to 3 places hides float noise: 12.4999999
        ' prints as 12.5 and 2000.0 prints as 2000.
        Return String.Join(",", point.Elements().Select(Function(c) Math.Round(Double.Parse(c.Value, CultureInfo.InvariantCulture), 3).ToString(CultureInfo.InvariantCulture)))
    End Function

    Private Shared Function Vertices(e As XElement) As String()
        Return e.Elements("Vertex").Select(AddressOf P).ToArray()
    End Function

    Private Shared Function Layer(e As XElement) As String
        ' An entity with no layer attribute counts as layer 0, so the asserts treat a missing
        ' layer and an explicit 0 alike.
        Return If(CStr(e.Attribute("layer")), "0")
    End Function

    Private Shared Function Names(drawing As XElement, kind As String) As String()
        ' Names stay in document order, which the layer and text style asserts compare exactly.
        Return drawing.Elements(kind).Select(Function(e) CStr(e.Attribute("name"))).ToArray()
    End Function

    ' ---- the loader (AECCJPDMLD / DMLOAD) ----

    <Fact>
    Public Sub FileLoadDrawsEachElementOnceOnItsGroupsLayer()
        Dim groups As String() = Nothing
        Dim drawing = Load(Sample, Sub(tree)
                                       groups = tree.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()
                                       tree.Nodes(0).Checked = True
                                   End Sub)
        ' Each group caption carries its element count, such as 注記(2) for the two texts. The
        ' captions are read before the root is checked.
        Assert.Equal({"道路(1)", "建物(1)", "建物記号(1)", "公共小物体(1)", "等高線(1)", "注記(2)"}, groups)
        ' The load shows only the closing message and no other box.
        Assert.Equal({"DM読み込み|読み込み終了"}, Messages)
        ' The frame closed on layer 0 at its corners; the road on layer 21, which the drawing has for
        ' its code. The file's X (north) becomes Y, its Y (east) X, in mm from the frame's corner.
        Dim lines = Model(drawing, "Polyline")
        ' There are two polylines: the closed frame first, then the road.
        Assert.Equal(2, lines.Count)
        Assert.Equal({"2000,1000", "2400,1000", "2400,1300", "2000,1300"}, Vertices(lines(0)))
        Assert.Equal("true", CStr(lines(0).Attribute("closed")))
        Assert.Equal("0", Layer(lines(0)))
        ' The road's first vertex, 2020,1010, lies 20 and 10 from the frame corner at 2000,1000;
        ' the unit code theory scales exactly this offset.
        Assert.Equal({"2020,1010", "2120,1010", "2120,1050"}, Vertices(lines(1)))
        Assert.Equal("21", Layer(lines(1)))
        ' With 三次元 and 属性値: the contour at its attribute height (mm), the building at its points' heights.
        Dim poly3d = Model(drawing, "Polyline3d")
        ' No DrawOptions step runs in this test, so these are the loader's defaults. The layers
        ' dm等高線 and dm建物 are not in the fixture, so the load adds them.
        Assert.Equal({"dm等高線", "dm建物"}, poly3d.Select(AddressOf Layer))
        ' 12.5 is the contour's attribute height. The option theory shows that CM turns it into
        ' 125 and M into 12500.
        Assert.Equal({"2100,1100,12.5", "2300,1200,12.5"}, Vertices(poly3d(0)))
        ' The heights differ from vertex to vertex, 3 and 3.5, so they come from the points
        ' themselves, not from one attribute.
        Assert.Equal({"2030,1020,3", "2050,1020,3", "2050,1040,3.5", "2030,1040,3.5"}, Vertices(poly3d(1)))
        ' The symbol whose block the drawing has; the one it lacks gets no fallback (挿入しない).
        Dim symbol = Model(drawing, "BlockReference").Single()
        ' Even in 三次元 mode the block is inserted at z 0.
        Assert.Equal({"352100", "dm建物記号", "2250,1150,0"}, {CStr(symbol.Attribute("name")), Layer(symbol), P(symbol.Element("Position"))})
        Assert.Empty(Model(drawing, "Circle"))
        ' A JIS text across (横書き, turned 30°) and an ASCII text down (縦書き, 90° more).
        Dim texts = Model(drawing, "DBText")
        Assert.Equal({"道路", "A-1"}, texts.Select(Function(t) CStr(t.Attribute("text"))))
        Assert.Equal({"横書き", "縦書き"}, texts.Select(Function(t) CStr(t.Attribute("style"))))
        Assert.Equal({"2100,1200,0", "2050,1250,0"}, texts.Select(Function(t) P(t.Element("Position"))))
        ' Rotation is stored in radians and is converted here to degrees; comparing to 3 decimal
        ' places absorbs rounding.
        Assert.Equal(30.0, CDbl(texts(0).Attribute("rotation")) * 180 / Math.PI, 3)
        Assert.Equal(90.0, CDbl(texts(1).Attribute("rotation")) * 180 / Math.PI, 3)
        ' The heights are compared as strings, so a height written as 2.0 would not match 2.
        Assert.Equal({"2.5", "2"}, texts.Select(Function(t) CStr(t.Attribute("height"))))
        Assert.True(texts.All(Function(t) Layer(t) = "dm注記"))
        ' The list starts with the fixture's three layers, followed by the layers the load added.
        ' dm未定義 is among them even though nothing is drawn on it under 挿入しない.
        Assert.Equal({"0", "21", "dm建物記号", "dm等高線", "dm建物", "dm公共小物体", "dm未定義", "dm注記"}, Names(drawing, "LayerTableRecord"))
        ' Standard is the fixture's own style; 横書き and 縦書き are added for the two text directions.
        Assert.Equal({"Standard", "横書き", "縦書き"}, Names(drawing, "TextStyleTableRecord"))
    End Sub

    <Fact>
    Public Sub OnlyCheckedGroupsAreDrawnWhenTheTreeIsScrolled()
        Dim drawing = Load(Sample, Sub(tree)
                                       tree.Nodes(0).Checked = True
                                       ' Group 5 is 注記 and group 1 is 建物, counting from the first
                                       ' test's order 道路, 建物, 建物記号, 公共小物体, 等高線, 注記.
                                       tree.Nodes(0).Nodes(5).Checked = False
                                       tree.Nodes(0).Nodes(1).Checked = False
                                       ' A 40-pixel tree with the last group on top scrolls the
                                       ' earlier, still checked groups out of view.
                                       tree.Height = 40
                                       tree.TopNode = tree.Nodes(0).Nodes(5)
                                   End Sub)
        Assert.Empty(Model(drawing, "DBText"))
        Assert.Equal({"dm等高線"}, Model(drawing, "Polyline3d").Select(AddressOf Layer))
        ' The frame and the road still appear, so checked groups that are scrolled out of view are
        ' drawn too.
        Assert.Equal(2, Model(drawing, "Polyline").Count)
    End Sub

    <Fact>
    Public Sub FolderLoadDrawsEveryCheckedDmFile()
        Dim files As String() = Nothing
        Dim progress As String = Nothing
        ' The folder path gives a tree whose children under the root are file names instead of
        ' groups.
        Dim run = HostRun.Run(HostRun.Data("drawing.xml"), Plugin, {"AECCJPDMLD", "SAVE"},
                              Menu(0, 1), PickFolder(Path.GetDirectoryName(Sample)),
                              New DialogStep("frmDmTree", Sub(f)
                                                              Dim tree = HostRun.Find(Of TreeView)(f, "TrView")
                                                              ' The names are sorted before the assert because the
                                                              ' tree's own order is not fixed here.
                                                              files = tree.Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).OrderBy(Function(n) n).ToArray()
                                                              tree.Nodes(0).Checked = True
                                                              tree.Height = 20
                                                              ' A 20-pixel tree with the second file on top hides
                                                              ' the first file, yet both files must be drawn.
                                                              tree.TopNode = tree.Nodes(0).Nodes(1)
                                                              HostRun.Find(Of Button)(f, "btn読込").PerformClick()
                                                          End Sub),
                              New DialogStep("MessageBoxForm", Sub(f)
                                                                   ' The progress form is read when the closing box
                                                                   ' appears; it is found by name in
                                                                   ' Application.OpenForms, and then the shared Message
                                                                   ' step records and closes the box.
                                                                   Dim shown = Application.OpenForms.Cast(Of Form)().Single(Function(x) x.Name = "frmDmldMes")
                                                                   progress = HostRun.Find(Of Label)(shown, "txtMesLabel").Text
                                                                   Message().Action(f)
                                                               End Sub),
                              Click("frmDmTree", "Button2"))
        ' Only the two DM files are listed under the default optDm; the next test shows the folder
        ' holds more files than these.
        Assert.Equal({"area2.dm", "sample.dm"}, files)
        Assert.Equal("描画中…", progress)
        Assert.Equal({"DM読み込み|読み込み終了"}, Messages)
        ' Both frames, and the roads of both files.
        Dim frames = Model(Drawing(run), "Polyline").Where(Function(e) CStr(e.Attribute("closed")) = "true")
        ' Each frame's first vertex tells its file apart: sample.dm's frame starts at 2000,1000
        ' and the other file's at 2000,1300.
        Assert.Equal({"2000,1000", "2000,1300"}, frames.Select(Function(e) Vertices(e)(0)).OrderBy(Function(v) v))
        ' Four polylines means a frame and a road from each of the two files.
        Assert.Equal(4, Model(Drawing(run), "Polyline").Count)
    End Sub

    <Fact>
    Public Sub FolderOptionChoosesWhichFilesAreListed()
        Dim files As String() = Nothing
        HostRun.Run(HostRun.Data("drawing.xml"), Plugin, {"AECCJPDMLD"},
                    Menu(1, 3),
                    New DialogStep("frmFolderOpt", Sub(f)
                                                       ' optDm is already chosen when the dialog opens.
                                                       Assert.True(HostRun.Find(Of RadioButton)(f, "optDm").Checked)
                                                       HostRun.Find(Of RadioButton)(f, "optAll").Checked = True
                                                       ' The choice confirmed with Button1 still holds for
                                                       ' the folder pick later in the same run.
                                                       HostRun.Find(Of Button)(f, "Button1").PerformClick()
                                                   End Sub),
                    Menu(0, 1), PickFolder(Path.GetDirectoryName(Sample)),
                    New DialogStep("frmDmTree", Sub(f)
                                                    files = HostRun.Find(Of TreeView)(f, "TrView").Nodes(0).Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray()
                                                    ' Button2 closes the tree form without 読込, so
                                                    ' nothing is drawn.
                                                    HostRun.Find(Of Button)(f, "Button2").PerformClick()
                                                End Sub))
        ' Both sides are sorted and compared with every file in the folder, so optAll must list
        ' all files whatever their extension.
        Assert.Equal(Directory.GetFiles(Path.GetDirectoryName(Sample)).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n), files.OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub LayerListModeDrawsOnTheListedLayers()
        Dim offered As String() = Nothing
        Dim row As System.Drawing.Rectangle, comboAt As Integer
        Dim drawing = Load(Sample, Nothing, Menu(1, 1),
                           New DialogStep("frmListView", Sub(f)
                                                             ' Xvfb has no window manager: the dialog's Activated (the user coming back to it) is raised by hand.
                                                             Dim activate = Sub() GetType(Form).GetMethod("OnActivated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {EventArgs.Empty})
                                                             ' The combo is read only after this first Activated;
                                                             ' by then it holds exactly the drawing's three
                                                             ' layers.
                                                             activate()
                                                             Dim combo = HostRun.Find(Of ComboBox)(f, "cmbLayList")
                                                             offered = combo.Items.Cast(Of String)().ToArray()
                                                             HostRun.Find(Of RadioButton)(f, "rgpLayerList").Checked = True
                                                             ' A double-click on a row of the list scrolled to its end puts the layer choice over that row.
                                                             Dim list = HostRun.Find(Of ListView)(f, "ListView1")
                                                             Dim last = list.Items(list.Items.Count - 1)
                                                             ' Shrinking the list to 80 pixels and scrolling to
                                                             ' its last row moves that row, so the check below
                                                             ' shows the combo follows the scrolled position
                                                             ' rather than the row's unscrolled place.
                                                             list.Height = 80
                                                             last.EnsureVisible()
                                                             last.Selected = True
                                                             GetType(Control).GetMethod("OnDoubleClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(list, {EventArgs.Empty})
                                                             row = last.Bounds
                                                             ' Subtracting list.Top puts the combo's position on
                                                             ' the same footing as the row bounds, which are
                                                             ' measured inside the list.
                                                             comboAt = combo.Top - list.Top
                                                             list.Items.Cast(Of ListViewItem)().Single(Function(i) i.SubItems(1).Text = "道路").Selected = True
                                                             ' The road's row is selected before the layer is
                                                             ' picked, so dm建物記号 is assigned to the 道路 group.
                                                             combo.SelectedItem = "dm建物記号"
                                                             activate()
                                                             f.Close()
                                                         End Sub))
        Assert.Equal({"0", "21", "dm建物記号"}, offered)
        ' InRange is inclusive, so Bottom - 1 keeps the combo's top within the row's own pixels.
        Assert.InRange(comboAt, row.Top, row.Bottom - 1)
        ' The road goes on the listed layer though the drawing has layer 21; the contour keeps its own.
        Assert.Equal({"0", "dm建物記号"}, Model(drawing, "Polyline").Select(AddressOf Layer))
        ' The contour's layer stays dm等高線, so only the row given a layer changes.
        Assert.Equal("dm等高線", Layer(Model(drawing, "Polyline3d")(0)))
    End Sub

    <Fact>
    Public Sub AboutShowsTheVersion()
        Dim version As String = Nothing
        HostRun.Run(Nothing, Plugin, {"AECCJPDMLD"},
                    Menu(2, 0),
                    New DialogStep("frmAboutDmLoader", Sub(f)
                                                           version = HostRun.Find(Of Label)(f, "lblVersion").Text
                                                           HostRun.Find(Of Button)(f, "btnOK").PerformClick()
                                                       End Sub),
                    Click("frmDmTree", "Button2"))
        ' The expected text is built from the same assembly as Plugin, so it follows whatever
        ' version the build carries.
        Assert.Equal("バージョン " & GetType(dmld.dmloader).Assembly.GetName().Version.ToString(), version)
    End Sub

    ' ---- the rules the loader rests on ----

    <Theory>
    <InlineData("001", "2020,1010")>
    <InlineData("010", "2200,1100")>
    <InlineData("005", "22000,11000")>
    Public Sub UnitCodeScalesCoordinatesFromTheFrameCorner(unit As String, firstVertex As String)
        ' The replaced text holds the sample's unit code 001. At 001 the road's first vertex is
        ' offset 20,10 from the frame corner; 010 makes the offset 200,100 and 005 makes it
        ' 20000,10000.
        Dim drawing = Load(Altered("7       001", "7       " & unit), Nothing)
        ' Polyline(1) is the road; Polyline(0) is the frame.
        Assert.Equal(firstVertex, Vertices(Model(drawing, "Polyline")(1))(0))
    End Sub

    <Fact>
    Public Sub JisTextIsDecodedInBothKanjiLevels()
        ' JIS 5F40 (濱, level 2: high byte from 0xE0) and 397E (込: the low byte skips 0x7F).
        Dim drawing = Load(Altered("F;O)", "_@9~"), Nothing)
        Assert.Equal("濱込", CStr(Model(drawing, "DBText")(0).Attribute("text")))
    End Sub

    <Theory>
    <InlineData(True, True, "CM", "Polyline3d 2100,1100,125", "Polyline3d 2030,1020,3")>
    <InlineData(True, True, "M", "Polyline3d 2100,1100,12500", "Polyline3d 2030,1020,3")>
    <InlineData(True, False, "MM", "Polyline 2100,1100", "Polyline3d 2030,1020,3")>
    <InlineData(False, False, "MM", "Polyline 2100,1100", "Polyline 2030,1020")>
    Public Sub DrawOptionsChooseHeightsAndPolylineKind(threeD As Boolean, attribute As Boolean, unit As String, contour As String, building As String)
        Dim drawing = Load(Sample, Nothing, DrawOptions(threeD, attribute, unit, "opt未挿入"))
        ' The search covers all of drawing.Elements() and takes the first entity on the layer,
        ' reporting its kind and its first vertex.
        Dim first = Function(layerName As String)
                        Dim e = drawing.Elements().First(Function(x) Layer(x) = layerName)
                        Return e.Name.LocalName & " " & Vertices(e)(0)
                    End Function
        ' Without 属性値 the contour becomes a 2D Polyline, while the building stays 3D at its point
        ' heights until 三次元 is also off.
        Assert.Equal(contour, first("dm等高線"))
        Assert.Equal(building, first("dm建物"))
    End Sub

    <Theory>
    <InlineData("opt円", "Circle 2260,1160,0 radius=1.25")>
    <InlineData("opt点", "DBPoint 2260,1160,0")>
    <InlineData("opt分類番号", "DBText 2260,1160,0 text=4105 alignment=acAlignmentMiddleCenter")>
    <InlineData("opt未挿入", "")>
    Public Sub MissingSymbolBlockDrawsTheChosenFallback(symbol As String, fallback As String)
        ' 三次元, 属性値 and MM are fixed here, so only the fallback choice varies.
        Dim drawing = Load(Sample, Nothing, DrawOptions(True, True, "MM", symbol))
        ' Each entity on dm未定義 becomes its kind, its first child element as a point, and any
        ' radius, text or alignment attributes; entities are joined with semicolons, so the opt未挿入
        ' row expects nothing at all.
        Dim drawn = drawing.Elements().Where(Function(e) Layer(e) = "dm未定義").
            Select(Function(e) String.Join(" ", {e.Name.LocalName, P(e.Elements().First())}.Concat(
                e.Attributes().Where(Function(a) {"radius", "text", "alignment"}.Contains(a.Name.LocalName)).Select(Function(a) a.Name.LocalName & "=" & a.Value))))
        Assert.Equal(fallback, String.Join(";", drawn))
        ' The block the drawing does have is still inserted exactly once, whatever fallback is
        ' chosen.
        Assert.Equal(1, Model(drawing, "BlockReference").Count)
    End Sub

    ' ---- the other commands ----

    <Fact>
    Public Sub DmLineAddsALineAndAClosedSquare()
        ' Me is needed because the local named drawing shadows the Drawing function inside its own
        ' initializer.
        Dim drawing = Me.Drawing(HostRun.Run(HostRun.Data("drawing.xml"), Plugin, {"DMLINE", "SAVE"}))
        Dim line = Model(drawing, "Line").Single()
        Assert.Equal({"0,0,0", "10,10,0"}, line.Elements().Select(AddressOf P))
        Dim square = Model(drawing, "Polyline").Single()
        ' The square's corners run 0,0, 0,10, 10,10, 10,0, and the closed flag joins the last
        ' corner back to the first.
        Assert.Equal({"0,0", "0,10", "10,10", "10,0"}, Vertices(square))
        Assert.Equal({"true", "0"}, {CStr(square.Attribute("closed")), Layer(square)})
    End Sub

    <Fact>
    Public Sub ReadCsvReadsThePickedFile()
        Dim run = HostRun.Run(Nothing, Plugin, {"READCSV"}, PickFile(HostRun.Data("points.csv")))
        ' READCSV is checked only by its echo in the output and by the absence of 例外 text, since
        ' no drawing is saved.
        Assert.Contains("コマンド: READCSV", run.Output)
        Assert.DoesNotContain("例外", run.Output)
    End Sub

    <Fact>
    Public Sub DmLin2DrawsARedLineBetweenThePickedPoints()
        ' The points are typed as command input; the 2D point 10,20 gets z 0, while 30,40,5 keeps
        ' its z of 5.
        Dim drawing = Me.Drawing(HostRun.Run(HostRun.Data("drawing.xml"), Plugin, {"dmlin2", "10,20", "30,40,5", "SAVE"}, Message()))
        Dim line = Model(drawing, "Line").Single()
        Assert.Equal({"10,20,0", "30,40,5"}, line.Elements().Select(AddressOf P))
        ' The color is set on the line itself as Color Index 1.
        Assert.Equal("1", CStr(line.Attribute("color")))
        ' A cancelled point (an empty line) ends dmlin2 and DmSym quietly, with nothing drawn.
        Dim run = HostRun.Run(HostRun.Data("drawing.xml"), Plugin, {"dmlin2", "10,20", "", "dmlin2", "", "DmSym", "", "SAVE"})
        Assert.DoesNotContain("例外", run.Output)
        ' The first dmlin2 received one point before it was cancelled, yet no line is drawn.
        Assert.Empty(Model(Me.Drawing(run), "Line"))
        Assert.Empty(Model(Me.Drawing(run), "BlockReference"))
    End Sub

    <Fact>
    Public Sub DmSymInsertsTheBuildingSymbolAtThePickedPoint()
        Dim drawing = Me.Drawing(HostRun.Run(HostRun.Data("drawing.xml"), Plugin, {"DmSym", "5,6", "SAVE"}, Message()))
        Dim symbol = Model(drawing, "BlockReference").Single()
        ' Without a point other than 5,6, the insertion lands exactly where it was picked, at z 0.
        Assert.Equal({"352100", "dm建物記号", "5,6,0"}, {CStr(symbol.Attribute("name")), Layer(symbol), P(symbol.Element("Position"))})
        ' A drawing without the layer gets it.
        Dim source = XDocument.Load(HostRun.Data("drawing.xml"))
        ' The fixture is copied without its dm建物記号 layer record and saved under a new temporary
        ' name.
        source.Root.Elements("LayerTableRecord").Single(Function(e) CStr(e.Attribute("name")) = "dm建物記号").Remove()
        Dim noLayer = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xml")
        source.Save(noLayer)
        drawing = Me.Drawing(HostRun.Run(noLayer, Plugin, {"DmSym", "5,6", "SAVE"}, Message()))
        Assert.Equal("dm建物記号", Layer(Model(drawing, "BlockReference").Single()))
        ' The layer is added to the drawing's table, not only named on the insert.
        Assert.Contains("dm建物記号", Names(drawing, "LayerTableRecord"))
    End Sub

    <Fact>
    Public Sub DmSym2InsertsARedSymbolOrSaysTheBlockIsMissing()
        ' DmSym2 asks for no point; it inserts at 50,50 and sets color 1 on the block reference
        ' itself.
        Dim symbol = Model(Me.Drawing(HostRun.Run(HostRun.Data("drawing.xml"), Plugin, {"DmSym2", "SAVE"})), "BlockReference").Single()
        Assert.Equal({"352100", "1", "50,50,0"}, {CStr(symbol.Attribute("name")), CStr(symbol.Attribute("color")), P(symbol.Element("Position"))})
        Dim empty = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".xml")
        ' A bare Drawing root has no block 352100, so the lookup fails: the box reports
        ' eKeyNotFound and nothing is inserted.
        File.WriteAllText(empty, "<Drawing />")
        Dim drawing = Me.Drawing(HostRun.Run(empty, Plugin, {"DmSym2", "SAVE"}, Message()))
        Assert.EndsWith("|eKeyNotFound", Messages.Single())
        Assert.Empty(Model(drawing, "BlockReference"))
    End Sub

    <Fact>
    Public Sub DmDevCreatesAndChecksLayers()
        Dim drawing = Me.Drawing(HostRun.Run(HostRun.Data("drawing.xml"), Plugin, {"DmDev", "SAVE"},
                                    New DialogStep("frmMenu", Sub(f)
                                                                  HostRun.Find(Of TextBox)(f, "bxLayerName").Text = "新画層"
                                                                  HostRun.Find(Of Button)(f, "btn画層作成").PerformClick()
                                                                  ' 確認 after creating reports 新画層 as existing.
                                                                  HostRun.Find(Of Button)(f, "btn確認").PerformClick()
                                                              End Sub),
                                    Message(), Click("frmMenu", "btn画層作成"), Message(),
                                    New DialogStep("frmMenu", Sub(f)
                                                                  ' The name box still held 新画層 when 作成 was pressed a
                                                                  ' second time, which produced the 既に存在 message; only
                                                                  ' after that is the name changed.
                                                                  HostRun.Find(Of TextBox)(f, "bxLayerName").Text = "無い画層"
                                                                  HostRun.Find(Of Button)(f, "btn確認").PerformClick()
                                                              End Sub),
                                    Message(), Click("frmMenu", "btn閉じる")))
        Assert.Equal({"DM読み込み|新画層が存在します", "DM読み込み|レイヤー:'新画層'は既に存在しています.", "DM読み込み|無い画層は存在しません"}, Messages)
        ' Single shows that the second 作成 added no duplicate record.
        Assert.Single(Names(drawing, "LayerTableRecord").Where(Function(n) n = "新画層"))
        ' The dialog makes its layer red (Color Index 1).
        Assert.Equal("1", CStr(drawing.Elements("LayerTableRecord").Single(Function(e) CStr(e.Attribute("name")) = "新画層").Element("Color").Attribute("index")))
    End Sub

    <Fact>
    Public Sub DmDevShowsTheChosenFileAndFolder()
        Dim folder = Path.GetDirectoryName(Sample)
        HostRun.Run(Nothing, Plugin, {"DmDev"},
                    Click("frmMenu", "btn開く"), PickFile(Sample), Message(),
                    Click("frmMenu", "btnSelectFolder"), PickFolder(folder), Message(),
                    Click("frmMenu", "btn閉じる"))
        ' Each chooser reports its result in a message: the full file path first, then the folder
        ' as GetDirectoryName gives it, with no trailing separator.
        Assert.Equal({"DM読み込み|" & Sample, "DM読み込み|" & folder}, Messages)
    End Sub

    <Fact>
    Public Sub ListsLayersAndBlocksAndCreatesLayerAbcdefgOnce()
        ' No SAVE is given; only the command-line output is checked.
        Dim run = HostRun.Run(HostRun.Data("drawing.xml"), Plugin, {"Llist", "Blist", "CRLAY", "CRLAY", "Llist"})
        ' Carriage returns are removed so the asserts match on line feeds alone, whatever line
        ' ending the host writes.
        Dim output = run.Output.Replace(vbCr, ""), nl = vbLf
        ' *Model_Space and 352100 make up the fixture's block table, in this order.
        Assert.Contains("コマンド: Llist" & nl & "0" & nl & "21" & nl & "dm建物記号" & nl & "コマンド: Blist" & nl & "*Model_Space" & nl & "352100" & nl, output)
        ' The second CRLAY prints nothing, and Llist then shows ABCDEFG once, after the fixture's
        ' layers; the output ends with the host's QUIT.
        Assert.Contains("コマンド: CRLAY" & nl & "コマンド: CRLAY" & nl & "コマンド: Llist" & nl & "0" & nl & "21" & nl & "dm建物記号" & nl & "ABCDEFG" & nl & "コマンド: QUIT", output)
    End Sub
End Class
