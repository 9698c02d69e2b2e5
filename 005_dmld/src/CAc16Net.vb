' Wraps two layer operations on the AutoCAD working database: creating a layer with a color index,
' and checking whether a layer name exists. Each method opens its own transaction from the manager
' captured when the object is built. Failures are reported in message boxes instead of being
' thrown, and the transaction is disposed in a Finally block.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports Acad = Autodesk.AutoCAD

Public Class CAc16Net
    ''' <summary>
    ''' Captured once at construction, so an instance keeps using the database that was current
    ''' then, even if the working database changes later.
    ''' </summary>
    Private db As Database = HostApplicationServices.WorkingDatabase
    Private tm As TransactionManager = db.TransactionManager

    '***************************************************************************************************
    '* 処理      : レイヤーを新規作成する
    '* 処理概要  : 
    '* 戻り値　　: nothing
    '* 備考      : nothing
    '***************************************************************************************************
    Public Sub NewLayer(ByVal newLayerName As String, Optional ByVal inColor As Integer = 256)
        ' Started outside the Try so that Finally can dispose it; disposing without Commit
        ' discards any partial change.
        Dim trans As Transaction = tm.StartTransaction()
        Try
            Dim acLyrTbl As LayerTable
            Dim acLyrTblRec As LayerTableRecord
            Dim newColor As Acad.Colors.Color

            ' レイヤ テーブル レコードを書き込み用に開く
            acLyrTbl = tm.GetObject(db.LayerTableId, OpenMode.ForWrite, False)

            acLyrTblRec = New LayerTableRecord()
            newColor = Acad.Colors.Color.FromColorIndex(Acad.Colors.ColorMethod.ByAci, inColor)
            With newColor
            End With
            With acLyrTblRec
                .Name = newLayerName
                .Color = newColor
            End With

            ' Any AutoCAD runtime exception from adding or committing, such as a duplicate layer
            ' name, is reported as an existing layer. The transaction is then left uncommitted, so
            ' no layer is added.
            Try
                ' レイヤー テーブルにレイヤー テーブル レコードを追加
                acLyrTbl.Add(acLyrTblRec)
                ' Registers the new record with the transaction so that it is tracked and saved on
                ' commit.
                tm.AddNewlyCreatedDBObject(acLyrTblRec, True)
                ' 新しいレイヤー テーブル レコードをコミット
                trans.Commit()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                MsgBox("レイヤー:'" & newLayerName & "'は既に存在しています.", MsgBoxStyle.Information, "DM読み込み")
            End Try
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "CAc16Net:NewLayer")
        Finally
            trans.Dispose()
        End Try

    End Sub

    '***************************************************************************************************
    '* 処理      : レイヤーの存在チェック
    '* 処理概要  : 
    '* 戻り値　　: "文字列" "XXXが存在します"  "XXXは存在しません"
    '* 備考      : nothing
    '***************************************************************************************************
    Public Function ExistLayer(ByVal LayerName As String) As String
        ' Returns message text rather than a Boolean, so callers must compare strings; the result
        ' stays an empty string when the layer table cannot be opened.
        Dim trans As Transaction = tm.StartTransaction()
        Dim ExistLayerID As ObjectId
        Dim rst As String = ""
        Try
            Dim acLyrTbl As LayerTable
            Dim acLyrTblRec As LayerTableRecord
            acLyrTbl = tm.GetObject(db.LayerTableId, OpenMode.ForRead, False)
            acLyrTblRec = New LayerTableRecord()
            Try
                ' Item throws when the name is absent, and the inner Catch turns that into the
                ' not-exist message. Nothing is written, so no commit is needed.
                ExistLayerID = acLyrTbl.Item(LayerName)
                rst = LayerName & "が存在します"
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                rst = LayerName & "は存在しません"
            End Try
            acLyrTblRec.Dispose()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "CAc16Net:ExistLayer")
        Finally
            trans.Dispose()
        End Try
        Return rst
    End Function

End Class
