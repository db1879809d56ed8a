Imports GartaNia.Fundamentals.Model.Notification

Namespace Model.Providers

    ''' <summary>
    ''' Contract for general notification links. Unlike GeneralNotificationType, it has no LoadAll,
    ''' and its name check also takes a notification id.
    ''' </summary>
    Public MustInherit Class GeneralNotificationLink
        Inherits ProviderBase(Of Model.Notification.GeneralNotificationLink)

        Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#Region " Public "

        Public MustOverride Function LoadById(ByVal GeneralNotificationLinkId As Integer) As Model.Notification.GeneralNotificationLink

        Public MustOverride Function Save(ByVal generalNotificationLink As Model.Notification.GeneralNotificationLink) As Integer

        Public MustOverride Sub Delete(ByVal generalNotificationLinkId As Integer)

        Public MustOverride Function InUse(ByVal generalNotificationLinkId As Integer) As Boolean

        ''' <summary>
        ''' Unlike the other CheckName methods here, this one also takes the notification id. What a
        ''' True result means is decided by each implementation.
        ''' </summary>
        Public MustOverride Function CheckName(ByVal generalNotificationLinkId As Integer, ByVal name As String, ByVal notificationId As Integer) As Boolean

        ''' <summary>
        ''' Rebuilds a link from XML through the model's factory, passing this object's Provider
        ''' along.
        ''' </summary>
        Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.Notification.GeneralNotificationLink
            Return Model.Notification.GeneralNotificationLink.FromXml(Me.Provider, currentElement)
        End Function


#End Region

    End Class

End Namespace
