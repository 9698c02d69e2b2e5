' Maps an XML layer-definition schema onto plain classes that XmlSerializer reads and writes;
' every property only stores and returns its backing field, so all mapping rules come from the
' attributes. A vector layer holds VectorScaleRange entries. Each entry holds area, point or line
' type styles, whose rules pair a filter and label with symbolization. A grid layer holds
' GridScaleRange entries with surface and color styles, whose color rules end in a GridColorType
' choice. Optional numbers use a paired XmlIgnore'd Specified flag that decides whether the
' element is written, and polymorphic members choose their XML element name from the runtime type
' of the value.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace LayerDefinition

''' <summary>
''' Image symbol whose single Item is either a reference element or inline bytes; the serializer
''' tells the two apart by element name alone.
''' </summary>
<System.Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
Public Class ImageSymbolType
    Inherits GBoringConv.LayerDefinition.SymbolType

    ''' <summary>
    ''' Holds an ImageSymbolTypeImage or a Byte array; a value of any other type makes serialization
    ''' fail, because only these two types are declared on Item.
    ''' </summary>
    Private itemField As Object

    ''' <summary>
    ''' On read, an &lt;Image&gt; element yields an ImageSymbolTypeImage and a &lt;Content&gt;
    ''' element yields a Byte array decoded from hexBinary text. On write, the runtime type picks
    ''' the tag. For example, bytes 0x0A,0xFF are written as &lt;Content&gt;0AFF&lt;/Content&gt;.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Image", GetType(ImageSymbolTypeImage)), _
     System.Xml.Serialization.XmlElementAttribute("Content", GetType(Byte()), DataType:="hexBinary")> _
    Public Property Item() As Object
        Get
            Return Me.itemField
        End Get
        Set(ByVal value As Object)
            Me.itemField = value
        End Set
    End Property
End Class

