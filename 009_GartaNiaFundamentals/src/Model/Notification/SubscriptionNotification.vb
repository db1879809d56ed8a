' Notification subclass whose constructor only sets Type to SubscriptionNotification.
Namespace Model.Notification

  Public Class SubscriptionNotification
    Inherits Notification

    Friend Sub New(ByVal provider As Provider)
      MyBase.New(provider)
      Type = Notification.NotificationType.SubscriptionNotification
    End Sub

  End Class


End Namespace
