' Declares the abstract provider for environment statistics items: subclasses implement saving,
' and this class supplies XML parsing by delegating to the model.
Namespace Model.Providers
Public MustInherit Class EnvironmentStatisticsItem
    Inherits ProviderBase(Of Model.LicenseManager.EnvironmentStatisticsItem)

    ''' <summary>
    ''' The customer and database names are passed next to the item, as plain Strings, so the item
    ''' alone is not enough to save it.
    ''' </summary>
    Public MustOverride Function Save(ByVal environmentStatisticsItem As Model.LicenseManager.EnvironmentStatisticsItem,
                                      ByVal customerName As String,
                                      ByVal databaseName As String) As Integer

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Parsing stays in the model type's shared FromXml; this override only adds this provider's
    ''' Provider reference, so any change to the XML format belongs in the model.
    ''' </summary>
    Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.LicenseManager.EnvironmentStatisticsItem
        Return GartaNia.Fundamentals.Model.LicenseManager.EnvironmentStatisticsItem.FromXml(Provider, currentElement)
    End Function

End Class
End Namespace