''' <summary>
''' Reference to an image held elsewhere. AnonymousType makes it the nested content of the
''' &lt;Image&gt; element rather than a named XML type.
''' </summary>
<System.Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class ImageSymbolTypeImage
    ''' <summary>
    ''' Declared as Object with no type list, so the serializer, not this class, decides what
    ''' runtime type comes back; code reading ResourceId or LibraryItemName should check the type
    ''' before casting.
    ''' </summary>
    Private resourceIdField As Object

    Private libraryItemNameField As Object

    Public Property ResourceId() As Object
        Get
            Return Me.resourceIdField
        End Get
        Set(ByVal value As Object)
            Me.resourceIdField = value
        End Set
    End Property

    Public Property LibraryItemName() As Object
        Get
            Return Me.libraryItemNameField
        End Get
        Set(ByVal value As Object)
            Me.libraryItemNameField = value
        End Set
    End Property
End Class

''' <summary>
''' Mark symbol made of a shape, a fill and an edge stroke; any of the three left as Nothing is
''' simply omitted from the XML.
''' </summary>
<System.Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class MarkSymbolType
    Inherits GBoringConv.LayerDefinition.SymbolType

    Private shapeField As ShapeType

    Private fillField As FillType

    Private edgeField As StrokeType

    ''' <summary>
    ''' The serializer writes elements in declaration order, so Shape, Fill and Edge come out in
    ''' that sequence; reordering these properties changes the element order the schema expects.
    ''' </summary>
    Public Property Shape() As ShapeType
        Get
            Return Me.shapeField
        End Get
        Set(ByVal value As ShapeType)
            Me.shapeField = value
        End Set
    End Property

    Public Property Fill() As FillType
        Get
            Return Me.fillField
        End Get
        Set(ByVal value As FillType)
            Me.fillField = value
        End Set
    End Property

    Public Property Edge() As StrokeType
        Get
            Return Me.edgeField
        End Get
        Set(ByVal value As StrokeType)
            Me.edgeField = value
        End Set
    End Property
End Class

''' <summary>
''' Fill description kept entirely as text: pattern and colors are neither parsed nor checked here,
''' so whatever string is read is written back unchanged.
''' </summary>
<System.Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
Public Class FillType
    Private fillPatternField As String

    Private foregroundColorField As String

    Private backgroundColorField As String

    Public Property FillPattern() As String
        Get
            Return Me.fillPatternField
        End Get
        Set(ByVal value As String)
            Me.fillPatternField = value
        End Set
    End Property

    Public Property ForegroundColor() As String
        Get
            Return Me.foregroundColorField
        End Get
        Set(ByVal value As String)
            Me.foregroundColorField = value
        End Set
    End Property

    Public Property BackgroundColor() As String
        Get
            Return Me.backgroundColorField
        End Get
        Set(ByVal value As String)
            Me.backgroundColorField = value
        End Set
    End Property
End Class

''' <summary>
''' Line stroke settings. Thickness is a String, not a number, so any text in the XML round-trips
''' untouched, and Unit states the length unit of that thickness.
''' </summary>
<System.Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
Public Class StrokeType
    Private lineStyleField As String

    Private thicknessField As String

    Private colorField As String

    Private unitField As LengthUnitType

    Public Property LineStyle() As String
        Get
            Return Me.lineStyleField
        End Get
        Set(ByVal value As String)
            Me.lineStyleField = value
        End Set
    End Property

    Public Property Thickness() As String
        Get
            Return Me.thicknessField
        End Get
        Set(ByVal value As String)
            Me.thicknessField = value
        End Set
    End Property

    Public Property Color() As String
        Get
            Return Me.colorField
        End Get
        Set(ByVal value As String)
            Me.colorField = value
        End Set
    End Property

    Public Property Unit() As LengthUnitType
        Get
            Return Me.unitField
        End Get
        Set(ByVal value As LengthUnitType)
            Me.unitField = value
        End Set
    End Property
End Class

''' <summary>
''' Concrete area symbolization that adds a fill and an outline stroke to the empty base type;
''' either may be Nothing and is then left out.
''' </summary>
<System.Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
Public Class AreaSymbolizationFillType
    Inherits GBoringConv.LayerDefinition.AreaSymbolizationType

    Private fillField As FillType

    Private strokeField As StrokeType

    Public Property Fill() As FillType
        Get
            Return Me.fillField
        End Get
        Set(ByVal value As FillType)
            Me.fillField = value
        End Set
    End Property

    Public Property Stroke() As StrokeType
        Get
            Return Me.strokeField
        End Get
        Set(ByVal value As StrokeType)
            Me.strokeField = value
        End Set
    End Property
End Class

''' <summary>
''' Empty base for area symbolization. XmlInclude registers AreaSymbolizationFillType so an instance
''' of it can sit where the base type is declared; the serializer then marks it with xsi:type.
''' Without the attribute, serializing such an instance fails.
''' </summary>
<System.Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.Xml.Serialization.XmlIncludeAttribute(GetType(AreaSymbolizationFillType))> _
Public Class AreaSymbolizationType
End Class

