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
    Private ReadOnly Work As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
    Friend ReadOnly Sdf As String = HostPath(Path.Combine(Work, "FDO_1.sdf"))
    Friend Shared ReadOnly Delivery As String = HostPath(HostRun.Data("delivery")) & "\"

    Public Sub New()
        Directory.CreateDirectory(Work)
    End Sub

    Friend Shared Function HostPath(unixPath As String) As String
        Return unixPath.Replace("/"c, "\"c)
    End Function

    Friend Shared Sub Click(form As Form, button As String)
        HostRun.Find(Of Button)(form, button).PerformClick()
    End Sub

    ''' <summary>In Dialog1: SDF作成 with the SDF path, then 電子納品データ追加 with the folder's INDEX_D.XML.</summary>
    Friend Function CreateAndAdd(folder As String, ParamArray more() As DialogStep) As DialogStep()
        Return New DialogStep() {
            New DialogStep("Dialog1", Sub(f) Click(f, "Button_Create")),
            New DialogStep("DialogForm", Sub(f) HostRun.ChooseFile(f, Sdf)),
            New DialogStep("Dialog1", Sub(f) Click(f, "Button_Add")),
            New DialogStep("DialogForm", Sub(f) HostRun.ChooseFile(f, folder & "INDEX_D.XML"))}.Concat(more).ToArray()
    End Function

    ''' <summary>Then SDF更新, and Yes to connecting the SDF.</summary>
    Friend Function UpdateAndConnect(ParamArray more() As DialogStep) As DialogStep()
        Return CreateAndAdd(Delivery, {
            New DialogStep("Dialog1", Sub(f) Click(f, "Button_Update")),
            New DialogStep("MessageBoxForm", Sub(f) f.DialogResult = DialogResult.Yes)}.Concat(more).ToArray())
    End Function

    ''' <summary>Features of a class of the SDF file, each as its values by name.</summary>
    Friend Function Features(className As String) As List(Of Dictionary(Of String, String))
        Return XDocument.Load(Sdf).Descendants("Class").Single(Function(c) c.@name = className).Elements("Feature").
            Select(Function(f) f.Elements("Value").ToDictionary(Function(v) v.@name, Function(v) v.Value)).ToList()
    End Function

    ''' <summary>A grid row's cells as text.</summary>
    Friend Shared Function Row(grid As DataGridView, index As Integer) As String()
        Return grid.Rows(index).Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.Value)).ToArray()
    End Function

    <Fact>
    Public Sub UpdateFillsTheSdfAndConnectsItToTheMap()
        Dim listed As String = Nothing, delivered As String() = Nothing
        Dim run = HostRun.Run(Nothing, Plugin, {"ADESETCRDSYS", "JGD2K-09-7P", "GBoringConv"},
                              UpdateAndConnect(New DialogStep("Dialog1", Sub(f)
                                                                             Click(f, "Button_Close")
                                                                             HostRun.Type("GBoringConv")
                                                                         End Sub),
                                               New DialogStep("Dialog1", Sub(f)
                                                                             listed = CStr(HostRun.Find(Of DataGridView)(f, "DataGridView1").Rows(0).Cells(0).Value)
                                                                             delivered = Row(HostRun.Find(Of DataGridView)(f, "DataGridView2"), 0)
                                                                         End Sub)))
        Assert.Contains("SDFファイル " & Sdf & " を更新しました。", run.Output)
        Dim borings = Features("ボーリング情報_FDO_1")
        Assert.Equal({"B-1", "B-2"}, borings.Select(Function(b) b("ボーリング名")))
        Assert.Equal({"新測地系", "旧測地系"}, borings.Select(Function(b) b("測地系")))
        Assert.Equal({"2", "0"}, borings.Select(Function(b) b("コア写真枚数")))
        Assert.Equal({"1", "1"}, borings.Select(Function(b) b("電子納品情報ID")))
        Assert.Equal("見本川堤防地質調査業務", borings(1)("業務名称"))
        ' Plane zone IX: B-1 from JGD2000, B-2 from the Tokyo datum (some 400 m off if taken as JGD2000).
        Assert.Equal({-17719.0, -38187.0, -15336.0, -39999.0}, borings.SelectMany(Function(b) {Math.Round(Double.Parse(b("東座標"))), Math.Round(Double.Parse(b("北座標")))}))
        Dim records = Features("電子納品情報_FDO_1")
        Assert.Equal("1", records.Single()("id"))
        Assert.Equal(Delivery, records.Single()("path"))
        Assert.Equal({"1", "1"}, {records.Single()("メディア番号"), records.Single()("メディア総枚数")})
        ' The dialog opened again lists the SDF of the map's layers and its delivery record.
        Assert.Equal("FDO_1.sdf", listed)
        Assert.Equal({"見本川堤防地質調査業務", "", "1/1", Delivery, "1"}, delivered.Take(5))
    End Sub

    <Fact>
    Public Sub GBTestSetsPlaneZoneIIAndWritesTheProduct()
        Dim run = HostRun.Run(Nothing, Plugin, {"GBTest", "ADESETCRDSYS", ""})
        Assert.Contains("Civil 3D" & vbCrLf & "Software\Autodesk\AutoCAD\R18.0\ACAD-8000" & vbCrLf & "R18.0" & vbCrLf & "ACAD-8000", run.Output)
        Assert.Contains("現在の座標系: JGD2K-02-7P", run.Output)
    End Sub
End Class
