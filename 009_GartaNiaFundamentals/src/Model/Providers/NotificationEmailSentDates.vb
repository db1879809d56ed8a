Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Notification

Namespace Model.Providers


    ''' <summary>
    ''' Contract recording when notification e-mails were sent. It only saves and reads the latest
    ''' entry.
    ''' </summary>
    Public MustInherit Class NotificationEmailSentDates
        Inherits ProviderBase(Of Model.Notification.NotificationEmailSentDates)
        Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub
#Region " Public "

        Public MustOverride Function Save(ByVal notificationEmailSentDates As Model.Notification.NotificationEmailSentDates) As Integer

        ''' <summary>
        ''' Matches on user, e-mail type, notification, record and table together. All five values
        ''' are required, because none of them is Optional.
        ''' </summary>
        Public MustOverride Function LoadLast(ByVal userId As Integer, ByVal emailType As Model.Notification.NotificationEmailSentDates.EmailTypes, ByVal notificationId As Integer, ByVal recordId As Integer, ByVal tableId As TableId) As Model.Notification.NotificationEmailSentDates

        ''' <summary>
        ''' Rebuilds an entry from XML through the model's factory, passing this object's Provider
        ''' along.
        ''' </summary>
        Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.Notification.NotificationEmailSentDates
            Return Model.Notification.NotificationEmailSentDates.FromXml(Me.Provider, currentElement)
        End Function


#End Region

    End Class

End Namespace
