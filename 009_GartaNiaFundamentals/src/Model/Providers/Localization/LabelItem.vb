' Declares the abstract provider for label items: saving one or a list, with XML parsing handed to
' the model.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Localization
Public MustInherit Class LabelItem
    Inherits ProviderBase(Of Model.Localization.LabelItem)

    Public MustOverride Function Save(ByVal labelItem As GartaNia.Fundamentals.Model.Localization.LabelItem) As Integer
    ''' <summary>
    ''' Save returns an Integer, but SaveList is a Sub, so saving in bulk gives the caller nothing
    ''' back.
    ''' </summary>
    Public MustOverride Sub SaveList(ByVal labelItemList As Model.GartaNiaObjectList(Of Model.Localization.LabelItem))

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Parsing is delegated to the model's shared FromXml along with the Provider reference.
    ''' </summary>
    Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.Localization.LabelItem
        Return Model.Localization.LabelItem.FromXml(Provider, currentElement)
    End Function

End Class
End Namespace
