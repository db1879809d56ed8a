' Defines two abstract designer providers, one for tab items and one for XAML controls, both with
' the same shape. The constructor forwards the Provider to ProviderBase, and FromXml hands the
' element and that Provider to the matching model's shared FromXml.
Imports GartaNia.Fundamentals.Model.Designer

Namespace Model.Providers.Designer
    Public MustInherit Class TabItem
        Inherits Providers.ProviderBase(Of Model.Designer.TabItem)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.Designer.TabItem
            Return Model.Designer.TabItem.FromXml(Provider, currentElement)
        End Function
    End Class

    Public MustInherit Class XamlControl
        Inherits Providers.ProviderBase(Of Model.Designer.XamlControl)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.Designer.XamlControl
            Return Model.Designer.XamlControl.FromXml(Provider, currentElement)
        End Function
    End Class
End Namespace
