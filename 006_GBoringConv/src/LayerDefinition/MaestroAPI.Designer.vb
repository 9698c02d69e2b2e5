Option Strict Off
Option Explicit On

Namespace LayerDefinition

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True), _
 System.Xml.Serialization.XmlRootAttribute(Namespace:="", IsNullable:=False)> _
Public Class LayerDefinition

    Inherits LayerDefinitionType

    Private versionField As String

    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property version() As String
        Get
            Return Me.versionField
        End Get
        Set(ByVal value As String)
            Me.versionField = value
        End Set
    End Property

End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class LayerDefinitionType

    Inherits Object

    Private itemField As BaseLayerDefinitionType

    <System.Xml.Serialization.XmlElementAttribute("GridLayerDefinition", GetType(GridLayerDefinitionType)), _
     System.Xml.Serialization.XmlElementAttribute("DrawingLayerDefinition", GetType(DrawingLayerDefinitionType)), _
     System.Xml.Serialization.XmlElementAttribute("VectorLayerDefinition", GetType(VectorLayerDefinitionType))> _
    Public Property Item() As BaseLayerDefinitionType
        Get
            Return Me.itemField
        End Get
        Set(ByVal value As BaseLayerDefinitionType)
            Me.itemField = value
        End Set
    End Property

End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class DrawingLayerDefinitionType

    Inherits BaseLayerDefinitionType

    Private sheetField As String

    Private layerFilterField As String

    Private minScaleField As Double

    Private minScaleFieldSpecified As Boolean

    Private maxScaleField As Double

    Private maxScaleFieldSpecified As Boolean

    Public Property Sheet() As String
        Get
            Return Me.sheetField
        End Get
        Set(ByVal value As String)
            Me.sheetField = value
        End Set
    End Property

    Public Property LayerFilter() As String
        Get
            Return Me.layerFilterField
        End Get
        Set(ByVal value As String)
            Me.layerFilterField = value
        End Set
    End Property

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

End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlInclude(GetType(DrawingLayerDefinitionType)), _
 System.Xml.Serialization.XmlInclude(GetType(VectorLayerDefinitionType)), _
 System.Xml.Serialization.XmlInclude(GetType(GridLayerDefinitionType))> _
Public Class BaseLayerDefinitionType

    Inherits Object

    Private resourceIdField As String

    Private opacityField As Double

    Private opacityFieldSpecified As Boolean

    Public Property ResourceId() As String
        Get
            Return Me.resourceIdField
        End Get
        Set(ByVal value As String)
            Me.resourceIdField = value
        End Set
    End Property

    Public Property Opacity() As Double
        Get
            Return Me.opacityField
        End Get
        Set(ByVal value As Double)
            Me.opacityField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property OpacitySpecified() As Boolean
        Get
            Return Me.opacityFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.opacityFieldSpecified = value
        End Set
    End Property

End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([TypeName]:="AreaTypeStyleType")> _
Public Class AreaTypeStyleType1

    Inherits Object

    Private areaRuleField() As AreaRuleType

    <System.Xml.Serialization.XmlElementAttribute("AreaRule")> _
    Public Property AreaRule() As AreaRuleType()
        Get
            Return Me.areaRuleField
        End Get
        Set(ByVal value As AreaRuleType())
            Me.areaRuleField = value
        End Set
    End Property

End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class AreaRuleType

    Inherits Object

    Private legendLabelField As String

    Private filterField As String

    Private labelField As TextSymbolType

    Private itemField As AreaSymbolizationFillType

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

    <System.Xml.Serialization.XmlElementAttribute("AreaSymbolization2D")> _
    Public Property Item() As AreaSymbolizationFillType
        Get
            Return Me.itemField
        End Get
        Set(ByVal value As AreaSymbolizationFillType)
            Me.itemField = value
        End Set
    End Property

