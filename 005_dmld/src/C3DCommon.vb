' Holds shared string constants for Civil 3D work: version labels, COM program identifiers built
' by appending a version suffix, an SDF provider name and a set of point code names. Nothing here
' runs; other code reads these values through the class name.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DataShortcuts
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Acad = Autodesk.AutoCAD

Public Class C3DCommon
    Public Const c_sCurVer1 As String = "R18.0"
    Public Const c_sCurVer2 As String = "ACAD-8000"
    ''' <summary>
    ''' Private suffix appended to both application identifiers below, so changing it changes both;
    ''' for example, c_sAeccApp becomes "AeccXUiLand.AeccApplication.7.0".
    ''' </summary>
    Private Const c_sVer As String = ".7.0"

    Public Const c_sAeccApp As String = "AeccXUiLand.AeccApplication" & C3DCommon.c_sVer
    Public Const c_sAeccRwApp As String = "AeccXUiRoadway.AeccRoadwayApplication" & C3DCommon.c_sVer

    Public Const SDFProviderName As String = "OSGeo.SDF.3.4"
End Class

''' <summary>
''' Point code names in two parallel sets. Each English constant has a Japanese counterpart with the
''' same name plus a _JP suffix, so code can refer to either spelling of a code.
''' </summary>
Public Class C3DCode
    Public Const c_Top As String = "Top"
    Public Const c_BaseAxisOffset As String = "BaseAxisOffset"
    Public Const c_SH_In As String = "SH_In"
    Public Const c_Lane As String = "Lane"
    Public Const c_Hinge_Fill As String = "Hinge_Fill"
    Public Const c_Hinge_Cut As String = "Hinge_Cut"
    Public Const c_Bench_In As String = "Bench_In"
    Public Const c_Bench_In_Fill As String = "Bench_In_Fill"
    Public Const c_Bench_In_Cut As String = "Bench_In_Cut"
    Public Const c_Bench_Out As String = "Bench_Out"
    Public Const c_Bench_Out_Fill As String = "Bench_Out_Fill"
    Public Const c_Bench_Out_Cut As String = "Bench_Out_Cut"
    Public Const c_Daylight_Fill As String = "Daylight_Fill"
    Public Const c_Daylight_Cut As String = "Daylight_Cut"
    Public Const c_RW_In As String = "RW_In"

    ''' <summary>
    ''' Japanese set, in the same order as the English set above; add or rename codes in both lists
    ''' together so the pairs stay matched.
    ''' </summary>
    Public Const c_Top_JP As String = "トップ"
    Public Const c_BaseAxisOffset_JP As String = "回転軸位置"
    Public Const c_SH_In_JP As String = "内側路肩"
    Public Const c_Lane_JP As String = "車線"
    Public Const c_Hinge_Fill_JP As String = "法面開始ポイント_盛土"
    Public Const c_Hinge_Cut_JP As String = "法面開始ポイント_切土"
    Public Const c_Bench_In_JP As String = "小段_内側"
    Public Const c_Bench_In_Fill_JP As String = "小段_内側_盛土"
    Public Const c_Bench_In_Cut_JP As String = "小段_内側_切土"
    Public Const c_Bench_Out_JP As String = "小段_外側"
    Public Const c_Bench_Out_Fill_JP As String = "小段_外側_盛土"
    Public Const c_Bench_Out_Cut_JP As String = "小段_外側_切土"
    Public Const c_Daylight_Fill_JP As String = "法面_盛土"
    Public Const c_Daylight_Cut_JP As String = "法面_切土"
    Public Const c_RW_In_JP As String = "擁壁_内側"

End Class
