' A client-side subscription-user provider that never contacts the web service. Save and
' NeedSendLog throw NotImplementedException, and LoadBySubscriptionId returns Nothing for every
' id.
Namespace Model.Providers.WebService
  Public Class SubscriptionUser : Inherits Providers.SubscriptionUser

    Public Sub New(provider As Providers.WebService.Provider)
      MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Providers.WebService.Provider
      Get
        Return CType(Me.Provider, Providers.WebService.Provider)
      End Get
    End Property

    Public Overrides Function Save(subscriptionUser As Model.Subscription.SubscriptionUser) As Integer
      Throw New NotImplementedException("The method subscriptionUser.Save should never be called from client")
    End Function

    Public Overrides Function LoadBySubscriptionId(subscriptionId As Integer) As Model.GartaNiaObjectList(Of Model.Subscription.SubscriptionUser)
      ' Callers receive Nothing, not an empty list, whatever subscription id they pass.
      Return Nothing
    End Function

    Public Overrides Function NeedSendLog(subscriptionUserId As Integer) As Boolean
      Throw New NotImplementedException("The method NeedSendLog should never be called from client")

    End Function
  End Class
End Namespace
