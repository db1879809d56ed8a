' Abstract provider for subscription lookups. CheckNGDPSubscription receives cpr and cvr lists as
' single strings and returns SubscriptionInfo items, GetContactData returns a String for one
' cpr/cvr pair, and XML is parsed through the model's shared FromXml.
Imports GartaNia.Fundamentals.Model.DigitalPost

Namespace Model.Providers
    Public MustInherit Class SubscriptionInfo
        Inherits ProviderBase(Of Model.DigitalPost.SubscriptionInfo)

        Public MustOverride Function CheckNGDPSubscription(systemId As Integer, cprListString As String, cvrListString As String) As GartaNiaObjectList(Of Model.DigitalPost.SubscriptionInfo)
        Public MustOverride Function GetContactData(systemId As Integer, cpr As String, cvr As String) As String
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.DigitalPost.SubscriptionInfo
            Return Model.DigitalPost.SubscriptionInfo.FromXml(Provider, currentElement)
        End Function
    End Class
End Namespace
