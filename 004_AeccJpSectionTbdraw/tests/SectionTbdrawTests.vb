Imports System.IO
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports Xunit

''' <summary>
''' Exercises the section table plugin end to end and through its MainClass members. End-to-end
''' facts fill MainWin with the sample report, a table type and decimals, then fill one material
''' dialog. They then load the saved drawing as XML and find table texts by position. Direct facts
''' call processxml, sokudenview, readsetting and savsetting on a fresh MainClass. MainWin stores
''' its decimals in doptlist with a fixed third entry, so processxml's list has eight entries, with
''' the area decimals at indices 4 and 5 and the volume decimals at 6 and 7.
''' </summary>
Public Class SectionTbdrawTests
    Private Shared ReadOnly Plugin As String = GetType(AeccJpSectionTbdraw.MainClass).Assembly.Location

    ''' <summary>Fills MainWin: the example report, the table type's radio button and decimals; then 作成.</summary>
    Private Function Main(radio As String, ParamArray decimals() As Integer) As DialogStep
        Return New DialogStep("MainWin", Sub(f)
                                             HostRun.Find(Of TextBox)(f, "FileTextBox").Text = HostRun.Data("report.xml")
                                             HostRun.Find(Of RadioButton)(f, radio).Checked = True
                                             ' MainWin's fixed third doptlist entry has no
                                             ' control, so decimals(i) sets names(i); controls
                                             ' past the given decimals keep the dialog's own
                                             ' values.
                                             Dim names = {"GroundUpDown", "PlanUpDown", "HeightUpDown", "Area1UpDown", "Area2UpDown", "Volume1UpDown", "Volume2UpDown"}
                                             For i = 0 To decimals.Length - 1
                                                 HostRun.Find(Of NumericUpDown)(f, names(i)).Value = decimals(i)
                                             Next
                                             HostRun.Find(Of Button)(f, "DoButton").PerformClick()
                                         End Sub)
    End Function

    ''' <summary>Chooses a material (or "" for none) in each combo of an option dialog; then 作成.</summary>
    Private Function Materials(form As String, ParamArray choices() As String) As DialogStep
        Return New DialogStep(form, Sub(f)
                                        ' Find with False searches only the form's direct
                                        ' children; GroupBox1's combos come before GroupBox2's,
                                        ' and choice i goes to the i-th combo of that list.
                                        Dim combos = f.Controls.Find("GroupBox1", False)(0).Controls.OfType(Of ComboBox)().
                                            Concat(f.Controls.Find("GroupBox2", False)(0).Controls.OfType(Of ComboBox)()).ToList()
                                        For i = 0 To choices.Length - 1
                                            ' An empty string selects the blank entry that
                                            ' fillcombos puts first, meaning no material.
                                            combos(i).SelectedItem = choices(i)
                                        Next
                                        HostRun.Find(Of Button)(f, "DoButton").PerformClick()
                                    End Sub)
    End Function

    ''' <summary>The texts of the saved drawing whose point lies in the table whose lower-right corner is x, y.</summary>
    Private Shared Function Table(run As HostRun, x As Double, y As Double) As String()
        ' Keeps MText whose location lies strictly inside a 10 by 7 box left of and above the
        ' corner: Table(run, 230, -40) keeps 220 < X < 230 and -40 < Y < -33, which takes in the
        ' station text at (225, -34.5).
        Return XDocument.Load(run.Drawing).Root.Elements("MText").
            Where(Function(t)
                      Dim px = CDbl(t.Element("Location").Element("X").Value), py = CDbl(t.Element("Location").Element("Y").Value)
                      Return px > x - 10 AndAlso px < x AndAlso py > y AndAlso py < y + 7
                  End Function).
            Select(Function(t) t.Attribute("contents").Value).ToArray()
    End Function

    Private Shared Function Count(run As HostRun, element As String) As Integer
        ' Counts the saved drawing's root elements of one kind, used for the frames and for
        ' proving that nothing was drawn.
        Return XDocument.Load(run.Drawing).Root.Elements(element).Count()
    End Function

    <Fact>
    Public Sub JHType1DrawsATableAtEachSectionView()
        ' Decimals 2, 2, 3, 2, 1 go to ground, plan, height, area 1 and area 2. The cut areas
        ' therefore print as 8.12 and 1.50, the fill area as 3.5, and the height -0.300 is plan
        ' less ground, 11.70 - 12.00.
        Dim run = HostRun.Run(HostRun.Data("sections.xml"), Plugin, {"AECCJPSECTIONTBDRAW", "SAVE"},
                              Main("RadioButton1", 2, 2, 3, 2, 1),
                              Materials("JH1Opt", "土砂", "軟岩", "", "盛土", "路床", ""))
        Assert.Contains("完了しました.", run.Output)
        ' The sample line at 60 has no section view, so four tables: one frame each.
        Assert.Equal(4, Count(run, "Polyline2d"))
        ' The table's lower-right corner is the section view's (230, -40); ground 12, plan 11.7.
        Assert.Equal({"測　　　　 点", "地　 盤 　高", "土工施工高", "計　 画　 高", "切　 盛　 高",
                      "切土面積1", "盛土面積1", "切土面積2", "盛土面積2", "切土面積3", "盛土面積3",
                      "0+20.000", "12.00", "11.70", "-0.300", "8.12", "3.5", "1.50"}, Table(run, 230, -40))
        ' Single also proves that exactly one text carries this station.
        Dim station = XDocument.Load(run.Drawing).Root.Elements("MText").Single(Function(t) t.Attribute("contents").Value = "0+20.000")
        Assert.Equal("225", station.Element("Location").Element("X").Value)
        Assert.Equal("-34.5", station.Element("Location").Element("Y").Value)
        ' The station text is 0.35 high and centred on its point, 5 left of the corner's X of 230.
        Assert.Equal("0.35", station.Attribute("height").Value)
        Assert.Equal("MiddleCenter", station.Attribute("attachment").Value)
        ' Station 10's view stands apart at x 290; its row follows station 0 in the drawing.
        Assert.Contains("0+10.000", Table(run, 290, 0))
    End Sub

    <Fact>
    Public Sub JHType2DrawsFourCutAndFourFillRows()
        Dim run = HostRun.Run(HostRun.Data("sections.xml"), Plugin, {"AECCJPSECTIONTBDRAW", "SAVE"},
                              Main("RadioButton2"),
                              Materials("JH2Opt", "土砂", "軟岩", "", "", "盛土", "路床", "", ""))
        ' Main sets no decimals here, so the values print with the dialog's starting decimals,
        ' three in this run; the height 0.600 is plan 11.600 less ground 11.000.
        Dim texts = Table(run, 290, 0)
        ' Skip(11) passes the headings that type 1 also has and reaches the two rows that type 2
        ' adds.
        Assert.Equal({"切土面積4", "盛土面積4"}, texts.Skip(11).Take(2))
        ' Ground 11, plan 11.6 at station 10; 軟岩 has no area there.
        Assert.Equal({"0+10.000", "11.000", "11.600", "0.600", "2.500", "9.875", "4.250"}, texts.Skip(13))
    End Sub

    <Fact>
    Public Sub MlitTableShowsAreasAndVolumes()
        ' With decimals 1, 1, 2, 2, 2, 0, 0, ground 14.0 and plan 11.9 get one decimal, height
        ' -2.10 and cut area 15.75 get two, and cut volume 239 gets volume 1's zero; Skip(9)
        ' passes the first nine texts.
        Dim run = HostRun.Run(HostRun.Data("sections.xml"), Plugin, {"AECCJPSECTIONTBDRAW", "SAVE"},
                              Main("RadioButton3", 1, 1, 2, 2, 2, 0, 0),
                              Materials("MlitOpt", "土砂", "土砂", "盛土", "盛土"))
        ' Station 40 has no fill, so its fill cells stay empty.
        Assert.Equal({"0+40.000", "14.0", "11.9", "-2.10", "15.75", "239"}, Table(run, 230, -80).Skip(9))
    End Sub

    <Fact>
    Public Sub ProcessXmlFormatsEachTypesColumns()
        Dim m As New AeccJpSectionTbdraw.MainClass()
        Dim report = HostRun.Data("report.xml")
        Dim decimals As New ArrayList From {3, 3, 3, 3, 1, 2, 0, 4}
        ' Type 1: three area columns with decimals 4, then three with decimals 5; a row is appended.
        Dim vals As New ArrayList From {"row"}
        ' Values are appended after vals' existing entry. 20.0004 still finds station 20's areas,
        ' and a "" slot or a material with no area there gives an empty string.
        m.processxml(1, 20.0004, report, New ArrayList From {"土砂", "軟岩", "", "盛土", "路床", "盛土"}, vals, decimals)
        Assert.Equal({"row", "8.1", "1.5", "", "3.50", "", "3.50"}, vals.Cast(Of String)())
        ' Type 2: four and four.
        vals = New ArrayList
        m.processxml(2, 20, report, New ArrayList From {"", "", "", "軟岩", "盛土", "", "", ""}, vals, decimals)
        Assert.Equal({"", "", "", "1.5", "3.50", "", "", ""}, vals.Cast(Of String)())
        ' Type 3: cut area, cut volume, fill area, fill volume; a zero stays empty.
        vals = New ArrayList
        m.processxml(3, 20, report, New ArrayList From {"土砂", "土砂", "盛土", "盛土"}, vals, decimals)
        m.processxml(3, 0, report, New ArrayList From {"土砂", "土砂", "盛土", "盛土"}, vals, decimals)
        ' Cut area 8.1 uses 1 decimal, cut volume 53 uses 0, fill area 3.50 uses 2 and fill volume
        ' 66.8750 uses 4. At station 0, only the fill area, 18.46, is non-zero.
        Assert.Equal({"8.1", "53", "3.50", "66.8750", "", "", "18.46", ""}, vals.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub StationLabelsCountMajorStations()
        Dim m As New AeccJpSectionTbdraw.MainClass()
        ' A major interval of 20 counts whole 20 m stations.
        Assert.Equal("No.2+5.000", m.sokudenview(45, "No.", 20, 20, "F3", False))
        Assert.Equal("No.2-5.000", m.sokudenview(-45, "No.", 20, 20, "F3", False))
        Assert.Equal("No.0+0.000", m.sokudenview(0, "No.", 20, 20, "F3", False))
        ' Any other counts majors up to the station, a station on a major included.
        Assert.Equal("1+250.00", m.sokudenview(1250, "", 1000, 100, "F2", False))
        Assert.Equal("1-250.00", m.sokudenview(-1250, "", 1000, 100, "F2", False))
        ' 100 equals one major of 100, so it is counted and leaves 0.
        Assert.Equal("1+0.000", m.sokudenview(100, "", 100, 20, "F3", False))
        Assert.Equal("0+0.000", m.sokudenview(0, "", 100, 20, "F3", False))
        ' With the last argument True, the plain station prints in the format, without the prefix
        ' or a major count.
        Assert.Equal("20.5", m.sokudenview(20.5, "No.", 20, 20, "F1", True))
    End Sub

    <Fact>
    Public Sub SettingsKeepTheOtherTypesLines()
        Dim m As New AeccJpSectionTbdraw.MainClass()
        ' The settings file in the current user's application data folder is deleted, so the first
        ' save starts from no file.
        File.Delete(Path.Combine(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData, "aecctbinfo.inf"))
        Dim read = Function(stype As Integer)
                       Dim vals As New ArrayList
                       m.readsetting(stype, vals)
                       Return vals.Cast(Of String)().ToArray()
                   End Function
        ' With no file the other types start at 0.
        m.savsetting(2, New ArrayList From {"1", "2", "3", "4", "5", "6", "7", "8"})
        Assert.Equal({"0", "0", "0", "0", "0", "0"}, read(1))
        m.savsetting(3, New ArrayList From {"1", "0", "2", "0"})
        ' Saving type 1 after types 2 and 3 rewrites only type 1's line, so the later reads still
        ' see the other two.
        m.savsetting(1, New ArrayList From {"2", "1", "0", "1", "1", "0"})
        Assert.Equal({"2", "1", "0", "1", "1", "0"}, read(1))
        Assert.Equal({"1", "2", "3", "4", "5", "6", "7", "8"}, read(2))
        Assert.Equal({"1", "0", "2", "0"}, read(3))
    End Sub

    <Theory>
    <InlineData("MainWin")>
    <InlineData("JH1Opt")>
    Public Sub CancelDrawsNothing(dialog As String)
        Dim cancel As New DialogStep(dialog, Sub(f) HostRun.Find(Of Button)(f, "CanButton").PerformClick())
        Dim run = HostRun.Run(HostRun.Data("sections.xml"), Plugin, {"AECCJPSECTIONTBDRAW", "SAVE"},
                              If(dialog = "MainWin", {cancel}, {Main("RadioButton1"), cancel}))
        Assert.Contains("*ｷｬﾝｾﾙ*", run.Output)
        ' SAVE still runs after the cancel, so the drawing is written and must hold no text, frame
        ' or line.
        Assert.Equal(0, Count(run, "MText") + Count(run, "Polyline2d") + Count(run, "Line"))
    End Sub

    <Fact>
    Public Sub NoAlignmentShowsTheMessage()
        Dim title As String = Nothing
        ' With no drawing there is no alignment, so the message box shows the dialog's title and
        ' the command never reports completion.
        Dim run = HostRun.Run(Nothing, Plugin, {"AECCJPSECTIONTBDRAW"}, Main("RadioButton1"),
                              New DialogStep("MessageBoxForm", Sub(f)
                                                                   title = f.Text
                                                                   f.Close()
                                                               End Sub))
        Assert.Equal("横断図数量表作成", title)
        Assert.DoesNotContain("完了しました.", run.Output)
    End Sub
End Class
