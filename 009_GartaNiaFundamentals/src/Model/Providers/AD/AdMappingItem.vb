' Declares the abstract provider for AD mapping items. Concrete providers supply loading all items
' and saving one, and XML parsing is done here by delegating to the model type.
Imports System.Xml
Namespace Model.Providers.AD
Public MustInherit Class AdMappingItem
    Inherits ProviderBase(Of Model.AD.AdMappingItem)

    Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AD.AdMappingItem)
    Public MustOverride Sub Save(AdMappingItem As GartaNia.Fundamentals.Model.AD.AdMappingItem)

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub
    ''' <summary>
    ''' Builds one item by passing the element and this provider's Provider to the model's shared
    ''' FromXml, so parsing rules live only in the model class.
    ''' </summary>
    Public Overrides Overloads Function FromXml(currentElement As XmlElement) As GartaNia.Fundamentals.Model.AD.AdMappingItem
        Return Model.AD.AdMappingItem.FromXml(Provider, currentElement)
    End Function
End Class
End Namespace
