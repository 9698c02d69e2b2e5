' Stand-in for the host's COM API, Autodesk.AutoCAD.Interop and .Common (not the host's own code).
' The COM objects are a second view of the one drawing: documents wrap the host's Document, and
' drawing objects are the DatabaseServices objects through the interfaces below.
Imports System.Runtime.InteropServices
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application

Namespace Autodesk.AutoCAD.Interop
    Public Class AcadApplication
        Friend Sub New()
        End Sub

        Public ReadOnly Property ActiveDocument As AcadDocument
            Get
                Return New AcadDocument()
            End Get
        End Property

        Public ReadOnly Property Preferences As New AcadPreferences()

        ''' <summary>
        ''' Makes the object whose class carries the ProgId; an unknown ProgId raises a
        ''' COMException as the host does.
        ''' </summary>
        Public Function GetInterfaceObject(progId As String) As Object
            For Each t In GetType(AcadApplication).Assembly.GetTypes()
                Dim attr = DirectCast(Attribute.GetCustomAttribute(t, GetType(ProgIdAttribute)), ProgIdAttribute)
                If attr IsNot Nothing AndAlso String.Equals(attr.Value, progId, StringComparison.OrdinalIgnoreCase) Then
                    Return Activator.CreateInstance(t, True)
                End If
            Next
            Throw New COMException("Problem in loading application", &H800401F3)
        End Function
    End Class

    ''' <summary>The COM view of the active document.</summary>
    Public Class AcadDocument
        Friend Sub New()
        End Sub

        Public ReadOnly Property Utility As AcadUtility
            Get
                Return New AcadUtility()
            End Get
        End Property

        Public ReadOnly Property Application As AcadApplication
            Get
                Return CType(AcApp.AcadApplication, AcadApplication)
            End Get
        End Property

        ''' <summary>Redraws: the map's features are shown anew.</summary>
        Public Sub Regen(which As Common.AcRegenType)
            Gis.Map.Platform.AcMapMap.GetCurrentMap().ShowFeatures()
        End Sub
    End Class

    Public Class AcadPreferences
        Public ReadOnly Property Files As New AcadPreferencesFiles()

        Friend Sub New()
        End Sub
    End Class

    ''' <summary>
    ''' The host's folders, in the host's form (backslashes; MONO_IOMAP maps them): its support
    ''' folder is Support beside acad.exe, made at start.
    ''' </summary>
    Public Class AcadPreferencesFiles
        Private ReadOnly _support As String

        Friend Sub New()
            Dim folder = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(AcadPreferencesFiles).Assembly.Location), "Support")
            IO.Directory.CreateDirectory(folder)
            _support = folder.Replace("/"c, "\"c)
        End Sub

        Public ReadOnly Property SupportPath As String
            Get
                Return _support
            End Get
        End Property

        Public ReadOnly Property ToolPalettePath As String
            Get
                Return _support & "\ToolPalette"
            End Get
        End Property

        Public ReadOnly Property CustomIconPath As String
            Get
                Return _support & "\Icons"
            End Get
        End Property
    End Class

    Public Class AcadUtility
        Friend Sub New()
        End Sub

        Public Function AngleToString(angle As Double, unit As Common.AcAngleUnits, precision As Integer) As String
            Return Runtime.Converter.AngleToString(angle, CType(unit, Runtime.AngularUnitFormat), precision)
        End Function
    End Class
End Namespace

Namespace Autodesk.AutoCAD.Interop.Common
    Public Enum AcRegenType
        acActiveViewport = 0
        acAllViewports = 1
    End Enum

    Public Enum AcAngleUnits
        acDegrees = 0
        acDegreeMinuteSeconds = 1
        acGrads = 2
        acRadians = 3
    End Enum
End Namespace