''' <summary>
''' One scale band of a grid layer, with optional bounds and the surface and color styling that
''' apply inside it.
''' </summary>
<System.Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class GridScaleRangeType
    ''' <summary>
    ''' MinScale and MaxScale each pair with a Specified flag. With MinScale = 0 and
    ''' MinScaleSpecified = False, no MinScale element is written, so a missing bound and a bound of
    ''' 0 differ only by the flag. On read, the serializer sets the flag to True when the element is
    ''' present.
    ''' </summary>
    Private minScaleField As Double

    Private minScaleFieldSpecified As Boolean

    Private maxScaleField As Double

    Private maxScaleFieldSpecified As Boolean

    Private surfaceStyleField As GridSurfaceStylizationType

    Private colorStyleField As GridColorStylizationType

    ''' <summary>
    ''' RebuildFactor has no Specified partner, so it is always written, as 0 if never set.
    ''' </summary>
    Private rebuildFactorField As Double

    Public Property MinScale() As Double
        Get
            Return Me.minScaleField
        End Get
        Set(ByVal value As Double)
            Me.minScaleField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlIgnore keeps the flag from becoming an element of its own; the serializer still finds it
    ''' through the &lt;Name&gt;Specified naming pattern, so renaming either member breaks the link.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property MinScaleSpecified() As Boolean
        Get
            Return Me.minScaleFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.minScaleFieldSpecified = value
        End Set
    End Property

    Public Property MaxScale() As Double
        Get
            Return Me.maxScaleField
        End Get
        Set(ByVal value As Double)
            Me.maxScaleField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property MaxScaleSpecified() As Boolean
        Get
            Return Me.maxScaleFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.maxScaleFieldSpecified = value
        End Set
    End Property

    Public Property SurfaceStyle() As GridSurfaceStylizationType
        Get
            Return Me.surfaceStyleField
        End Get
        Set(ByVal value As GridSurfaceStylizationType)
            Me.surfaceStyleField = value
        End Set
    End Property

    Public Property ColorStyle() As GridColorStylizationType
        Get
            Return Me.colorStyleField
        End Get
        Set(ByVal value As GridColorStylizationType)
            Me.colorStyleField = value
        End Set
    End Property

    Public Property RebuildFactor() As Double
        Get
            Return Me.rebuildFactorField
        End Get
        Set(ByVal value As Double)
            Me.rebuildFactorField = value
        End Set
    End Property
End Class

