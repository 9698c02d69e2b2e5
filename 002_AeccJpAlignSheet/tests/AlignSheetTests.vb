Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Drives the alignment sheet plugin through its Window dialog and checks the Shift_JIS CSV it
''' writes. Every fact passes a test drawing, the plugin and dialog steps to HostRun.Run. Output
''' fills the dialog with this instance's temp path, and Lines reads that file back.
''' AECCJPALIGNSHEET writes the key-point rows of the alignments, and AECCJPIPSHEET writes their IP
''' rows. The remaining facts cover a failed write, a cancel and an empty file name.
''' </summary>
Public Class AlignSheetTests
    ''' <summary>
    ''' Assembly location handed to every HostRun.Run call, so the host loads the commands under
    ''' test.
    ''' </summary>
    Private Shared ReadOnly Plugin As String = GetType(AeccJpAlignSheet.AlignSheet).Assembly.Location
    ''' <summary>
    ''' xUnit builds a new instance for every fact, so each test gets its own GUID-named temp file
    ''' and no run reads another run's CSV.
    ''' </summary>
    Private ReadOnly Csv As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".csv")

    ''' <summary>Fills the Window dialog: all alignments, or one by name; then 出力.</summary>
    Private Function Output(alignment As String) As DialogStep
        ' Output(Nothing) leaves the alignment choice as the dialog opens it, which the tests use
        ' to write every alignment.
        Return New DialogStep("Window", Sub(f)
                                            HostRun.Find(Of TextBox)(f, "FileName").Text = Csv
                                            If alignment IsNot Nothing Then
                                                ' RadioButton2 is checked before the name is set, so
                                                ' the dialog writes only the chosen alignment.
                                                HostRun.Find(Of RadioButton)(f, "RadioButton2").Checked = True
                                                HostRun.Find(Of ComboBox)(f, "AlignComboBox").SelectedItem = alignment
                                            End If
                                            ' The click comes last, so the path and the selection
                                            ' are in place when the dialog reads them.
                                            HostRun.Find(Of Button)(f, "DoButton").PerformClick()
                                        End Sub)
    End Function

    Private Function Lines() As String()
        ' Read with Shift_JIS, the encoding the expected rows are compared in, so the Japanese
        ' headings and names match as text.
        Return File.ReadAllLines(Csv, Encoding.GetEncoding("Shift_JIS"))
    End Function

    <Fact>
    Public Sub AlignSheetWritesEveryAlignmentsKeyPoints()
        Dim run = HostRun.Run(HostRun.Data("alignments.xml"), Plugin, {"AECCJPALIGNSHEET"}, Output(Nothing))
        Assert.Contains("AECCJPALIGNSHEET処理完了しました.", run.Output)
        ' VB names ignore case, so this local csv hides the field Csv for the rest of the method;
        ' Lines() still reads the field's path.
        Dim csv = Lines()
        Assert.Equal("主要点座標リスト", csv(0))
        Assert.Equal("路線名,本線", csv(2))
        Assert.Equal("ピッチ,20,開始測点,0+0", csv(3))
        ' A tangent, then the spiral-curve-spiral group as three rows (an infinite radius prints empty),
        ' a tangent and the end row; X is the northing, Y the easting.
        Assert.Equal("1,,0+0,2000,1000,,,,100,0-0-0.00,", csv(5))
        Assert.Equal("2,,1+0,2000,1100,,60,120,30,0-0-0.00,Clothoid", csv(6))
        ' Angles print as degrees-minutes-seconds with two decimals of seconds, for example
        ' 7-9-43.10.
        Assert.Equal("3,,1+30,2001.2486,1129.9532,120,,120,50,7-9-43.10,", csv(7))
        Assert.Equal("4,,1+80,2017.4903,1176.86,120,60,,30,31-2-6.77,Clothoid", csv(8))
        Assert.Equal("5,,2+10,2035.0311,1201.1719,,,,80,38-11-49.87,", csv(9))
        ' The end row carries only its number, station and coordinates.
        Assert.Equal("6,,2+90,2084.5007,1264.0429,,,,,,", csv(10))
        ' The siteless alignments follow: a negative station, and no label set gives no station.
        Assert.Equal("ピッチ,20,開始測点,-3+10", csv(14))
        Assert.Equal("1,,-3+10,0,0,,,,50,53-7-48.37,", csv(16))
        Assert.Equal("3,,3+0,40,90,,,,,,", csv(18))
        ' With pitch 0, the start station after 開始測点 is left empty.
        Assert.Equal("ピッチ,0,開始測点,", csv(22))
        Assert.Equal("1,,,500,500,,,,25,90-0-0.00,", csv(24))
    End Sub

    <Fact>
    Public Sub IPSheetWritesTheNamedAlignmentsIPList()
        HostRun.Run(HostRun.Data("alignments.xml"), Plugin, {"AECCJPIPSHEET"}, Output("側道"))
        ' Directions are measured from the Y axis toward X: (0,0) to (40,30) gives atan2(40, 30) =
        ' 53.13°, printed 53-7-48.37, over a distance of 50. The last IP has neither value, and
        ' two empty lines end the file.
        Assert.Equal({"IP法入力データリスト", "", "路線名,側道", "緩和曲線種類,,ピッチ,20,開始測点,-3+10",
                      "No.,X座標,Y座標,角度指示,IP方向角,IP間距離",
                      "1,0,0,,53-7-48.37,50", "2,40,30,,0-0-0.00,60", "3,40,90,,,", "", ""}, Lines())
    End Sub

    <Fact>
    Public Sub IPSheetListsOnlyCenterlinesAndWritesThemAll()
        HostRun.Run(HostRun.Data("alignments.xml"), Plugin, {"AECCJPIPSHEET"},
                    New DialogStep("Window", Sub(f)
                                                 ' Checked before Output's action clicks the button,
                                                 ' while the combo still holds its full list.
                                                 Assert.Equal({"本線", "側道"}, HostRun.Find(Of ComboBox)(f, "AlignComboBox").Items.Cast(Of String)())
                                                 Output(Nothing).Action(f)
                                             End Sub))
        ' 本線's two lines meet through its spiral-curve-spiral group at one IP: start, IP, end; the offset alignment is left out.
        Dim csv = Lines()
        ' 本線's first IP distance, 156.6508, is the easting change from 1000 to 1156.6508 at a
        ' constant X of 2000.
        Assert.Equal({"路線名,本線", "緩和曲線種類,,ピッチ,100,開始測点,0+0", "No.,X座標,Y座標,角度指示,IP方向角,IP間距離",
                      "1,2000,1000,,0-0-0.00,156.6508", "2,2000,1156.6508,,38-11-49.87,136.6508", "3,2084.5007,1264.0429,,,"}, csv.Skip(2).Take(6))
        Assert.Equal(2, csv.Count(Function(l) l.StartsWith("路線名")))
        ' 本線's six lines and two empty lines put 側道's name row eight lines after 本線's.
        Assert.Equal("路線名,側道", csv(csv.ToList().IndexOf("路線名,本線") + 8))
    End Sub

    <Fact>
    Public Sub FailedWriteClosesTheFile()
        ' Neither command can write an alignment with no entities: each says so and closes the file
        ' with the lines written before.
        For Each commandName In {"AECCJPALIGNSHEET", "AECCJPIPSHEET"}
            Dim run = HostRun.Run(HostRun.Data("noentities.xml"), Plugin, {commandName}, Output(Nothing))
            Assert.Contains("出力ファイルへ書き出すエラー", run.Output)
            Assert.Equal("路線名,空", Lines()(2))
            ' Removed so that the second command's check reads only the file that command wrote.
            File.Delete(Csv)
        Next
    End Sub

    <Fact>
    Public Sub CancelWritesNoFile()
        Dim run = HostRun.Run(HostRun.Data("alignments.xml"), Plugin, {"AECCJPALIGNSHEET"},
                              New DialogStep("Window", Sub(f) HostRun.Find(Of Button)(f, "CanButton").PerformClick()))
        Assert.Contains("*ｷｬﾝｾﾙ*", run.Output)
        ' Cancelling creates no file at all, not even an empty one.
        Assert.False(File.Exists(Csv))
    End Sub

    <Fact>
    Public Sub EmptyFileNameKeepsTheDialogOpen()
        Dim message As String = Nothing
        ' The first click comes with no file name, so a message box opens and the dialog stays up
        ' for the third step to fill in.
        HostRun.Run(HostRun.Data("alignments.xml"), Plugin, {"AECCJPIPSHEET"},
                    New DialogStep("Window", Sub(f) HostRun.Find(Of Button)(f, "DoButton").PerformClick()),
                    New DialogStep("MessageBoxForm", Sub(f)
                                                         message = f.Text
                                                         f.Close()
                                                     End Sub),
                    Output("側道"))
        ' The message box title is the full-width ＩＰ form of the list's heading.
        Assert.Equal("ＩＰ法入力データリスト", message)
        ' The name row shows that the second, filled-in attempt wrote the file.
        Assert.Equal("路線名,側道", Lines()(2))
    End Sub
End Class
