' Registers AutoCAD commands. GBoringConv and GBoringPublish read a version string through
' Set_BaseMap and either open a modeless dialog or publish, or else show a version error. GBTest
' writes diagnostic text about the coordinate setup, Civil 3D availability and the product key.
Imports Autodesk.AutoCAD.Runtime

Public Class Com

    <CommandMethod("GBoringConv")> _
    Public Sub GBoringConv()
        Dim strVer As String

        strVer = Set_BaseMap.GetGboringreg(Set_BaseMap.enumRegMode.CurVer1)
        '2012/2/22 コマンド名変更 BaseMap Connect for CC → GBoringConv
        If strVer = "R18.0" Then
            ' IsCivil3D is set before the dialog opens. It is True when a Civil 3D drawing
            ' settings object can be obtained.
            Set_BaseMap.IsCivil3D = Set_BaseMap.GetSettingsDrawing() IsNot Nothing
            Dim dlg As New Dialog1
            Set_BaseMap.ShowModelessDialog(dlg)
        Else
            MsgBox("この機能は AutoCAD Civil 3D 2010 / AutoCAD Map 3D 2010 専用です。", MsgBoxStyle.Exclamation, "バージョンエラー")
            Exit Sub
        End If

    End Sub

    <CommandMethod("GBoringPublish")> _
    Public Sub GBoringPublish()
        Dim strVer As String

        strVer = Set_BaseMap.GetGboringreg(Set_BaseMap.enumRegMode.CurVer1)
        If strVer = "R18.0" Then
            Set_BaseMap.Publish_GoogleEarth()
        Else
            MsgBox("この機能は AutoCAD Civil 3D 2010 / AutoCAD Map 3D 2010 専用です。", MsgBoxStyle.Exclamation, "バージョンエラー")
            Exit Sub
        End If
    End Sub

    <CommandMethod("GBTest")> _
    Public Sub gbtest()
        Dim strtest As String
        Dim strVer As String()
        Dim chr(0) As Char
        chr(0) = "\"

        Set_BaseMap.SetCoordinate("JGD2K-02-7P")

        Dim objCivilApp As Autodesk.AECC.Interop.Land.AeccSettingsDrawing _
                = Set_BaseMap.GetSettingsDrawing()
        If objCivilApp Is Nothing Then
            Response.Write("not Civil 3D")
        Else
            Response.Write("Civil 3D")
        End If

        strtest = Autodesk.AutoCAD.Runtime.SystemObjects.DynamicLinker.ProductKey
        ' Trailing backslashes are removed first so the split does not end in an empty element.
        ' For example, "A\B\C\" splits into A, B and C.
        strtest = strtest.TrimEnd(chr)
        Response.Write(strtest)
        strVer = strtest.Split(chr)
        ' With at least two segments, the last two are written, "B" then "C" in that example.
        ' Otherwise the fallback message is written.
        If UBound(strVer) >= 1 Then
            Response.Write(strVer(UBound(strVer) - 1))
            Response.Write(strVer(UBound(strVer) - 0))
        Else
            Response.Write("製品不定")
        End If


    End Sub

End Class