''' <summary>
''' Surface styling of a grid band. Band names the source band as text, and ZeroValue and Scale are
''' optional through their Specified flags.
''' </summary>
<System.Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class GridSurfaceStylizationType
    Private bandField As String

    ''' <summary>
    ''' Written only when ZeroValueSpecified is True; setting ZeroValue alone changes nothing in the
    ''' output.
    ''' </summary>
    Private zeroValueField As Double

    Private zeroValueFieldSpecified As Boolean

    Private scaleField As Double

    Private scaleFieldSpecified As Boolean

    ''' <summary>
    ''' Plain text, passed through without any color parsing.
    ''' </summary>
    Private defaultColorField As String

    Public Property Band() As String
        Get
            Return Me.bandField
        End Get
        Set(ByVal value As String)
            Me.bandField = value
        End Set
    End Property

    Public Property ZeroValue() As Double
        Get
            Return Me.zeroValueField
        End Get
        Set(ByVal value As Double)
            Me.zeroValueField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property ZeroValueSpecified() As Boolean
        Get
            Return Me.zeroValueFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.zeroValueFieldSpecified = value
        End Set
    End Property

    Public Property Scale() As Double
        Get
            Return Me.scaleField
        End Get
        Set(ByVal value As Double)
            Me.scaleField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property ScaleSpecified() As Boolean
        Get
            Return Me.scaleFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.scaleFieldSpecified = value
        End Set
    End Property

    Public Property DefaultColor() As String
        Get
            Return Me.defaultColorField
        End Get
        Set(ByVal value As String)
            Me.defaultColorField = value
        End Set
    End Property
End Class

''' <summary>
''' Color styling of a grid band: optional hillshade, a transparency color, optional brightness and
''' contrast factors, and an ordered list of color rules.
''' </summary>
<System.Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
Public Class GridColorStylizationType
    Private hillshadeField As HillshadeType

    ''' <summary>
    ''' Untyped Object with no element type list, so the serializer decides what comes back on read;
    ''' callers should check the type before use.
    ''' </summary>
    Private transparencyColorField As Object

    ''' <summary>
    ''' BrightnessFactor and ContrastFactor are written only when their Specified flags are True.
    ''' </summary>
    Private brightnessFactorField As Double

    Private brightnessFactorFieldSpecified As Boolean

    Private contrastFactorField As Double

    Private contrastFactorFieldSpecified As Boolean

    Private colorRuleField() As GridColorRuleType

    Public Property Hillshade() As HillshadeType
        Get
            Return Me.hillshadeField
        End Get
        Set(ByVal value As HillshadeType)
            Me.hillshadeField = value
        End Set
    End Property

    Public Property TransparencyColor() As Object
        Get
            Return Me.transparencyColorField
        End Get
        Set(ByVal value As Object)
            Me.transparencyColorField = value
        End Set
    End Property

    Public Property BrightnessFactor() As Double
        Get
            Return Me.brightnessFactorField
        End Get
        Set(ByVal value As Double)
            Me.brightnessFactorField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property BrightnessFactorSpecified() As Boolean
        Get
            Return Me.brightnessFactorFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.brightnessFactorFieldSpecified = value
        End Set
    End Property

    Public Property ContrastFactor() As Double
        Get
            Return Me.contrastFactorField
        End Get
        Set(ByVal value As Double)
            Me.contrastFactorField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property ContrastFactorSpecified() As Boolean
        Get
            Return Me.contrastFactorFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.contrastFactorFieldSpecified = value
        End Set
    End Property

    ''' <summary>
    ''' Each rule is written as its own repeated &lt;ColorRule&gt; element with no wrapping list
    ''' element, and array order is kept in both directions. A Nothing array writes no rules.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("ColorRule")> _
    Public Property ColorRule() As GridColorRuleType()
        Get
            Return Me.colorRuleField
        End Get
        Set(ByVal value As GridColorRuleType())
            Me.colorRuleField = value
        End Set
    End Property
End Class

''' <summary>
''' Hillshade settings. Azimuth and Altitude have no Specified flags and are always written (0 by
''' default), while ScaleFactor is optional.
''' </summary>
<System.Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
Public Class HillshadeType
    Private bandField As String

    Private azimuthField As Double

    Private altitudeField As Double

    Private scaleFactorField As Double

    ''' <summary>
    ''' Must be True for ScaleFactor to reach the XML; it is set to True on read whenever the
    ''' element exists.
    ''' </summary>
    Private scaleFactorFieldSpecified As Boolean

    Public Property Band() As String
        Get
            Return Me.bandField
        End Get
        Set(ByVal value As String)
            Me.bandField = value
        End Set
    End Property

    Public Property Azimuth() As Double
        Get
            Return Me.azimuthField
        End Get
        Set(ByVal value As Double)
            Me.azimuthField = value
        End Set
    End Property

    Public Property Altitude() As Double
        Get
            Return Me.altitudeField
        End Get
        Set(ByVal value As Double)
            Me.altitudeField = value
        End Set
    End Property

    Public Property ScaleFactor() As Double
        Get
            Return Me.scaleFactorField
        End Get
        Set(ByVal value As Double)
            Me.scaleFactorField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property ScaleFactorSpecified() As Boolean
        Get
            Return Me.scaleFactorFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.scaleFactorFieldSpecified = value
        End Set
    End Property
End Class

''' <summary>
''' One grid color rule: a legend label, a filter string, an optional text label and the color it
''' assigns.
''' </summary>
<System.Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class GridColorRuleType
    Private legendLabelField As String

    Private filterField As String

    Private labelField As TextSymbolType

    Private colorField As GridColorType

    Public Property LegendLabel() As String
        Get
            Return Me.legendLabelField
        End Get
        Set(ByVal value As String)
            Me.legendLabelField = value
        End Set
    End Property

    Public Property Filter() As String
        Get
            Return Me.filterField
        End Get
        Set(ByVal value As String)
            Me.filterField = value
        End Set
    End Property

    Public Property Label() As TextSymbolType
        Get
            Return Me.labelField
        End Get
        Set(ByVal value As TextSymbolType)
            Me.labelField = value
        End Set
    End Property

    Public Property Color() As GridColorType
        Get
            Return Me.colorField
        End Get
        Set(ByVal value As GridColorType)
            Me.colorField = value
        End Set
    End Property
End Class

''' <summary>
''' Holds exactly one of three color sources: an explicit color string, a single band name, or
''' separate red, green and blue bands.
''' </summary>
<System.Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class GridColorType
    Private itemField As Object

    ''' <summary>
    ''' ExplicitColor and Band both map to String, so the runtime type alone cannot choose the
    ''' element. XmlChoiceIdentifier makes the serializer take the tag from this ItemChoiceType
    ''' value instead, so code that sets Item to a String must also set ItemElementName to match. On
    ''' read, both are filled together.
    ''' </summary>
    Private itemElementNameField As ItemChoiceType

    <System.Xml.Serialization.XmlElementAttribute("ExplicitColor", GetType(String)), _
     System.Xml.Serialization.XmlElementAttribute("Band", GetType(String)), _
     System.Xml.Serialization.XmlElementAttribute("Bands", GetType(GridColorBandsType)), _
     System.Xml.Serialization.XmlChoiceIdentifierAttribute("ItemElementName")> _
    Public Property Item() As Object
        Get
            Return Me.itemField
        End Get
        Set(ByVal value As Object)
            Me.itemField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property ItemElementName() As ItemChoiceType
        Get
            Return Me.itemElementNameField
        End Get
        Set(ByVal value As ItemChoiceType)
            Me.itemElementNameField = value
        End Set
    End Property
End Class

''' <summary>
''' Three per-channel band mappings that together form an RGB color source; each may be Nothing and
''' is then omitted.
''' </summary>
<System.Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class GridColorBandsType
    Private redBandField As ChannelBandType

    Private greenBandField As ChannelBandType

    Private blueBandField As ChannelBandType

    Public Property RedBand() As ChannelBandType
        Get
            Return Me.redBandField
        End Get
        Set(ByVal value As ChannelBandType)
            Me.redBandField = value
        End Set
    End Property

    Public Property GreenBand() As ChannelBandType
        Get
            Return Me.greenBandField
        End Get
        Set(ByVal value As ChannelBandType)
            Me.greenBandField = value
        End Set
    End Property

    Public Property BlueBand() As ChannelBandType
        Get
            Return Me.blueBandField
        End Get
        Set(ByVal value As ChannelBandType)
            Me.blueBandField = value
        End Set
    End Property
End Class

''' <summary>
''' Maps one grid band onto a color channel. Each of the four range values is optional through its
''' own Specified flag and is written only when that flag is True.
''' </summary>
<System.Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
Public Class ChannelBandType
    Private bandField As String

    Private lowBandField As Double

    Private lowBandFieldSpecified As Boolean

    Private highBandField As Double

    Private highBandFieldSpecified As Boolean

    ''' <summary>
    ''' LowChannel and HighChannel are Byte, so only 0 to 255 fit. A larger number in the XML makes
    ''' deserialization fail instead of being clamped.
    ''' </summary>
    Private lowChannelField As Byte

    Private lowChannelFieldSpecified As Boolean

    Private highChannelField As Byte

    Private highChannelFieldSpecified As Boolean

    Public Property Band() As String
        Get
            Return Me.bandField
        End Get
        Set(ByVal value As String)
            Me.bandField = value
        End Set
    End Property

    Public Property LowBand() As Double
        Get
            Return Me.lowBandField
        End Get
        Set(ByVal value As Double)
            Me.lowBandField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property LowBandSpecified() As Boolean
        Get
            Return Me.lowBandFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.lowBandFieldSpecified = value
        End Set
    End Property

    Public Property HighBand() As Double
        Get
            Return Me.highBandField
        End Get
        Set(ByVal value As Double)
            Me.highBandField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property HighBandSpecified() As Boolean
        Get
            Return Me.highBandFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.highBandFieldSpecified = value
        End Set
    End Property

    Public Property LowChannel() As Byte
        Get
            Return Me.lowChannelField
        End Get
        Set(ByVal value As Byte)
            Me.lowChannelField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property LowChannelSpecified() As Boolean
        Get
            Return Me.lowChannelFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.lowChannelFieldSpecified = value
        End Set
    End Property

    Public Property HighChannel() As Byte
        Get
            Return Me.highChannelField
        End Get
        Set(ByVal value As Byte)
            Me.highChannelField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property HighChannelSpecified() As Boolean
        Get
            Return Me.highChannelFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.highChannelFieldSpecified = value
        End Set
    End Property
End Class

''' <summary>
''' Line styling for a scale range as an ordered list of rules, each written as a repeated
''' &lt;LineRule&gt; element.
''' </summary>
<System.Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
Public Class LineTypeStyleType
    Private lineRuleField() As LineRuleType

    <System.Xml.Serialization.XmlElementAttribute("LineRule")> _
    Public Property LineRule() As LineRuleType()
        Get
            Return Me.lineRuleField
        End Get
        Set(ByVal value As LineRuleType())
            Me.lineRuleField = value
        End Set
    End Property
End Class

''' <summary>
''' One line rule: a legend label, a filter string, an optional label and one or more strokes.
''' </summary>
<System.Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
Public Class LineRuleType
    Private legendLabelField As String

    Private filterField As String

    Private labelField As TextSymbolType

    Private itemsField() As StrokeType

    Public Property LegendLabel() As String
        Get
            Return Me.legendLabelField
        End Get
        Set(ByVal value As String)
            Me.legendLabelField = value
        End Set
    End Property

    Public Property Filter() As String
        Get
            Return Me.filterField
        End Get
        Set(ByVal value As String)
            Me.filterField = value
        End Set
    End Property

    Public Property Label() As TextSymbolType
        Get
            Return Me.labelField
        End Get
        Set(ByVal value As TextSymbolType)
            Me.labelField = value
        End Set
    End Property

    ''' <summary>
    ''' The property is named Items, but each stroke is written as a repeated
    ''' &lt;LineSymbolization2D&gt; element. The element name comes from this attribute, so renaming
    ''' the property does not change the XML.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("LineSymbolization2D")> _
    Public Property Items() As StrokeType()
        Get
            Return Me.itemsField
        End Get
        Set(ByVal value As StrokeType())
            Me.itemsField = value
        End Set
    End Property
