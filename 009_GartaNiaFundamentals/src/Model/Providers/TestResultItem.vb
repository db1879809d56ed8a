' Declares the abstract provider that saves test result items and parses them from XML through the
' model.
Namespace Model.Providers
Public MustInherit Class TestResultItem
    Inherits ProviderBase(Of Model.LicenseManager.TestResultItem)

    ''' <summary>
    ''' The customer and database names come as plain Strings next to the item.
    ''' </summary>
    Public MustOverride Function Save(ByVal testResultItem As Model.LicenseManager.TestResultItem,
                                      ByVal customerName As String,
                                      ByVal databaseName As String) As Integer

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Parsing lives in the model's shared FromXml.
    ''' </summary>
    Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.LicenseManager.TestResultItem
        Return GartaNia.Fundamentals.Model.LicenseManager.TestResultItem.FromXml(Provider, currentElement)
    End Function

End Class
End Namespace
