Imports System.IO
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop.Common
Imports Xunit

Public Class SectionUIShowTests
    Private Shared ReadOnly Plugin As String = GetType(Global.SectionUIShow.mainclass).Assembly.Location
    Private Shared ReadOnly Drawing As String = HostRun.Data("sections.xml")

    ''' <summary>In the layout dialog: checks the option, types the picks, clicks the button.</summary>
    Private Shared Function Layout(optionName As String, button As String, ParamArray picks() As String) As DialogStep
        Return New DialogStep("frmDimLayout", Sub(f)
                                                  If optionName IsNot Nothing Then HostRun.Find(Of RadioButton)(f, optionName).Checked = True
                                                  HostRun.Type(picks)
                                                  HostRun.Find(Of Button)(f, button).PerformClick()
                                              End Sub)
    End Function

    ''' <summary>In the style dialog: chooses the corridor, types the picks, clicks the button.</summary>
    Private Shared Function Overwrite(corridor As String, button As String, ParamArray picks() As String) As DialogStep
        Return New DialogStep("frmStyleOverwirte", Sub(f)
                                                       HostRun.Find(Of ComboBox)(f, "ComboBox1").SelectedItem = corridor
                                                       HostRun.Type(picks)
                                                       HostRun.Find(Of Button)(f, button).PerformClick()
                                                   End Sub)
    End Function

    ''' <summary>The drawing as the run saved it.</summary>
    Private Shared Function Saved(run As HostRun) As Database
        Using stream = File.OpenRead(run.Drawing)
            Return DirectCast(New XmlSerializer(GetType(Database)).Deserialize(stream), Database)
        End Using
    End Function

    ''' <summary>The entity's XData values of the application, after its name.</summary>
    Private Shared Function XData(ent As Entity, app As String) As String()
        Return ent.XData.SkipWhile(Function(x) x.Code <> 1001 OrElse x.Value <> app).Skip(1).
            TakeWhile(Function(x) x.Code <> 1001).Select(Function(x) x.Value).ToArray()
    End Function

    Private Shared Sub AssertPoint(x As Double, y As Double, p As Point3d)
        Assert.Equal(x, p.X, 6)
        Assert.Equal(y, p.Y, 6)
    End Sub

    <Fact>
    Public Sub HorizontalAndAlignedDimensionsJoinTheTwoCodePoints()
        Dim db = Saved(HostRun.Run(Drawing, Plugin, {"AECCJPSECTIONDIMLAYOUT"},
                                   Layout("spopt1", "btdimset", "200", "201", "101,53"),
                                   Layout("spopt2", "btdimset", "200", "201", "101,53", "SAVE")))
        Dim horizontal = db.Objects.OfType(Of RotatedDimension)().Single()
        Dim aligned = db.Objects.OfType(Of AlignedDimension)().Single()
        Assert.Equal(0.0, horizontal.Rotation)
        For Each d As Dimension In {horizontal, aligned}
            AssertPoint(100, 50, d.XLine1Point)
            AssertPoint(103.5, 49.93, d.XLine2Point)
            AssertPoint(101, 53, d.DimLinePoint)
            Assert.Equal("Crown;ETW", d.TextOverride)
            Dim x = XData(d, "AeccJpDimDefine")
            Assert.Equal({"{", "車線", "Crown", "車線", "ETW", "}", "{", "0", "3.5"}, x.Take(9))
            ' The code line's angle less the picked line's, and the picked line's length.
            Assert.Equal(Math.Atan2(-0.07, 3.5) + 2 * Math.PI - Math.Atan2(3, 1), Val(x(9)), 9)
            Assert.Equal(Math.Sqrt(10), Val(x(10)), 9)
            Assert.Equal({"}", "{", "100,50,0", "103.5,49.93,0", "}"}, x.Skip(11))
        Next
    End Sub

    <Fact>
    Public Sub ATextWithoutCodesIsRefusedAndAskedAgain()
        Dim message As String = Nothing
        Dim db = Saved(HostRun.Run(Drawing, Plugin, {"AECCJPSECTIONDIMLAYOUT"},
                                   Layout("spopt1", "btdimset", "210", "200", "201", "101,53", "SAVE"),
                                   New DialogStep("MessageBoxForm", Sub(f)
                                                                        message = f.Text
                                                                        f.Close()
                                                                    End Sub)))
        ' コード文字が不正です。 under the tool's name; then the next picks make the dimension.
        Assert.Equal("横断寸法レイアウト", message)
        AssertPoint(100, 50, db.Objects.OfType(Of RotatedDimension)().Single().XLine1Point)
    End Sub

    <Fact>
    Public Sub ElevationLeadsFromTheCodePointToItsText()
        Dim db = Saved(HostRun.Run(Drawing, Plugin, {"AECCJPSECTIONDIMLAYOUT"},
                                   Layout("spopt3", "btdimset", "201", "101,52", "SAVE")))
        ' Picked left of the code point: the text ends an arrow and a gap left of the pick, less
        ' its own width (two characters of DIMTXT 0.2), and a text height and a gap above it.
        Dim text = db.Objects.OfType(Of MText)().Single()
        Assert.Equal("標高", text.Contents)
        Assert.Equal(0.2, text.TextHeight)
        Assert.Equal(AcAttachmentPoint.acAttachmentPointBottomRight, text.AttachmentPoint)
        AssertPoint(100.35, 52.25, text.Location)
        Dim leader = db.Objects.OfType(Of Leader)().Single()
        Assert.Equal(text.HandleText, leader.Annotation)
        AssertPoint(103.5, 49.93, leader.Vertices(0))
        AssertPoint(100.35, 52.25, leader.Vertices(1))
        Dim x = XData(text, "AeccJpDimDefine")
        Assert.Equal({"{", "車線", "ETW", "", "", "}", "{", "3.5", "0"}, x.Take(9))
        Assert.Equal({"}", "{", "103.5,49.93,0", "101,52,0", "}"}, x.Skip(11))
    End Sub

    <Fact>
    Public Sub GradeTextIsTurnedAlongTheCodesToReadUpright()
        Dim db = Saved(HostRun.Run(Drawing, Plugin, {"AECCJPSECTIONDIMLAYOUT"},
                                   Layout("spopt5", "btdimset", "200", "202", "SAVE")))
        Dim grade = db.Objects.OfType(Of DBText)().Single(Function(t) t.TextString = "法面勾配")
        ' From (100,50) to (95,48) points left and down; the text is turned half a turn more.
        Assert.Equal(Math.Atan2(2, 5), grade.Rotation, 6)
        Assert.Equal(AcAlignment.acAlignmentBottomCenter, grade.Alignment)
        Assert.Equal(0.2, grade.Height)
        ' Half a text height off the midpoint (97.5, 49), along the line's normal.
        AssertPoint(97.5 - 0.1 * Math.Sin(grade.Rotation), 49 + 0.1 * Math.Cos(grade.Rotation), grade.AlignmentPoint)
        Assert.Equal({"{", "車線", "Crown", "法面", "Daylight", "}", "{", "0", "-5"}, XData(grade, "AeccJpDimDefine").Take(9))
    End Sub

    <Fact>
    Public Sub CodeDisplayStacksTheSubassemblyCodesAtItsPoints()
        Dim db = Saved(HostRun.Run(Drawing, Plugin, {"AECCJPSECTIONDIMLAYOUT"},
                                   Layout(Nothing, "btshowcode", "100", "10,20", "SAVE")))
        Dim codes = db.Objects.OfType(Of DBText)().Where(Function(t) t.Position.X < 50).ToList()
        ' The Top links' points (the second link's shared start once), then again each point with
        ' a BaseAxisOffset, SH_In or Lane code; each code 0.3 (1.5 text heights) above the last,
        ' all of a stack keeping its point, the subassembly and the offset in XData.
        Dim expected = {("Crown", 10.0, 20.0, 0.0), ("BaseAxisOffset", 10.0, 20.0, 0.0),
                        ("ETW", 13.5, 19.93, 3.5), ("Lane1", 13.5, 19.93, 3.5),
                        ("EPS", 14.25, 19.915, 4.25), ("SH_In", 14.25, 19.915, 4.25)}
        Assert.Equal(12, codes.Count)
        For Each e In expected.Concat(expected)
            Dim t = codes.First(Function(c) c.TextString = e.Item1)
            codes.Remove(t)
            Dim above = If(Array.IndexOf(expected, e) Mod 2 = 1, 0.3, 0.0)
            AssertPoint(e.Item2, e.Item3 + above, t.AlignmentPoint)
            Assert.Equal(0, t.ColorIndex)
            Dim x = XData(t, "AeccJpDimCodes")
            Dim p = x(0).Split(","c).Select(Function(v) Val(v)).ToArray()
            AssertPoint(e.Item2, e.Item3, New Point3d(p(0), p(1), p(2)))
            Assert.Equal({"車線", e.Item4.ToString()}, x.Skip(1))
        Next
        Assert.Equal("4133", db.Variables.Single(Function(v) v.Name = "OSMODE").Value)
    End Sub

    <Fact>
    Public Sub CloseHidesTheDialogAndTheCommandShowsItAgainAsLeft()
        Dim reopened = False
        HostRun.Run(Drawing, Plugin, {"AECCJPSECTIONDIMLAYOUT"},
                    New DialogStep("frmDimLayout", Sub(f)
                                                       Assert.True(HostRun.Find(Of RadioButton)(f, "spopt1").Checked)
                                                       HostRun.Find(Of RadioButton)(f, "spopt3").Checked = True
                                                       HostRun.Find(Of Button)(f, "btclose").PerformClick()
                                                       Assert.False(f.Visible)
                                                       HostRun.Type("AECCJPSECTIONDIMLAYOUT")
                                                   End Sub),
                    New DialogStep("frmDimLayout", Sub(f) reopened = HostRun.Find(Of RadioButton)(f, "spopt3").Checked))
        Assert.True(reopened)
    End Sub

    <Fact>
    Public Sub StyleOverwriteSetsAndClearsTheCorridorOnSectionViews()
        Dim corridors As String() = Nothing
        Dim run = HostRun.Run(Drawing, Plugin, {"AECCJPSECTIONDIMSTYLEOVERWRITE"},
                              New DialogStep("frmStyleOverwirte", Sub(f)
                                                                      corridors = HostRun.Find(Of ComboBox)(f, "ComboBox1").Items.Cast(Of String)().ToArray()
                                                                      Overwrite("本線", "Rewrite", "421 420 200").Action(f)
                                                                      HostRun.Type("AECCJPSECTIONDIMSTYLEOVERWRITE")
                                                                  End Sub),
                              Overwrite("側道", "kaijyo", "422", "SAVE"))
        Assert.Equal({"本線", "側道"}, corridors)
        ' No native module is registered: the command says so and goes on.
        Assert.Contains("レジストリの取得に失敗しました.", run.Output)
        Dim db = Saved(run)
        Dim views = db.Objects.OfType(Of Autodesk.Civil.Land.DatabaseServices.SectionView)().ToDictionary(Function(v) v.HandleText)
        Assert.Equal({"300", "1"}, XData(views("420"), "AeccJpSectionView"))
        Assert.Equal({"300", "1"}, XData(views("421"), "AeccJpSectionView"))
        Assert.Equal({"310", "0"}, XData(views("422"), "AeccJpSectionView"))
        ' The filter keeps section views only.
        Assert.Empty(db.Objects.OfType(Of DBText)().Single(Function(t) t.HandleText = "200").XData.Where(Function(x) x.Value = "AeccJpSectionView"))
        ' A drawing without corridors opens the dialog with an empty list.
        HostRun.Run(Nothing, Plugin, {"AECCJPSECTIONDIMSTYLEOVERWRITE"},
                    New DialogStep("frmStyleOverwirte", Sub(f) corridors = HostRun.Find(Of ComboBox)(f, "ComboBox1").Items.Cast(Of String)().ToArray()))
        Assert.Empty(corridors)
    End Sub

    <Fact>
    Public Sub SlopeLengthTableListsEachViewByStationWithItsCorridor()
        Dim db = Saved(HostRun.Run(Drawing, Plugin, {"AECCJPSECTIONDIMSTYLEOVERWRITE"},
                                   New DialogStep("frmStyleOverwirte", Sub(f)
                                                                           Overwrite("本線", "Rewrite", "421 420").Action(f)
                                                                           HostRun.Type("AECCJPSECTIONSLOPELENGTHTBL", "421 210 422 420", "120,0", "SAVE")
                                                                       End Sub)))
        Dim table = db.Objects.OfType(Of Table)().Single()
        Assert.Equal(5, table.NumRows)
        Assert.Equal(3, table.NumColumns)
        Assert.Equal("Standard", table.StyleName)
        AssertPoint(120, 0, table.Position)
        Dim cell = Function(r As Integer, c As Integer) table.Cells.Single(Function(x) x.Row = r AndAlso x.Column = c).Text
        Assert.Equal({"法長一覧表", "Sta", "左", "右"}, {cell(0, 0), cell(1, 0), cell(1, 1), cell(1, 2)})
        ' 本線 at 20: left a fill slope broken by a bench (3.354 + 2.236), right a cut slope.
        Assert.Equal({"20", "5.59", "2.236"}, {cell(2, 0), cell(2, 1), cell(2, 2)})
        ' 側道 at 30: a cut slope on the left only.
        Assert.Equal({"30", "2.236", "0"}, {cell(3, 0), cell(3, 1), cell(3, 2)})
        ' 本線 at 40: left a fill slope down to a wall, right a cut slope by the Japanese codes.
        Assert.Equal({"40", "1.414", "3.606"}, {cell(4, 0), cell(4, 1), cell(4, 2)})
    End Sub
End Class