End Class

''' <summary>
''' Has no members, so an instance serializes as an empty element.
''' </summary>
<System.Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class PointSymbolizationType
End Class

''' <summary>
''' Wraps one point symbol chosen among five SymbolType subclasses.
''' </summary>
<System.Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
Public Class PointSymbolization2DType
    Private itemField As SymbolType

    ''' <summary>
    ''' On write, the runtime type picks the tag: a MarkSymbolType becomes &lt;Mark&gt; and an
    ''' ImageSymbolType becomes &lt;Image&gt;. On read, the tag picks the class. A SymbolType
    ''' subclass not listed here cannot be serialized through this property.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("Block", GetType(BlockSymbolType)), _
     System.Xml.Serialization.XmlElementAttribute("W2D", GetType(W2DSymbolType)), _
     System.Xml.Serialization.XmlElementAttribute("Image", GetType(ImageSymbolType)), _
     System.Xml.Serialization.XmlElementAttribute("Font", GetType(FontSymbolType)), _
     System.Xml.Serialization.XmlElementAttribute("Mark", GetType(MarkSymbolType))> _
    Public Property Item() As SymbolType
        Get
            Return Me.itemField
        End Get
        Set(ByVal value As SymbolType)
            Me.itemField = value
        End Set
    End Property
End Class

