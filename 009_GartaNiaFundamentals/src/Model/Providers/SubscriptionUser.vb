' Abstract storage contract for subscription users, where subclasses implement saving, loading and
' the send-log check, while XML parsing is shared here by handing each element to the model type's
' own FromXml.
Imports System.Xml
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers
  ''' <summary>
  ''' Contract for subscription user storage. Users are loaded by subscriptionId, and NeedSendLog
  ''' answers for one subscriptionUserId.
  ''' </summary>
  Public MustInherit Class SubscriptionUser
    Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Subscription.SubscriptionUser)

    ''' <summary>
    ''' What the returned Integer means is left to each subclass.
    ''' </summary>
    Public MustOverride Function Save(ByVal subscriptionUser As GartaNia.Fundamentals.Model.Subscription.SubscriptionUser) As Integer
    Public MustOverride Function LoadBySubscriptionId(ByVal subscriptionId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Subscription.SubscriptionUser)
    Public MustOverride Function NeedSendLog(ByVal subscriptionUserId As Integer) As Boolean


    ''' <summary>
    ''' Hands the provider to ProviderBase.
    ''' </summary>
    Public Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub
    Public Overrides Function FromXml(ByVal currentElement As XmlElement) As GartaNia.Fundamentals.Model.Subscription.SubscriptionUser
      ' Passes this instance's Provider so the parsed user is built against the same provider.
      Return GartaNia.Fundamentals.Model.Subscription.SubscriptionUser.FromXml(Provider, currentElement)
    End Function

  End Class
End Namespace
