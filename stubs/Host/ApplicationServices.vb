' Stand-in for the host's Autodesk.AutoCAD.ApplicationServices (not the host's own code): one
' application with one document, whose drawing is read from and saved to a plain XML file.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Namespace Autodesk.AutoCAD.ApplicationServices
    Public NotInheritable Class Application
        Private Shared _documents As DocumentCollection
        Private Shared _mainWindow As Form
        Private Shared _acad As Interop.AcadApplication

        Private Sub New()
        End Sub

        ''' <summary>Starts the host on a drawing file, or on a new drawing when path is Nothing.</summary>
        Friend Shared Sub Open(path As String)
            _mainWindow = New Form With {.Text = "Host stand-in"}
            _documents = New DocumentCollection(New Document(path))
            _acad = New Interop.AcadApplication()
            ObjectMenus.Clear()
            Gis.Map.HostMapApplicationServices.Start()
        End Sub

        Public Shared ReadOnly Property DocumentManager As DocumentCollection
            Get
                Return _documents
            End Get
        End Property

        Public Shared ReadOnly Property MainWindow As Form
            Get
                Return _mainWindow
            End Get
        End Property

        ''' <summary>The COM application object.</summary>
        Public Shared ReadOnly Property AcadApplication As Object
            Get
                Return _acad
            End Get
        End Property

        Public Shared Function ShowModalDialog(form As Form) As DialogResult
            Return ShowModalDialog(_mainWindow, form, True)
        End Function

        Public Shared Function ShowModalDialog(owner As IWin32Window, form As Form) As DialogResult
            Return ShowModalDialog(owner, form, True)
        End Function

        Public Shared Function ShowModalDialog(owner As IWin32Window, form As Form, persist As Boolean) As DialogResult
            Return form.ShowDialog(owner)
        End Function

        ''' <summary>Owned by the window of this handle (the main window's Handle).</summary>
        Public Shared Function ShowModalDialog(owner As IntPtr, form As Form) As DialogResult
            Return form.ShowDialog(Control.FromHandle(owner))
        End Function

        Public Shared Sub ShowModelessDialog(owner As IntPtr, form As Form)
            form.Show(Control.FromHandle(owner))
        End Sub

        ''' <summary>Object context menus, each for the objects of one class (the host's CONTEXTMENU shows them).</summary>
        Friend Shared ReadOnly ObjectMenus As New List(Of KeyValuePair(Of Runtime.RXClass, Windows.ContextMenuExtension))

        Public Shared Sub AddObjectContextMenuExtension(cls As Runtime.RXClass, extension As Windows.ContextMenuExtension)
            ObjectMenus.Add(New KeyValuePair(Of Runtime.RXClass, Windows.ContextMenuExtension)(cls, extension))
        End Sub

        Public Shared Sub RemoveObjectContextMenuExtension(cls As Runtime.RXClass, extension As Windows.ContextMenuExtension)
            ObjectMenus.RemoveAll(Function(m) m.Key.Type Is cls.Type AndAlso m.Value Is extension)
        End Sub
    End Class

    Public Class DocumentCollection
        Private ReadOnly _active As Document

        Friend Sub New(active As Document)
            _active = active
        End Sub

        Public ReadOnly Property MdiActiveDocument As Document
            Get
                Return _active
            End Get
        End Property
    End Class

    Public Class Document
        Private ReadOnly _database As Database
        Private ReadOnly _editor As Editor
        Private _name As String

        Friend Sub New(path As String)
            _name = path
            _database = Database.Load(path)
            HostApplicationServices.WorkingDatabase = _database
            _editor = New Editor()
        End Sub

        Public ReadOnly Property Database As Database
            Get
                Return _database
            End Get
        End Property

        Public ReadOnly Property Editor As Editor
            Get
                Return _editor
            End Get
        End Property

        ''' <summary>The drawing file's path.</summary>
        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        Public Function LockDocument() As DocumentLock
            Return New DocumentLock()
        End Function

        ''' <summary>
        ''' Queues the text for the command line, to run after the running command: ESC (cancel)
        ''' is dropped, and each Enter or space ends a line.
        ''' </summary>
        Public Sub SendStringToExecute(command As String, activate As Boolean, wrapUpInactiveDoc As Boolean, echoCommand As Boolean)
            For Each line In command.Replace(ChrW(27), "").Split({ChrW(13), ChrW(10), " "c}, StringSplitOptions.RemoveEmptyEntries)
                AcadHost.CommandLine.Send(line)
            Next
        End Sub

        Public Event CommandWillStart As CommandEventHandler
        Public Event CommandEnded As CommandEventHandler
        Public Event CommandCancelled As CommandEventHandler
        Public Event CommandFailed As CommandEventHandler

        ''' <summary>The command line raises these around each command it runs.</summary>
        Friend Sub OnCommandWillStart(name As String)
            RaiseEvent CommandWillStart(Me, New CommandEventArgs(name))
        End Sub

        Friend Sub OnCommandEnded(name As String)
            RaiseEvent CommandEnded(Me, New CommandEventArgs(name))
        End Sub

        Friend Sub OnCommandFailed(name As String)
            RaiseEvent CommandFailed(Me, New CommandEventArgs(name))
        End Sub

        ''' <summary>The host's SAVE: writes the drawing back to its file (asks for one when new).</summary>
        Friend Sub Save()
            If _name Is Nothing Then _name = AcadHost.CommandLine.ReadLine("ファイル名: ")
            If _name IsNot Nothing Then _database.Save(_name)
        End Sub
    End Class

    Public Class DocumentLock
        Implements IDisposable

        Friend Sub New()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public Delegate Sub CommandEventHandler(sender As Object, e As CommandEventArgs)

    Public Class CommandEventArgs
        Inherits EventArgs

        ''' <summary>The command's name in upper case, without a leading "_".</summary>
        Public ReadOnly Property GlobalCommandName As String

        Friend Sub New(name As String)
            GlobalCommandName = name
        End Sub
    End Class
End Namespace

Namespace Autodesk.AutoCAD.ApplicationServices.Core
    ''' <summary>The same application, as the later hosts name it.</summary>
    Public NotInheritable Class Application
        Private Sub New()
        End Sub

        Public Shared ReadOnly Property DocumentManager As DocumentCollection
            Get
                Return ApplicationServices.Application.DocumentManager
            End Get
        End Property
    End Class
End Namespace