''' <summary>
''' One point rule: a legend label, a filter string, an optional label and a single point
''' symbolization.
''' </summary>
<System.Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
Public Class PointRuleType
    Private legendLabelField As String

    Private filterField As String

    Private labelField As TextSymbolType

    Private itemField As PointSymbolization2DType

    Public Property LegendLabel() As String
        Get
            Return Me.legendLabelField
        End Get
        Set(ByVal value As String)
            Me.legendLabelField = value
        End Set
    End Property

    Public Property Filter() As String
        Get
            Return Me.filterField
        End Get
        Set(ByVal value As String)
            Me.filterField = value
        End Set
    End Property

    Public Property Label() As TextSymbolType
        Get
            Return Me.labelField
        End Get
        Set(ByVal value As TextSymbolType)
            Me.labelField = value
        End Set
    End Property

    ''' <summary>
    ''' A single element, not a list: at most one &lt;PointSymbolization2D&gt; per rule.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("PointSymbolization2D")> _
    Public Property Item() As PointSymbolization2DType
        Get
            Return Me.itemField
        End Get
        Set(ByVal value As PointSymbolization2DType)
            Me.itemField = value
        End Set
    End Property
End Class

''' <summary>
''' Point styling for a scale range. The two Booleans have no Specified flags, so they are always
''' written, as False by default.
''' </summary>
<System.Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class PointTypeStyleType
    Private displayAsTextField As Boolean

    Private allowOverpostField As Boolean

    Private pointRuleField() As PointRuleType

    Public Property DisplayAsText() As Boolean
        Get
            Return Me.displayAsTextField
        End Get
        Set(ByVal value As Boolean)
            Me.displayAsTextField = value
        End Set
    End Property

    Public Property AllowOverpost() As Boolean
        Get
            Return Me.allowOverpostField
        End Get
        Set(ByVal value As Boolean)
            Me.allowOverpostField = value
        End Set
    End Property

    ''' <summary>
    ''' Repeated &lt;PointRule&gt; elements in array order, with no wrapper element.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute("PointRule")> _
    Public Property PointRule() As PointRuleType()
        Get
            Return Me.pointRuleField
        End Get
        Set(ByVal value As PointRuleType())
            Me.pointRuleField = value
        End Set
    End Property
