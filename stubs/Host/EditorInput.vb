' Stand-in for the host's Autodesk.AutoCAD.EditorInput (not the host's own code): the editor writes
' to the command line (standard output) and its prompts read the next typed lines.
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Autodesk.AutoCAD.EditorInput
    Public Class Editor
        ''' <summary>The pick-first set, as the host's SELECT sets it.</summary>
        Friend ReadOnly PickFirst As New List(Of ObjectId)

        Friend Sub New()
        End Sub

        Public Sub WriteMessage(message As String, ParamArray parameter() As Object)
            Console.Write(If(parameter.Length = 0, message, String.Format(message, parameter)))
        End Sub

        ''' <summary>
        ''' The pick-first set; Error when nothing is selected, as the host gives it. Map features
        ''' selected together come as one selected object, at the first one's place, whose
        ''' sub-objects are all of them.
        ''' </summary>
        Public Function SelectImplied() As PromptSelectionResult
            If PickFirst.Count = 0 Then Return New PromptSelectionResult(PromptStatus.Error, Nothing)
            Dim db = HostApplicationServices.WorkingDatabase
            Dim features = PickFirst.Where(Function(id) TypeOf db.Find(id.Number) Is Gis.Map.Platform.FeatureEntity).ToList()
            Dim selected = PickFirst.Where(Function(id) Not features.Contains(id) OrElse id = features(0))
            Return New PromptSelectionResult(PromptStatus.OK, New SelectionSet(selected.Select(Function(id) New SelectedObject(id, If(features.Contains(id), features, {id})))))
        End Function
    End Class

    Public Enum PromptStatus
        None = 5000
        OK = 5100
        [Error] = -5001
        Cancel = -5002
    End Enum

    Public Class PromptSelectionResult
        Public ReadOnly Property Status As PromptStatus
        Public ReadOnly Property Value As SelectionSet

        Friend Sub New(status As PromptStatus, value As SelectionSet)
            Me.Status = status
            Me.Value = value
        End Sub
    End Class

    Public Class SelectionSet
        Implements IEnumerable(Of SelectedObject)

        Private ReadOnly _items As List(Of SelectedObject)

        Friend Sub New(items As IEnumerable(Of SelectedObject))
            _items = items.ToList()
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of SelectedObject) Implements IEnumerable(Of SelectedObject).GetEnumerator
            Return _items.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function
    End Class

    Public Class SelectedObject
        Public ReadOnly Property ObjectId As ObjectId
        Private ReadOnly _subentities As IEnumerable(Of ObjectId)

        Friend Sub New(id As ObjectId, subentities As IEnumerable(Of ObjectId))
            ObjectId = id
            _subentities = subentities
        End Sub

        Public Function GetSubentities() As SelectedSubObject()
            Return _subentities.Select(Function(id) New SelectedSubObject(id)).ToArray()
        End Function
    End Class

    Public Class SelectedSubObject
        Friend ReadOnly ObjectId As ObjectId

        Friend Sub New(id As ObjectId)
            ObjectId = id
        End Sub
    End Class
End Namespace
