Imports GartaNia.Fundamentals.Model.Notification
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers


    ''' <summary>
    ''' Contract for the reminder log. Entries can only be saved and listed in full; there is no
    ''' delete or lookup by id.
    ''' </summary>
    Public MustInherit Class NotificationReminderLog
        Inherits ProviderBase(Of Model.Notification.NotificationReminderLog)

        Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#Region " Public "

        ''' <summary>
        ''' Returns an Integer, like the other Save methods here that return a value.
        ''' </summary>
        Public MustOverride Function Save(ByVal notificationReminderLog As Model.Notification.NotificationReminderLog) As Integer

        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.Notification.NotificationReminderLog)

        ''' <summary>
        ''' Rebuilds a log entry from XML through the model's factory, passing this object's
        ''' Provider along.
        ''' </summary>
        Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.Notification.NotificationReminderLog
            Return Model.Notification.NotificationReminderLog.FromXml(Me.Provider, currentElement)
        End Function

#End Region

    End Class

End Namespace