End Class

''' <summary>
''' One scale band of a vector layer, with optional bounds and a mixed list of type styles.
''' </summary>
<System.Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
Public Class VectorScaleRangeType
    Private minScaleField As Double

    Private minScaleFieldSpecified As Boolean

    Private maxScaleField As Double

    Private maxScaleFieldSpecified As Boolean

    ''' <summary>
    ''' One array holds area, point and line type styles side by side. Each entry's runtime type
    ''' picks its tag (AreaTypeStyleType1 becomes &lt;AreaTypeStyle&gt;), and array order is kept,
    ''' so the XML sequence follows the array exactly.
    ''' </summary>
    Private itemsField() As Object

    Public Property MinScale() As Double
        Get
            Return Me.minScaleField
        End Get
        Set(ByVal value As Double)
            Me.minScaleField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property MinScaleSpecified() As Boolean
        Get
            Return Me.minScaleFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.minScaleFieldSpecified = value
        End Set
    End Property

    Public Property MaxScale() As Double
        Get
            Return Me.maxScaleField
        End Get
        Set(ByVal value As Double)
            Me.maxScaleField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property MaxScaleSpecified() As Boolean
        Get
            Return Me.maxScaleFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.maxScaleFieldSpecified = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("AreaTypeStyle", GetType(AreaTypeStyleType1)), _
     System.Xml.Serialization.XmlElementAttribute("PointTypeStyle", GetType(PointTypeStyleType)), _
     System.Xml.Serialization.XmlElementAttribute("LineTypeStyle", GetType(LineTypeStyleType))> _
    Public Property Items() As Object()
        Get
            Return Me.itemsField
        End Get
        Set(ByVal value As Object())
            Me.itemsField = value
        End Set
    End Property
End Class

