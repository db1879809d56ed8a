Imports GartaNia.Fundamentals.Model.Notification

Namespace Model.Providers


#Region " GeneralNotificationType "

    ''' <summary>
    ''' Contract for general notification types: single and full loads, save, delete, usage and name
    ''' checks, and rebuilding from XML.
    ''' </summary>
    Public MustInherit Class GeneralNotificationType
        Inherits ProviderBase(Of Model.Notification.GeneralNotificationType)

        Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#Region " Public "

        Public MustOverride Function LoadById(ByVal GeneralNotificationTypeId As Integer) As Model.Notification.GeneralNotificationType

        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Model.Notification.GeneralNotificationType)

        Public MustOverride Function Save(ByVal GeneralNotificationType As Model.Notification.GeneralNotificationType) As Integer

        Public MustOverride Sub Delete(ByVal GeneralNotificationTypeId As Integer)

        ''' <summary>
        ''' InUse and Delete are separate calls and nothing here connects them. A caller that must
        ''' not delete a type in use has to call InUse first.
        ''' </summary>
        Public MustOverride Function InUse(ByVal GeneralNotificationTypeId As Integer) As Boolean

        Public MustOverride Function CheckName(ByVal GeneralNotificationTypeId As Integer, ByVal name As String) As Boolean

        ''' <summary>
        ''' Rebuilds a type from XML through the model's factory, passing this object's Provider
        ''' along.
        ''' </summary>
        Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.Notification.GeneralNotificationType
            Return Model.Notification.GeneralNotificationType.FromXml(Me.Provider, currentElement)
        End Function


#End Region

    End Class

#End Region

End Namespace
