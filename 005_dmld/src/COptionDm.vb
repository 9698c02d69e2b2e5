''' <summary>
''' Holds option settings as public fields with defaults (scale 1.0, zero base offsets, layer names,
''' both flags on), typed partly by the three nested enums.
''' </summary>
Public Class COptionDm
    Public GeoScale As Double = 1.0
    Public BaseX As Double = 0.0
    Public BaseY As Double = 0.0
    Public LayFrame As String = "frame"
    Public LayFrmID As String = "frameid"
    Public drw3D As Boolean = True
    Public zokusei As Boolean = True
    Public ZokuseiUnit As eZokuseiUnit = eZokuseiUnit.mm
    Public MapSym As eMapSymbole = eMapSymbole.na
    Public FolderExt As eFolderSelct = eFolderSelct.DM
    Public FloderDefualtPath As String = "C:\"

    '図郭タイプ
    Public Enum eMapSymbole
        na = 0
        cir = 1
        pnt = 2
        no = 3
    End Enum

    '属性単位
    Public Enum eZokuseiUnit
        mm = 0
        cm = 1
        m = 2
    End Enum

    'データ選択
    Public Enum eFolderSelct
        ''' <summary>
        ''' Numbering starts at 1, so this type's default value 0 matches no member; FolderExt
        ''' therefore gets DM explicitly.
        ''' </summary>
        DM = 1
        DMF = 2
        SIN = 3
        KIH = 4
        ALL = 5
    End Enum


End Class