''' <summary>
''' Name and value text pair, used for property mappings.
''' </summary>
<System.Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class NameStringPairType
    Private nameField As String

    Private valueField As String

    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As String)
            Me.nameField = value
        End Set
    End Property

    Public Property Value() As String
        Get
            Return Me.valueField
        End Get
        Set(ByVal value As String)
            Me.valueField = value
        End Set
    End Property
End Class

''' <summary>
''' Grid layer definition. The serializer writes the inherited BaseLayerDefinitionType members
''' before the ones declared here.
''' </summary>
<System.Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class GridLayerDefinitionType
    Inherits GBoringConv.LayerDefinition.BaseLayerDefinitionType

    Private featureNameField As String

    Private geometryField As String

    Private filterField As String

    ''' <summary>
    ''' Scale bands written as repeated &lt;GridScaleRange&gt; elements in array order.
    ''' </summary>
    Private gridScaleRangeField() As GridScaleRangeType

    Public Property FeatureName() As String
        Get
            Return Me.featureNameField
        End Get
        Set(ByVal value As String)
            Me.featureNameField = value
        End Set
    End Property

    Public Property Geometry() As String
        Get
            Return Me.geometryField
        End Get
        Set(ByVal value As String)
            Me.geometryField = value
        End Set
    End Property

    Public Property Filter() As String
        Get
            Return Me.filterField
        End Get
        Set(ByVal value As String)
            Me.filterField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("GridScaleRange")> _
    Public Property GridScaleRange() As GridScaleRangeType()
        Get
            Return Me.gridScaleRangeField
        End Get
        Set(ByVal value As GridScaleRangeType())
            Me.gridScaleRangeField = value
        End Set
    End Property
End Class

''' <summary>
''' Vector layer definition adding feature source, filter, property mappings, geometry, link and
''' tooltip text, and its scale bands on top of the base layer members.
''' </summary>
<System.Serializable()> _
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
<System.ComponentModel.DesignerCategoryAttribute("code")> _
<System.Diagnostics.DebuggerStepThroughAttribute()> _
Public Class VectorLayerDefinitionType
    Inherits GBoringConv.LayerDefinition.BaseLayerDefinitionType

    Private featureNameField As String

    Private featureNameTypeField As FeatureNameType

    Private filterField As String

    ''' <summary>
    ''' Written as repeated &lt;PropertyMapping&gt; name and value pairs, one per array entry, in
    ''' array order.
    ''' </summary>
    Private propertyMappingField() As NameStringPairType

    Private geometryField As String

    Private urlField As String

    Private toolTipField As String

    ''' <summary>
    ''' Scale bands written as repeated &lt;VectorScaleRange&gt; elements; a Nothing array writes
    ''' none.
    ''' </summary>
    Private vectorScaleRangeField() As VectorScaleRangeType

    Public Property FeatureName() As String
        Get
            Return Me.featureNameField
        End Get
        Set(ByVal value As String)
            Me.featureNameField = value
        End Set
    End Property

    Public Property FeatureNameType() As FeatureNameType
        Get
            Return Me.featureNameTypeField
        End Get
        Set(ByVal value As FeatureNameType)
            Me.featureNameTypeField = value
        End Set
    End Property

    Public Property Filter() As String
        Get
            Return Me.filterField
        End Get
        Set(ByVal value As String)
            Me.filterField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("PropertyMapping")> _
    Public Property PropertyMapping() As NameStringPairType()
        Get
            Return Me.propertyMappingField
        End Get
        Set(ByVal value As NameStringPairType())
            Me.propertyMappingField = value
        End Set
    End Property

    Public Property Geometry() As String
        Get
            Return Me.geometryField
        End Get
        Set(ByVal value As String)
            Me.geometryField = value
        End Set
    End Property

    Public Property Url() As String
        Get
            Return Me.urlField
        End Get
        Set(ByVal value As String)
            Me.urlField = value
        End Set
    End Property

    Public Property ToolTip() As String
        Get
            Return Me.toolTipField
        End Get
        Set(ByVal value As String)
            Me.toolTipField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("VectorScaleRange")> _
    Public Property VectorScaleRange() As VectorScaleRangeType()
        Get
            Return Me.vectorScaleRangeField
        End Get
        Set(ByVal value As VectorScaleRangeType())
            Me.vectorScaleRangeField = value
        End Set
    End Property
End Class
End Namespace
