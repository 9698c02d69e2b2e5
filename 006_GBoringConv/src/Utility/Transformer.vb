' Converts a latitude/longitude pair into the coordinate system set on the workspace, using one
' Projection instance that the object keeps for its lifetime. GetXYZOnWorkSpace first checks
' HasWorkSpaceCSCode. It then sets the projection's source code from the caller's coordinate type
' and its destination to the workspace code. It projects the point and copies X and Y into the
' vector the caller passed in.
Option Explicit On
Option Strict On

Imports CoordinateSystem.AutoCAD
Imports CoordinateSystem
Imports Utility.CMath

Namespace Utility
Public Class Transformer
  Implements IDisposable

  Private proj As New Projection

  Public Sub Dispose() Implements System.IDisposable.Dispose
    Finalize()
    GC.SuppressFinalize(Me)
  End Sub
  ''' <summary>
  ''' False when the workspace code is Nothing or the empty string, and True otherwise.
  ''' </summary>
  Public ReadOnly Property HasWorkSpaceCSCode() As Boolean
    Get
      If proj.WorkSpaceCSCode Is Nothing OrElse proj.WorkSpaceCSCode.Equals("") Then
        Return False
      Else
        Return True
      End If
    End Get
  End Property
  Public Function GetXYZOnWorkSpace(ByVal srclat As Global.Utility.CMath.DmsValue, ByVal srclon As Global.Utility.CMath.DmsValue, _
                                    ByVal srcCoordinateType As Integer, _
                                    ByVal destXY As Global.Utility.CMath.Vector3D) As Boolean
    If Me.HasWorkSpaceCSCode = False Then
      MsgBox("ワークスペースに座標系が設定されていません。" & ControlChars.CrLf _
             & "座標系を設定してから実行してください。", vbExclamation, "エラー")
      Return False
    End If

    Try
      ' Only CSTYPE_JPNGSI selects the grid-based source code; CSTYPE_JGD2K and any other value
      ' fall back to LL_JGD2K.
      If srcCoordinateType = CSTYPE_JPNGSI Then
        proj.SrcCSCode = LL_JPNGSI_GRID
      Else
        proj.SrcCSCode = LL_JGD2K
      End If
      proj.DestCSCode = proj.WorkSpaceCSCode
    Catch ex As ProjectionException
      Throw ex
    End Try

    ' Longitude becomes X and latitude becomes Y, with Z fixed at 0, so the argument order to this
    ' constructor matters.
    Dim srcXY As New Global.Utility.CMath.Vector3D(srclon.Value, srclat.Value, 0#)
    Dim dest As Global.Utility.CMath.Vector3D = proj.TransformsPointToDest(srcXY)

    ' Only X and Y are written into destXY; its Z is left as it was.
    destXY.X = dest.X
    destXY.Y = dest.Y

    Return True
  End Function

  Public Const CSTYPE_JPNGSI As Integer = 0
  Public Const CSTYPE_JGD2K As Integer = 1
  Public Const LL_JGD2K As String = "LL-JGD2K"
  Public Const LL_JGD2K_7P As String = "LL-JGD2K-7P"
  Public Const LL_JPNGSI As String = "LL-JPNGSI"
  Public Const LL_JPNGSI_7P As String = "LL-JPNGSI-7"
  Public Const LL_JPNGSI_GRID As String = "LL-JPNGSI-Grid"
  Public Const USE_PARAMATERFILE As String = "-Grid"

End Class
End Namespace
