Imports GartaNia.Fundamentals.Model.Notification

Namespace Model.Providers


    ''' <summary>
    ''' Contract for notification reminders: CRUD operations, switching a reminder on or off, and
    ''' the due-reminder cycle.
    ''' </summary>
    Public MustInherit Class NotificationReminder
        Inherits ProviderBase(Of Model.Notification.NotificationReminder)
        Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#Region " Public "

        Public MustOverride Function LoadById(ByVal reminderId As Integer) As Model.Notification.NotificationReminder

        Public MustOverride Function Save(ByVal notificationReminder As Model.Notification.NotificationReminder) As Integer

        Public MustOverride Sub Delete(ByVal reminderId As Integer)

        ''' <summary>
        ''' Takes only the id and the flag, not a reminder object, so no loaded reminder is needed
        ''' to change its active state.
        ''' </summary>
        Public MustOverride Sub ChangeActive(ByVal reminderId As Integer, ByVal Active As Boolean)

        ''' <summary>
        ''' Takes no arguments, so which reminders count as due is decided entirely inside the
        ''' implementation. SetNextReminder then works on one id at a time.
        ''' </summary>
        Public MustOverride Function LoadToRemind() As GartaNiaObjectList(Of Model.Notification.NotificationReminder)

        Public MustOverride Sub SetNextReminder(reminderId As Integer)

        Public MustOverride Function LoadByNotificationId(ByVal notificationId As Integer) As GartaNiaObjectList(Of Model.Notification.NotificationReminder)


        ''' <summary>
        ''' Rebuilds a reminder from XML through the model's factory, passing this object's Provider
        ''' along.
        ''' </summary>
        Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.Notification.NotificationReminder
            Return Model.Notification.NotificationReminder.FromXml(Me.Provider, currentElement)
        End Function

#End Region

    End Class

End Namespace