End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class TextSymbolType

    Inherits SymbolType

    Private textField As String
    Private fontNameField As String
    Private foregroundColorField As String
    Private backgroundColorField As String
    Private backgroundStyleField As BackgroundStyleType
    Private horizontalAlignmentField As String
    Private verticalAlignmentField As String
    Private boldField As String
    Private italicField As String
    Private underlinedField As String
    Private advancedPlacementField As TextSymbolTypeAdvancedPlacement

    Public Property Text() As String
        Get
            Return Me.textField
        End Get
        Set(ByVal value As String)
            Me.textField = value
        End Set
    End Property

    Public Property FontName() As String
        Get
            Return Me.fontNameField
        End Get
        Set(ByVal value As String)
            Me.fontNameField = value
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

    Public Property BackgroundStyle() As BackgroundStyleType
        Get
            Return Me.backgroundStyleField
        End Get
        Set(ByVal value As BackgroundStyleType)
            Me.backgroundStyleField = value
        End Set
    End Property

    Public Property HorizontalAlignment() As String
        Get
            Return Me.horizontalAlignmentField
        End Get
        Set(ByVal value As String)
            Me.horizontalAlignmentField = value
        End Set
    End Property

    Public Property VerticalAlignment() As String
        Get
            Return Me.verticalAlignmentField
        End Get
        Set(ByVal value As String)
            Me.verticalAlignmentField = value
        End Set
    End Property

    Public Property Bold() As String
        Get
            Return Me.boldField
        End Get
        Set(ByVal value As String)
            Me.boldField = value
        End Set
    End Property

    Public Property Italic() As String
        Get
            Return Me.italicField
        End Get
        Set(ByVal value As String)
            Me.italicField = value
        End Set
    End Property

    Public Property Underlined() As String
        Get
            Return Me.underlinedField
        End Get
        Set(ByVal value As String)
            Me.underlinedField = value
        End Set
    End Property

    Public Property AdvancedPlacement() As TextSymbolTypeAdvancedPlacement
        Get
            Return Me.advancedPlacementField
        End Get
        Set(ByVal value As TextSymbolTypeAdvancedPlacement)
            Me.advancedPlacementField = value
        End Set
    End Property

End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class TextSymbolTypeAdvancedPlacement

    Inherits Object

    Private scaleLimitField As Double

    Private scaleLimitFieldSpecified As Boolean

    Public Property ScaleLimit() As Double
        Get
            Return Me.scaleLimitField
        End Get
        Set(ByVal value As Double)
            Me.scaleLimitField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property ScaleLimitSpecified() As Boolean
        Get
            Return Me.scaleLimitFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.scaleLimitFieldSpecified = value
        End Set
    End Property

End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlInclude(GetType(BlockSymbolType)), _
 System.Xml.Serialization.XmlInclude(GetType(ImageSymbolType)), _
 System.Xml.Serialization.XmlInclude(GetType(W2DSymbolType)), _
 System.Xml.Serialization.XmlInclude(GetType(TextSymbolType)), _
 System.Xml.Serialization.XmlInclude(GetType(FontSymbolType)), _
 System.Xml.Serialization.XmlInclude(GetType(MarkSymbolType))> _
Public Class SymbolType

    Inherits Object

    Private unitField As LengthUnitType

    Private sizeContextField As SizeContextType

    Private sizeXField As String

    Private sizeYField As String

    Private rotationField As String

    Private maintainAspectField As Boolean

    Private maintainAspectFieldSpecified As Boolean

    Private insertionPointXField As String

    Private insertionPointYField As Double

    Private insertionPointYFieldSpecified As Boolean

    Public Property Unit() As LengthUnitType
        Get
            Return Me.unitField
        End Get
        Set(ByVal value As LengthUnitType)
            Me.unitField = value
        End Set
    End Property

    Public Property SizeContext() As SizeContextType
        Get
            Return Me.sizeContextField
        End Get
        Set(ByVal value As SizeContextType)
            Me.sizeContextField = value
        End Set
    End Property

    Public Property SizeX() As String
        Get
            Return Me.sizeXField
        End Get
        Set(ByVal value As String)
            Me.sizeXField = value
        End Set
    End Property

    Public Property SizeY() As String
        Get
            Return Me.sizeYField
        End Get
        Set(ByVal value As String)
            Me.sizeYField = value
        End Set
    End Property

    Public Property Rotation() As String
        Get
            Return Me.rotationField
        End Get
        Set(ByVal value As String)
            Me.rotationField = value
        End Set
    End Property

    Public Property MaintainAspect() As Boolean
        Get
            Return Me.maintainAspectField
        End Get
        Set(ByVal value As Boolean)
            Me.maintainAspectField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property MaintainAspectSpecified() As Boolean
        Get
            Return Me.maintainAspectFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.maintainAspectFieldSpecified = value
        End Set
    End Property

    Public Property InsertionPointX() As String
        Get
            Return Me.insertionPointXField
        End Get
        Set(ByVal value As String)
            Me.insertionPointXField = value
        End Set
    End Property

    Public Property InsertionPointY() As Double
        Get
            Return Me.insertionPointYField
        End Get
        Set(ByVal value As Double)
            Me.insertionPointYField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property InsertionPointYSpecified() As Boolean
        Get
            Return Me.insertionPointYFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.insertionPointYFieldSpecified = value
        End Set
    End Property

