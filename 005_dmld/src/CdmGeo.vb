' Declares CdmGeo as a public class with no members, alongside AutoCAD and Civil 3D imports and
' aliases.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports Acad = Autodesk.AutoCAD
Imports AeccLand = Autodesk.Civil

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.Civil.ApplicationServices
Imports Autodesk.Civil.DatabaseServices
Imports Autodesk.Civil.DataShortcuts

Public Class CdmGeo
End Class
