Option Strict Off
Option Explicit On

Namespace FeatureSource

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlRootAttribute("FeatureSource", Namespace:="", IsNullable:=False)> _
Public Class FeatureSourceType

    Inherits Object

    Private providerField As String

    Private parameterField() As NameValuePairType

    Private supplementalSpatialContextInfoField() As SpatialContextType

    Private configurationDocumentField As String

    Private longTransactionField As String

    Private extensionField() As FeatureSourceTypeExtension

    Private versionField As String

    Public Property Provider() As String
        Get
            Return Me.providerField
        End Get
        Set(ByVal value As String)
            Me.providerField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("Parameter")> _
    Public Property Parameter() As NameValuePairType()
        Get
            Return Me.parameterField
        End Get
        Set(ByVal value As NameValuePairType())
            Me.parameterField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("SupplementalSpatialContextInfo")> _
    Public Property SupplementalSpatialContextInfo() As SpatialContextType()
        Get
            Return Me.supplementalSpatialContextInfoField
        End Get
        Set(ByVal value As SpatialContextType())
            Me.supplementalSpatialContextInfoField = value
        End Set
    End Property

    Public Property ConfigurationDocument() As String
        Get
            Return Me.configurationDocumentField
        End Get
        Set(ByVal value As String)
            Me.configurationDocumentField = value
        End Set
    End Property

    Public Property LongTransaction() As String
        Get
            Return Me.longTransactionField
        End Get
        Set(ByVal value As String)
            Me.longTransactionField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("Extension")> _
    Public Property Extension() As FeatureSourceTypeExtension()
        Get
            Return Me.extensionField
        End Get
        Set(ByVal value As FeatureSourceTypeExtension())
            Me.extensionField = value
        End Set
    End Property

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
Public Class NameValuePairType

    Inherits Object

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

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class RelatePropertyType

    Inherits Object

    Private featureClassPropertyField As String

    Private attributeClassPropertyField As String

    Public Property FeatureClassProperty() As String
        Get
            Return Me.featureClassPropertyField
        End Get
        Set(ByVal value As String)
            Me.featureClassPropertyField = value
        End Set
    End Property

    Public Property AttributeClassProperty() As String
        Get
            Return Me.attributeClassPropertyField
        End Get
        Set(ByVal value As String)
            Me.attributeClassPropertyField = value
        End Set
    End Property

End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class AttributeRelateType

    Inherits Object

    Private relatePropertyField() As RelatePropertyType

    Private attributeClassField As String

    Private resourceIdField As String

    Private nameField As String

    <System.Xml.Serialization.XmlElementAttribute("RelateProperty")> _
    Public Property RelateProperty() As RelatePropertyType()
        Get
            Return Me.relatePropertyField
        End Get
        Set(ByVal value As RelatePropertyType())
            Me.relatePropertyField = value
        End Set
    End Property

    Public Property AttributeClass() As String
        Get
            Return Me.attributeClassField
        End Get
        Set(ByVal value As String)
            Me.attributeClassField = value
        End Set
    End Property

    Public Property ResourceId() As String
        Get
            Return Me.resourceIdField
        End Get
        Set(ByVal value As String)
            Me.resourceIdField = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As String)
            Me.nameField = value
        End Set
    End Property

End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class CalculatedPropertyType

    Inherits Object

    Private nameField As String

    Private expressionField As String

    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As String)
            Me.nameField = value
        End Set
    End Property

    Public Property Expression() As String
        Get
            Return Me.expressionField
        End Get
        Set(ByVal value As String)
            Me.expressionField = value
        End Set
    End Property

End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class SpatialContextType

    Inherits Object

    Private nameField As String

    Private coordinateSystemField As String

    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As String)
            Me.nameField = value
        End Set
    End Property

    Public Property CoordinateSystem() As String
        Get
            Return Me.coordinateSystemField
        End Get
        Set(ByVal value As String)
            Me.coordinateSystemField = value
        End Set
    End Property

End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute(AnonymousType:=True)> _
Public Class FeatureSourceTypeExtension

    Inherits Object

    Private calculatedPropertyField() As CalculatedPropertyType

    Private attributeRelateField() As AttributeRelateType

    Private nameField As String

    Private featureClassField As String

    <System.Xml.Serialization.XmlElementAttribute("CalculatedProperty")> _
    Public Property CalculatedProperty() As CalculatedPropertyType()
        Get
            Return Me.calculatedPropertyField
        End Get
        Set(ByVal value As CalculatedPropertyType())
            Me.calculatedPropertyField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlElementAttribute("AttributeRelate")> _
    Public Property AttributeRelate() As AttributeRelateType()
        Get
            Return Me.attributeRelateField
        End Get
        Set(ByVal value As AttributeRelateType())
            Me.attributeRelateField = value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As String)
            Me.nameField = value
        End Set
    End Property

    Public Property FeatureClass() As String
        Get
            Return Me.featureClassField
        End Get
        Set(ByVal value As String)
            Me.featureClassField = value
        End Set
    End Property

End Class

End Namespace
