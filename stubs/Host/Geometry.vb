' Stand-in for the host's Autodesk.AutoCAD.Geometry (not the host's own code). Points keep public
' fields so that the drawing file can hold them.
Namespace Autodesk.AutoCAD.Geometry
    Public Structure Point2d
        Public X As Double
        Public Y As Double

        Public Sub New(x As Double, y As Double)
            Me.X = x
            Me.Y = y
        End Sub
    End Structure

    Public Structure Point3d
        Public X As Double
        Public Y As Double
        Public Z As Double

        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub
    End Structure
End Namespace

Namespace Autodesk.AutoCAD.Geometry
    ''' <summary>
    ''' Unlike the host's Scale3d, whose X, Y and Z are read-only, these are writable fields.
    ''' </summary>
    Public Structure Scale3d
        Public X As Double
        Public Y As Double
        Public Z As Double

        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub
    End Structure

    ''' <summary>
    ''' This stub implements no IEnumerable, so For Each works only through its GetEnumerator
    ''' pattern and LINQ does not, unlike the host's Point2dCollection, which implements IList.
    ''' </summary>
    Public Class Point2dCollection
        Private ReadOnly _items As New List(Of Point2d)

        Public Function Add(value As Point2d) As Integer
            _items.Add(value)
            Return _items.Count - 1
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Point2d
            Get
                Return _items(index)
            End Get
        End Property

        Public Function GetEnumerator() As Point2dCollectionEnumerator
            Return New Point2dCollectionEnumerator(_items)
        End Function
    End Class

    Public Class Point2dCollectionEnumerator
        Private ReadOnly _items As List(Of Point2d)
        Private _index As Integer = -1

        Friend Sub New(items As List(Of Point2d))
            _items = items
        End Sub

        Public Function MoveNext() As Boolean
            _index += 1
            Return _index < _items.Count
        End Function

        Public ReadOnly Property Current As Point2d
            Get
                Return _items(_index)
            End Get
        End Property
    End Class

    Public Class Point3dCollection
        Inherits System.Collections.ObjectModel.Collection(Of Point3d)
    End Class
End Namespace
