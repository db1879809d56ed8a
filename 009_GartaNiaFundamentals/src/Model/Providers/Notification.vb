Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Notification

Namespace Model.Providers

    ''' <summary>
    ''' Contract for notifications: loading, saving, moving and listing them, sending reminder
    ''' e-mails, handling workflow tasks and creating links.
    ''' </summary>
    Public MustInherit Class Notification
        Inherits ProviderBase(Of Model.Notification.Notification)

        Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#Region " Public "

        ''' <summary>
        ''' logAction and loadConversations default to False, whereas OUFolder.LoadById defaults
        ''' logAction to True. VB compiles optional defaults into each call site, so changing them
        ''' requires callers to be rebuilt.
        ''' </summary>
        Public MustOverride Function LoadById(ByVal notificationId As Integer, ByVal isLoadParts As Boolean, Optional ByVal logAction As Boolean = False, Optional ByVal loadConversations As Boolean = False) As Model.Notification.Notification

        Public MustOverride Function Save(ByVal Notification As Model.Notification.Notification, ByVal discardAnotherUserChanges As Boolean) As Integer

        Public MustOverride Sub Delete(ByVal notificationId As Integer)

        Public MustOverride Sub Move(ByVal moveTaskId As Integer, ByVal moveToId As Integer)

        ''' <summary>
        ''' The second overload adds a user id and a task-list id list. The list arrives as one
        ''' string, and its format is set by the implementation.
        ''' </summary>
        Public MustOverride Function LoadAllByType(ByVal type As Model.Notification.Notification.NotificationType, ByVal filterType As Model.Notification.Notification.FilterType, ByVal tableId As TableId, ByVal recordId As Integer) As GartaNiaObjectList(Of Model.Notification.Notification)

        Public MustOverride Function LoadAllByType(ByVal type As Model.Notification.Notification.NotificationType, ByVal filterType As Model.Notification.Notification.FilterType, ByVal tableId As TableId, ByVal recordId As Integer, ByVal userId As Integer, ByVal taskListIdList As String) As GartaNiaObjectList(Of Model.Notification.Notification)

        ''' <summary>
        ''' Both send methods return a Boolean and take the web server as a plain string. Neither is
        ''' given a Notification object, only ids.
        ''' </summary>
        Public MustOverride Function SendEmailReminder(ByVal reminderType As Model.Notification.Notification.ReminderEmailType, ByVal notificationId As Integer, ByVal createdById As Integer, ByVal assignedToId As Integer, ByVal webServer As String) As Boolean
        Public MustOverride Function SendEmail(ByVal type As Model.Notification.Notification.ReminderEmailType, ByVal createdById As Integer, ByVal assignedToId As Integer, ByVal subject As String, ByVal text As String, ByVal notificationId As Integer, ByVal webServer As String) As Boolean
        Public MustOverride Function LoadAllByList(ByVal taskListId As Integer, ByVal type As Model.Notification.Notification.NotificationType, ByVal filterType As Model.Notification.Notification.FilterType, ByVal tableId As TableId, ByVal recordId As Integer) As GartaNiaObjectList(Of Model.Notification.Notification)
        ''' <summary>
        ''' DisableWorkflowTasks and LoadWorkflowTask are both keyed by a workflow instance and
        ''' event number pair. The loader also filters on the assignee.
        ''' </summary>
        Public MustOverride Sub DisableWorkflowTasks(ByVal workflowInstanceId As Integer, ByVal eventNumber As Integer)
        Public MustOverride Function LoadWorkflowTask(ByVal workflowInstanceId As Integer, ByVal eventNumber As Integer, ByVal assignedToId As Integer) As Model.Notification.Notification

        Public MustOverride Function CreateLinkToDNO(ByVal notificationId As Integer, ByVal action As TypeDNOShortcutAction) As String
        Public MustOverride Sub Reassign(ByVal documentId As Integer, ByVal userId As Integer)

        ''' <summary>
        ''' Rebuilds a notification from XML through the model's factory, passing this object's
        ''' Provider along.
        ''' </summary>
        Public Overrides Function FromXml(ByVal currentElement As System.Xml.XmlElement) As Model.Notification.Notification
            Return Model.Notification.Notification.FromXml(Me.Provider, currentElement)
        End Function

#End Region

    End Class

End Namespace
