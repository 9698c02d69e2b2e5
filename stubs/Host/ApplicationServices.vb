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

        ''' <summary>Shows the form modeless, owned by the window whose handle is given.</summary>
        Public Shared Sub ShowModelessDialog(owner As IntPtr, form As Form)
            form.Show(Control.FromHandle(owner))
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

        ''' <summary>The host's SAVE: writes the drawing back to its file (asks for one when new).</summary>
        Friend Sub Save()
            If _name Is Nothing Then _name = AcadHost.CommandLine.ReadLine("ファイル名: ")
            If _name IsNot Nothing Then _database.Save(_name)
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
