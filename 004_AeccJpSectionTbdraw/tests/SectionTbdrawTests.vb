Imports System.IO
Imports System.Windows.Forms
Imports System.Xml.Linq
Imports Xunit

Public Class SectionTbdrawTests
    Private Shared ReadOnly Plugin As String = GetType(AeccJpSectionTbdraw.MainClass).Assembly.Location

    ''' <summary>Fills MainWin: the example report, the table type's radio button and decimals; then 作成.</summary>
    Private Function Main(radio As String, ParamArray decimals() As Integer) As DialogStep
        Return New DialogStep("MainWin", Sub(f)
                                             HostRun.Find(Of TextBox)(f, "FileTextBox").Text = HostRun.Data("report.xml")
                                             HostRun.Find(Of RadioButton)(f, radio).Checked = True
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
                                        Dim combos = f.Controls.Find("GroupBox1", False)(0).Controls.OfType(Of ComboBox)().
                                            Concat(f.Controls.Find("GroupBox2", False)(0).Controls.OfType(Of ComboBox)()).ToList()
                                        For i = 0 To choices.Length - 1
                                            combos(i).SelectedItem = choices(i)
                                        Next
                                        HostRun.Find(Of Button)(f, "DoButton").PerformClick()
                                    End Sub)
    End Function

    ''' <summary>The texts of the saved drawing whose point lies in the table whose lower-right corner is x, y.</summary>
    Private Shared Function Table(run As HostRun, x As Double, y As Double) As String()
        Return XDocument.Load(run.Drawing).Root.Elements("MText").
            Where(Function(t)
                      Dim px = CDbl(t.Element("Location").Element("X").Value), py = CDbl(t.Element("Location").Element("Y").Value)
                      Return px > x - 10 AndAlso px < x AndAlso py > y AndAlso py < y + 7
                  End Function).
            Select(Function(t) t.Attribute("contents").Value).ToArray()
    End Function

    Private Shared Function Count(run As HostRun, element As String) As Integer
        Return XDocument.Load(run.Drawing).Root.Elements(element).Count()
    End Function

    <Fact>
    Public Sub JHType1DrawsATableAtEachSectionView()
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
        Dim station = XDocument.Load(run.Drawing).Root.Elements("MText").Single(Function(t) t.Attribute("contents").Value = "0+20.000")
        Assert.Equal("225", station.Element("Location").Element("X").Value)
        Assert.Equal("-34.5", station.Element("Location").Element("Y").Value)
        Assert.Equal("0.35", station.Attribute("height").Value)
        Assert.Equal("MiddleCenter", station.Attribute("attachment").Value)
        ' Station 10's view stands apart at x 290; its row follows station 0 in the drawing.
        Assert.Contains("0+10.000", Table(run, 290, 0))
    End Sub
End Class
