' Abstract data-access contract for user alerts, with desktop and mobile views and lifecycle
' operations such as pin, complete, reactivate, snooze and mark as viewed or read. XML parsing is
' concrete and delegates to the model type's shared FromXml with this provider. Alerts are tied to
' an event through a NodeType and a record id, which the DeleteAlertsByEvent,
' DeleteAlertsByEventAndUser and LoadByEventAndUser members use. LoadForAlertExplorer and
' LoadNextForAlertExplorer take the same node type and items-per-page count for paging.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Alert
Imports System.Xml

Namespace Model.Providers.Alert

    Public MustInherit Class Alert
        Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Alert.Alert)

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function FromXml(ByVal currentElement As XmlElement) As GartaNia.Fundamentals.Model.Alert.Alert
            Return GartaNia.Fundamentals.Model.Alert.Alert.FromXml(Me.Provider, currentElement)
        End Function

        Public MustOverride Function Save(ByVal alert As GartaNia.Fundamentals.Model.Alert.Alert) As Integer
        Public MustOverride Sub Delete(ByVal alertId As Integer)
        Public MustOverride Sub DeleteExpiredAlerts()
        Public MustOverride Sub DeleteAlertsByEvent(eventNodeType As NodeType, eventRecordId As Integer)
        Public MustOverride Sub DeleteAlertsByEventAndUser(eventNodeType As NodeType, eventRecordId As Integer, userId As Integer)

        Public MustOverride Function LoadById(ByVal alertId As Integer) As GartaNia.Fundamentals.Model.Alert.Alert

        Public MustOverride Function GetNewAlertsCount() As Integer
        Public MustOverride Function GetActiveAlertsCount() As Integer
        Public MustOverride Function GetActiveDesktopAlertsCount() As Integer

        Public MustOverride Function LoadNew() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Alert.Alert)
        Public MustOverride Function LoadActiveDesktop() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Alert.Alert)
        Public MustOverride Function LoadActiveMobile() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Alert.Alert)
        Public MustOverride Function LoadForAlertExplorer(nodeType As NodeType, itemsPerPage As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Alert.Alert)
        Public MustOverride Function LoadNextForAlertExplorer(nodeType As NodeType, itemsPerPage As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Alert.Alert)
        Public MustOverride Function LoadActive(loadSigners As Boolean, updateShowTime As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Alert.Alert)
        Public MustOverride Function LoadSnoozed() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Alert.Alert)
        Public MustOverride Function LoadCompleted() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Alert.Alert)
        ''' <summary>
        ''' The parameter order here is userId, eventNodeType, eventRecordId, while
        ''' DeleteAlertsByEventAndUser puts the user id last, so the two calls cannot share an
        ''' argument order.
        ''' </summary>
        Public MustOverride Function LoadByEventAndUser(userId As Integer, eventNodeType As NodeType, eventRecordId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Alert.Alert)

        Public MustOverride Sub Pin(alertId As Integer)
        Public MustOverride Sub Unpin(alertId As Integer)
        Public MustOverride Sub Complete(ByVal alertId As Integer)
        ''' <summary>
        ''' CompleteGroup and MarkGroupAsRead take the alert ids as a single String, not a list,
        ''' while MarkDesktopAlertGroupAsViewed selects its group by user id and AlertEventType
        ''' instead.
        ''' </summary>
        Public MustOverride Sub CompleteGroup(alertIds As String)
        Public MustOverride Sub Reactivate(ByVal alertId As Integer)
        Public MustOverride Sub Snooze(ByVal alertId As Integer, ByVal newShowTime As Date)
        Public MustOverride Sub MarkDesktopAlertAsViewed(ByVal alertId As Integer)
        Public MustOverride Sub MarkDesktopAlertGroupAsViewed(ByVal userId As Integer, eventType As AlertEventType)
        Public MustOverride Sub MarkMobileAlertAsViewed(ByVal alertId As Integer)
        Public MustOverride Sub MarkGroupAsRead(alertIds As String)

        ''' <summary>
        ''' Unlike the other alert members, this one returns an Integer and takes a single String
        ''' that is named as a list of password expiry dates and delays.
        ''' </summary>
        Public MustOverride Function DeleteObsoleteWarningsForExpirePassword(ByVal passwordExpireDateIntAndDelayList As String) As Integer

    End Class

End Namespace
