' Stand-in for the host's Autodesk.AutoCAD.Runtime (not the host's own code).
Namespace Autodesk.AutoCAD.Runtime
    ''' <summary>Marks a method as a command of the host's command line.</summary>
    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=True)>
    Public NotInheritable Class CommandMethodAttribute
        Inherits Attribute

        Private ReadOnly _globalName As String

        Public Sub New(globalName As String)
            _globalName = globalName
        End Sub

        Public Sub New(globalName As String, flags As CommandFlags)
            _globalName = globalName
        End Sub

        Public Sub New(groupName As String, globalName As String, flags As CommandFlags)
            _globalName = globalName
        End Sub

        Public ReadOnly Property GlobalName As String
            Get
                Return _globalName
            End Get
        End Property
    End Class

    <Flags>
    Public Enum CommandFlags
        Modal = 0
        Transparent = 1
        UsePickSet = 2
        Redraw = 4
        NoMultiple = 8
        Session = &H200000
    End Enum

    ''' <summary>A plug-in's start and end: Initialize when it is loaded, Terminate at QUIT.</summary>
    Public Interface IExtensionApplication
        Sub Initialize()
        Sub Terminate()
    End Interface

    Public Enum ErrorStatus
        OK = 0
        KeyNotFound = 5
        WasErased = 86
        DuplicateRecordName = 114
    End Enum

    ''' <summary>What the host raises from its .NET API.</summary>
    Public Class Exception
        Inherits System.Exception

        Private ReadOnly _status As ErrorStatus

        Public Sub New(status As ErrorStatus)
            MyBase.New("e" & status.ToString())
            _status = status
        End Sub

        Public ReadOnly Property ErrorStatus As ErrorStatus
            Get
                Return _status
            End Get
        End Property
    End Class

    Public Enum AngularUnitFormat
        Degrees = 0
        DegreesMinutesSeconds = 1
        Grads = 2
        Radians = 3
        SurveyorUnits = 4
    End Enum

    Public NotInheritable Class Converter
        Private Sub New()
        End Sub

        ''' <summary>
        ''' An angle in radians as text. Degrees-minutes-seconds by precision: 0 gives 45d, 1-2
        ''' 45d30', 3-4 45d30'15", 5 and more 45d30'15.5" with precision - 4 decimals of seconds.
        ''' Other formats give decimal degrees.
        ''' </summary>
        Public Shared Function AngleToString(value As Double, format As AngularUnitFormat, precision As Integer) As String
            Dim degrees = value * 180.0 / Math.PI
            degrees -= 360.0 * Math.Floor(degrees / 360.0)
            If format <> AngularUnitFormat.DegreesMinutesSeconds Then
                Return degrees.ToString("F" & precision, Globalization.CultureInfo.InvariantCulture)
            End If
            Dim decimals = Math.Max(0, precision - 4)
            Dim unit = If(precision <= 0, 3600.0, If(precision <= 2, 60.0, 1.0)) / Math.Pow(10, decimals)
            Dim steps = Math.Round(degrees * 3600.0 / unit)
            Dim seconds = steps * unit
            Dim d = Math.Floor(seconds / 3600.0)
            Dim m = Math.Floor((seconds - d * 3600.0) / 60.0)
            Dim s = seconds - d * 3600.0 - m * 60.0
            d -= 360.0 * Math.Floor(d / 360.0)
            Dim text = d.ToString("0") & "d"
            If precision > 0 Then text &= m.ToString("0") & "'"
            If precision > 2 Then text &= s.ToString("F" & decimals, Globalization.CultureInfo.InvariantCulture) & """"
            Return text
        End Function
    End Class

    Public NotInheritable Class SystemObjects
        Private Sub New()
        End Sub

        Public Shared ReadOnly Property DynamicLinker As DynamicLinker
            Get
                Return New DynamicLinker()
            End Get
        End Property
    End Class

    Public Class DynamicLinker
        Friend Sub New()
        End Sub

        ''' <summary>The registry key of the product the host stands for (R18.0, ACAD-8000, Japanese).</summary>
        Public ReadOnly Property ProductKey As String
            Get
                Return "Software\Autodesk\AutoCAD\R18.0\ACAD-8000:411"
            End Get
        End Property
    End Class

    ''' <summary>The run-time class of a .NET type.</summary>
    Public Class RXClass
        Friend ReadOnly Type As Type

        Friend Sub New(type As Type)
            Me.Type = type
        End Sub
    End Class

    Public MustInherit Class RXObject
        Public Shared Function GetClass(type As Type) As RXClass
            Return New RXClass(type)
        End Function
    End Class
End Namespace
