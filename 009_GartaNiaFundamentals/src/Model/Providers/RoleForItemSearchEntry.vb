' Provides only XML conversion for role search entries: it stores the provider and builds each
' entry through the model's shared FromXml, with no queries of its own.
Imports GartaNia.Fundamentals.Model.Permission

Namespace Model.Providers
    Public MustInherit Class RoleForItemSearchEntry
        Inherits ProviderBase(Of Model.Permission.RoleForItemSearchEntry)

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.Permission.RoleForItemSearchEntry
            Return Model.Permission.RoleForItemSearchEntry.FromXml(Provider, currentElement)
        End Function
    End Class
End Namespace
