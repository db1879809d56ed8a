Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Notification
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers


#Region " NotificationReference "

    ''' <summary>
    ''' Contract for notification references. It can look references up from either side: by
    ''' notification or by parent record.
    ''' </summary>
    Public MustInherit Class NotificationReference
        Inherits ProviderBase(Of Model.Notification.NotificationReference)

        Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#Region " Public "

        Public MustOverride Function LoadById(ByVal notificationReferenceId As Integer) As Model.Notification.NotificationReference

        Public MustOverride Function Save(ByVal notificationReference As Model.Notification.NotificationReference) As Integer

        Public MustOverride Sub Delete(ByVal notificationReferenceId As Integer)

        ''' <summary>
        ''' Looks up by notification id. LoadByParent instead names the parent with a table id and
        ''' record id pair.
        ''' </summary>
        Public MustOverride Function LoadByNotification(ByVal notificationId As Integer) As GartaNiaObjectList(Of Model.Notification.NotificationReference)

        Public MustOverride Function LoadByParent(ByVal tableId As TableId, ByVal recordId As Integer) As GartaNiaObjectList(Of Model.Notification.NotificationReference)

        ''' <summary>
        ''' Rebuilds a reference from XML through the model's factory, passing this object's
        ''' Provider along.
        ''' </summary>
        Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.Notification.NotificationReference
            Return Model.Notification.NotificationReference.FromXml(Me.Provider, currentElement)
        End Function

#End Region

    End Class

#End Region

End Namespace