End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class BlockSymbolType

    Inherits SymbolType

    Private drawingNameField As String

    Private blockNameField As String

    Private blockColorField As String

    Private layerColorField As String

    Public Property DrawingName() As String
        Get
            Return Me.drawingNameField
        End Get
        Set(ByVal value As String)
            Me.drawingNameField = value
        End Set
    End Property

    Public Property BlockName() As String
        Get
            Return Me.blockNameField
        End Get
        Set(ByVal value As String)
            Me.blockNameField = value
        End Set
    End Property

    Public Property BlockColor() As String
        Get
            Return Me.blockColorField
        End Get
        Set(ByVal value As String)
            Me.blockColorField = value
        End Set
    End Property

    Public Property LayerColor() As String
        Get
            Return Me.layerColorField
        End Get
        Set(ByVal value As String)
            Me.layerColorField = value
        End Set
    End Property

End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class W2DSymbolType

    Inherits SymbolType

    Private w2DSymbolField As W2DSymbolTypeW2DSymbol

    Private fillColorField As String

    Private lineColorField As String

    Private textColorField As String

    Public Property W2DSymbol() As W2DSymbolTypeW2DSymbol
        Get
            Return Me.w2DSymbolField
        End Get
        Set(ByVal value As W2DSymbolTypeW2DSymbol)
            Me.w2DSymbolField = value
        End Set
    End Property

    Public Property FillColor() As String
        Get
            Return Me.fillColorField
        End Get
        Set(ByVal value As String)
            Me.fillColorField = value
        End Set
    End Property

    Public Property LineColor() As String
        Get
            Return Me.lineColorField
        End Get
        Set(ByVal value As String)
            Me.lineColorField = value
        End Set
    End Property

    Public Property TextColor() As String
        Get
            Return Me.textColorField
        End Get
        Set(ByVal value As String)
            Me.textColorField = value
        End Set
    End Property

End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class W2DSymbolTypeW2DSymbol

    Inherits Object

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

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class FontSymbolType

    Inherits SymbolType

    Private fontNameField As String

    Private characterField As String

    Private boldField As Boolean

    Private boldFieldSpecified As Boolean

    Private italicField As Boolean

    Private italicFieldSpecified As Boolean

    Private underlinedField As Boolean

    Private underlinedFieldSpecified As Boolean

    Private foregroundColorField As String

    Public Property FontName() As String
        Get
            Return Me.fontNameField
        End Get
        Set(ByVal value As String)
            Me.fontNameField = value
        End Set
    End Property

    Public Property Character() As String
        Get
            Return Me.characterField
        End Get
        Set(ByVal value As String)
            Me.characterField = value
        End Set
    End Property

    Public Property Bold() As Boolean
        Get
            Return Me.boldField
        End Get
        Set(ByVal value As Boolean)
            Me.boldField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property BoldSpecified() As Boolean
        Get
            Return Me.boldFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.boldFieldSpecified = value
        End Set
    End Property

    Public Property Italic() As Boolean
        Get
            Return Me.italicField
        End Get
        Set(ByVal value As Boolean)
            Me.italicField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property ItalicSpecified() As Boolean
        Get
            Return Me.italicFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.italicFieldSpecified = value
        End Set
    End Property

    Public Property Underlined() As Boolean
        Get
            Return Me.underlinedField
        End Get
        Set(ByVal value As Boolean)
            Me.underlinedField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property UnderlinedSpecified() As Boolean
        Get
            Return Me.underlinedFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.underlinedFieldSpecified = value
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

End Class

End Namespace
