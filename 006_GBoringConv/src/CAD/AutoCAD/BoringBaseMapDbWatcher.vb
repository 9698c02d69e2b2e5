' Runs a command string in an AutoCAD document, records which database objects are appended and
' erased while it runs, and reports how the command finished. SendStringToExecute stores the
' command name, hooks the document's command end, cancel and failure events, starts the database
' watch and queues the string. When a matching end, cancel or failure arrives, the handler unhooks
' the document events and the database watch. It then raises CommandEnded with a
' GrmaCommandEventArgs whose Fail and Cancel flags tell the three outcomes apart. The added and
' removed id collections are never cleared here, so they keep growing across runs of one instance.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices


Namespace CAD.AutoCAD
    Public Class BoringBaseMapDbWatcher
        Implements IDisposable
        '-----------MEMBER-------------------------
        Private _acDocument As Document
        ''' <summary>
        ''' Set by SendStringToExecute before any document handler is hooked, so the matching
        ''' handlers always find a value.
        ''' </summary>
        Private _sCommand As String
        ''' <summary>
        ''' AddedObjetIds returns this same collection, so a caller holding it also sees ids added
        ''' later.
        ''' </summary>
        Private _acAddedOIds As New ObjectIdCollection
        ''' <summary>
        ''' Holds ids of objects erased while watching and is returned as is by RemovedObjectIds.
        ''' </summary>
        Private _acRemovedOIds As New ObjectIdCollection

        '----------EVENTS---------------------------
        Public Event CommandEnded(ByVal sender As Object, ByVal e As GrmaCommandEventArgs)
        '----------CONSTRUCTOR----------------------
        Public Sub New(ByVal doc As Document)
            ' Only the document is kept; its database is read on each Start and Stop_, so both act
            ' on the database the document holds at that moment.
            _acDocument = doc
        End Sub

        '---------DESTRUCTOR------------------------
        Public Sub Dispose() Implements System.IDisposable.Dispose
            Finalize()
            GC.SuppressFinalize(Me)
        End Sub

        '---------METHODS-------------------------
        Public Sub Start()
            ' Start watches the database only; command events are hooked by SendStringToExecute.
            AddDatabaseHandler(_acDocument.Database)
        End Sub

        Public Sub Stop_()
            ' Removes only the database handlers; the document handlers are removed separately by
            ' the matching command handler.
            RemoveDatabaseHandler(_acDocument.Database)
        End Sub

        '-----------PROPERTIES-----------------
        Public ReadOnly Property AddedObjetIds() As ObjectIdCollection
            Get
                Return _acAddedOIds
            End Get
        End Property

        Public ReadOnly Property RemovedObjectIds() As ObjectIdCollection
            Get
                Return _acRemovedOIds
            End Get
        End Property

        '--------------PRIVATE METHODS----------------
        Private Sub AddDatabaseHandler(ByVal acDatabase As Autodesk.AutoCAD.DatabaseServices.Database)
            ' Calling Start twice without Stop_ adds each handler twice, so each event would run
            ' it twice; each RemoveHandler drops one copy.
            AddHandler acDatabase.ObjectAppended, AddressOf ObjectAppended
            AddHandler acDatabase.ObjectErased, AddressOf ObjectErased
        End Sub

        Private Sub RemoveDatabaseHandler(ByVal acDatabase As Autodesk.AutoCAD.DatabaseServices.Database)
            RemoveHandler acDatabase.ObjectAppended, AddressOf ObjectAppended
            RemoveHandler acDatabase.ObjectErased, AddressOf ObjectErased
        End Sub

        Private Sub AddDocumentHandler(ByVal acDocument As Document)
            AddHandler acDocument.CommandCancelled, AddressOf SendCommandCancelled
            AddHandler acDocument.CommandEnded, AddressOf SendCommandEnded
            AddHandler acDocument.CommandFailed, AddressOf SendCommandFailed
            AddHandler acDocument.CommandWillStart, AddressOf SendCommandWillStart
        End Sub

        Private Sub RemoveDocumentHandler(ByVal acDocument As Document)
            RemoveHandler acDocument.CommandCancelled, AddressOf SendCommandCancelled
            RemoveHandler acDocument.CommandEnded, AddressOf SendCommandEnded
            RemoveHandler acDocument.CommandFailed, AddressOf SendCommandFailed
            RemoveHandler acDocument.CommandWillStart, AddressOf SendCommandWillStart
        End Sub

        '--------------DATABASE EVENT HANDLER----------------
        Private Sub ObjectAppended(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.DatabaseServices.ObjectEventArgs)
            ' A command that draws three lines adds three ids here, one per appended object.
            _acAddedOIds.Add(e.DBObject.ObjectId)
        End Sub

        Private Sub ObjectErased(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.DatabaseServices.ObjectErasedEventArgs)
            ' ObjectErased is also raised on unerase, with e.Erased False; only erases are recorded.
            If e.Erased Then _acRemovedOIds.Add(e.DBObject.ObjectId)
        End Sub

        Private Sub ObjectReappended(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.DatabaseServices.ObjectEventArgs)
            _acAddedOIds.Add(e.DBObject.ObjectId)
        End Sub

        Private Sub ObjectUnappended(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.DatabaseServices.ObjectEventArgs)
            _acRemovedOIds.Add(e.DBObject.ObjectId)
        End Sub

        '---------------DOCUMENT EVENT HANDLER---------------
        Private Sub SendCommandCancelled(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.CommandEventArgs)
            ' With a sent command "_line", _sCommand is "_LINE" and the test is Contains("LINE").
            ' A cancelled LINE therefore matches. Trim removes only spaces at the ends.
            If e.GlobalCommandName.Contains(Trim(_sCommand.Replace("_", ""))) Then
                ' The document events are unhooked before listeners are told, so no further ids
                ' are recorded and no second outcome is raised for the same run.
                RemoveDocumentHandler(_acDocument)
                Stop_()
                RaiseEvent CommandEnded(Me, New GrmaCommandEventArgs(False, True, e.GlobalCommandName))
            End If
        End Sub

        Private Sub SendCommandEnded(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.CommandEventArgs)
            '2012/02/22 "-"もコマンド中に時々入る
            If e.GlobalCommandName.Contains(Trim(_sCommand.Replace("_", ""))) Then
                ' A normal end reports Fail False and Cancel False. Events from commands whose
                ' names do not contain the stored name are ignored, and every handler stays
                ' hooked.
                RemoveDocumentHandler(_acDocument)
                Stop_()
                RaiseEvent CommandEnded(Me, New GrmaCommandEventArgs(False, False, e.GlobalCommandName))
            End If
        End Sub

        Private Sub SendCommandFailed(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.CommandEventArgs)
            If e.GlobalCommandName.Contains(Trim(_sCommand.Replace("_", ""))) Then
                RemoveDocumentHandler(_acDocument)
                Stop_()
                ' A failure reports Fail True and Cancel False, so no outcome sets both flags.
                RaiseEvent CommandEnded(Me, New GrmaCommandEventArgs(True, False, e.GlobalCommandName))
            End If
        End Sub

        Private Sub SendCommandWillStart(ByVal sender As Object, ByVal e As Autodesk.AutoCAD.ApplicationServices.CommandEventArgs)

        End Sub

        '---------------PUBLIC METHODS------------------------
        Public Sub SendStringToExecute(ByVal command As String, _
                                              ByVal activate As Boolean, _
                                              ByVal wrapUpInactiveDoc As Boolean, _
                                              ByVal echoCommand As Boolean)
            ' Stored upper-cased. An end, cancel or failure matches by Contains after removing
            ' underscores and spaces at the ends, so "_LINE" matches "LINE" or any name containing it.
            _sCommand = command.ToUpper
            ' The hooks are attached before the string is queued, so events raised once the queued
            ' command runs are caught.
            AddDocumentHandler(_acDocument)
            Start()
            ' ChrW(13) is a carriage return, which submits the command line as Enter would.
            _acDocument.SendStringToExecute(command + ChrW(13), activate, wrapUpInactiveDoc, echoCommand)
        End Sub
    End Class

    ''' <summary>
    ''' Holds one command outcome. Both flags False means a normal end. Command is the global name
    ''' AutoCAD reported, not the string that was sent.
    ''' </summary>
    Public Class GrmaCommandEventArgs
        Inherits EventArgs

        Private _bFail As Boolean
        Private _bCancel As Boolean
        Private _sCommand As String

        Public Sub New(ByVal fail As Boolean, ByVal cancel As Boolean, ByVal command As String)
            _bFail = fail
            _bCancel = cancel
            _sCommand = command
        End Sub

        '--------PROPERTIES-----------
        Public ReadOnly Property Fail() As Boolean
            Get
                Return _bFail
            End Get
        End Property

        Public ReadOnly Property Cancel() As Boolean
            Get
                Return _bCancel
            End Get
        End Property

        Public ReadOnly Property Command() As String
            Get
                Return _sCommand
            End Get
        End Property

    End Class

End Namespace
