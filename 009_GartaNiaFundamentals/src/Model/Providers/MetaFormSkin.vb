' Abstract provider for form skins. It reports a fixed node type and converts XML through the
' model's FromXml. It declares listing, saving, name checks, applying one skin to several forms at
' once, usage checks, deletion, and getting and setting the default skin.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports System.Xml

Namespace Model.Providers

  Public MustInherit Class MetaFormSkin
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.MetaFormSkin)

#Region " Public Properties "

  ''' <summary>
  ''' Constant override: the provider reports NodeType.MetaFormSkin whatever its state, unless a
  ''' further subclass overrides it.
  ''' </summary>
  Public Overrides ReadOnly Property NodeType As NodeType
    Get
      Return GartaNia.Fundamentals.Enums.NodeType.MetaFormSkin
    End Get
  End Property

#End Region ' Public Properties

#Region " Constructor(s) "

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.MetaFormSkin
      Return GartaNia.Fundamentals.Model.MetaFormSkin.FromXml(Provider, currentElement)
    End Function

#End Region ' Constructor(s)

    Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MetaFormSkin)
    Public MustOverride Function CheckName(ByVal metaFormSkinId As Integer, ByVal name As String) As Boolean
    Public MustOverride Function Save(ByVal metaFormSkin As GartaNia.Fundamentals.Model.MetaFormSkin) As Integer
    ''' <summary>
    ''' Form ids arrive as a single String, so the list format is agreed between callers and the
    ''' implementing subclass rather than enforced by a typed collection.
    ''' </summary>
    Public MustOverride Sub ApplyToMetaForms(metaFormIdList As String, metaFormSkinId As Integer)
    Public MustOverride Function IsUsed(ByVal metaFormId As Integer) As Boolean
    Public MustOverride Function Delete(metaFormId As Integer) As Integer
    Public MustOverride Function LoadById(metaFormSkinId As Integer) As GartaNia.Fundamentals.Model.MetaFormSkin
    Public MustOverride Sub SetAsDefault(metaFormSkinId As Integer)
    ''' <summary>
    ''' Returns an Integer rather than a skin object, unlike LoadById. SetAsDefault takes a skin id
    ''' of the same kind.
    ''' </summary>
    Public MustOverride Function LoadDefault() As Integer
  End Class

End Namespace
