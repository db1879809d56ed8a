Imports GartaNia.Fundamentals.Model.Notification
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers

    ''' <summary>
    ''' Data-access contract for notification folders. It follows the same shape as the
    ''' DocumentFlowFolder provider.
    ''' </summary>
    Public MustInherit Class NotificationFolder
        Inherits ProviderBase(Of Model.Notification.NotificationFolder)

        Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#Region " Public "

        Public MustOverride Function LoadFolders() As GartaNiaDictionary(Of Model.Notification.NotificationFolder.FolderTypes, Model.Notification.NotificationFolder)

        Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.Notification.NotificationFolder
            ' Passes this object's Provider to the model's factory, so the rebuilt folder receives
            ' the same provider.
            Return Model.Notification.NotificationFolder.FromXml(Me.Provider, currentElement)
        End Function

        ''' <summary>
        ''' Loads one folder by its type. LoadFolders returns every folder, keyed by these same
        ''' FolderTypes values.
        ''' </summary>
        Public MustOverride Function LoadByType(ByVal notificationFolderType As Model.Notification.NotificationFolder.FolderTypes) As Model.Notification.NotificationFolder


#End Region

    End Class


End Namespace
