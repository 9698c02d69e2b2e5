' Stand-in for the host's Civil drawing settings (not the host's own code): the drawing keeps them
' in one SettingsDrawing object, made when first asked for; the COM settings objects
' (AeccDocument.Settings.DrawingSettings) read and write it.
Imports System.Xml.Serialization
Imports Autodesk.AECC.Interop.Land
Imports Autodesk.AutoCAD.DatabaseServices

Namespace Autodesk.Civil.Settings
    ''' <summary>Units and precisions of the drawing; a new drawing is in feet with two decimals.</summary>
    Public Class SettingsDrawing
        Inherits DBObject

        <XmlAttribute("drawingUnits")>
        Public DrawingUnits As AeccDrawingUnitType = AeccDrawingUnitType.aeccDrawingUnitsFeet
        <XmlAttribute("coordinatePrecision")>
        Public CoordinatePrecision As AeccCoordinateUnitType = AeccCoordinateUnitType.aecc0_00
        <XmlAttribute("elevationPrecision")>
        Public ElevationPrecision As AeccCoordinateUnitType = AeccCoordinateUnitType.aecc0_00
        <XmlAttribute("distancePrecision")>
        Public DistancePrecision As AeccCoordinateUnitType = AeccCoordinateUnitType.aecc0_00

        Friend Shared Function InDrawing(db As Database) As SettingsDrawing
            Dim found = db.Objects.OfType(Of SettingsDrawing)().FirstOrDefault()
            If found Is Nothing Then
                found = New SettingsDrawing()
                db.Add(found)
            End If
            Return found
        End Function
    End Class
End Namespace

Namespace Autodesk.AECC.Interop.Land
    Public Enum AeccDrawingUnitType
        aeccDrawingUnitsFeet = 1
        aeccDrawingUnitsMeters = 2
    End Enum

    Public Enum AeccCoordinateUnitType
        aecc0 = 0
        aecc0_0 = 1
        aecc0_00 = 2
        aecc0_000 = 3
        aecc0_0000 = 4
    End Enum

    Public Class AeccSettingsRoot
        Friend Sub New()
        End Sub

        Public ReadOnly Property DrawingSettings As New AeccSettingsDrawing()
    End Class

    Public Class AeccSettingsDrawing
        ''' <summary>
        ''' The database is taken once, from whichever one is working when this object is made, and
        ''' every later read and write goes to it even after another drawing becomes working; in
        ''' Civil 3D each document's settings belong to that document.
        ''' </summary>
        Private ReadOnly _stored As Civil.Settings.SettingsDrawing = Civil.Settings.SettingsDrawing.InDrawing(HostApplicationServices.WorkingDatabase)

        Friend Sub New()
        End Sub

        Public ReadOnly Property AmbientSettings As AeccSettingsAmbient
            Get
                Return New AeccSettingsAmbient(_stored)
            End Get
        End Property

        Public ReadOnly Property UnitZoneSettings As AeccSettingsUnitZone
            Get
                Return New AeccSettingsUnitZone(_stored)
            End Get
        End Property
    End Class

    Public Class AeccSettingsUnitZone
        Private ReadOnly _stored As Civil.Settings.SettingsDrawing

        Friend Sub New(stored As Civil.Settings.SettingsDrawing)
            _stored = stored
        End Sub

        Public Property DrawingUnits As AeccDrawingUnitType
            Get
                Return _stored.DrawingUnits
            End Get
            Set(value As AeccDrawingUnitType)
                _stored.DrawingUnits = value
            End Set
        End Property
    End Class

    Public Class AeccSettingsAmbient
        Private ReadOnly _stored As Civil.Settings.SettingsDrawing

        Friend Sub New(stored As Civil.Settings.SettingsDrawing)
            _stored = stored
        End Sub

        Public ReadOnly Property CoordinateSettings As AeccSettingsPrecision
            Get
                Return New AeccSettingsPrecision(Function() _stored.CoordinatePrecision, Sub(v) _stored.CoordinatePrecision = v)
            End Get
        End Property

        Public ReadOnly Property ElevationSettings As AeccSettingsPrecision
            Get
                Return New AeccSettingsPrecision(Function() _stored.ElevationPrecision, Sub(v) _stored.ElevationPrecision = v)
            End Get
        End Property

        Public ReadOnly Property DistanceSettings As AeccSettingsPrecision
            Get
                Return New AeccSettingsPrecision(Function() _stored.DistancePrecision, Sub(v) _stored.DistancePrecision = v)
            End Get
        End Property
    End Class

    ''' <summary>One ambient setting; Unit.Value is its precision.</summary>
    Public Class AeccSettingsPrecision
        Public ReadOnly Property Unit As AeccSettingsValue

        Friend Sub New(read As Func(Of AeccCoordinateUnitType), write As Action(Of AeccCoordinateUnitType))
            Unit = New AeccSettingsValue(read, write)
        End Sub
    End Class

    Public Class AeccSettingsValue
        Private ReadOnly _read As Func(Of AeccCoordinateUnitType)
        Private ReadOnly _write As Action(Of AeccCoordinateUnitType)

        Friend Sub New(read As Func(Of AeccCoordinateUnitType), write As Action(Of AeccCoordinateUnitType))
            _read = read
            _write = write
        End Sub

        Public Property Value As AeccCoordinateUnitType
            Get
                Return _read()
            End Get
            Set(value As AeccCoordinateUnitType)
                _write(value)
            End Set
        End Property
    End Class
End Namespace
