' The shared loaders of the alerts that the client's main window (008) calls, written from those
' callers; each hands on to the provider's alert members, as LoadById does.
Namespace Model.Alert

    Partial Public MustInherit Class Alert

        ''' <summary>The user's active alerts that are shown on the desktop.</summary>
        Public Shared Function LoadActiveDesktop(ByVal provider As Provider) As GartaNiaObjectList(Of Alert)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.Alert.LoadActiveDesktop()
        End Function

        ''' <summary>The user's active alerts.</summary>
        Public Shared Function LoadActive(ByVal provider As Provider, ByVal loadSigners As Boolean, ByVal updateShowTime As Boolean) As GartaNiaObjectList(Of Alert)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.Alert.LoadActive(loadSigners, updateShowTime)
        End Function

        ''' <summary>The user's snoozed alerts.</summary>
        Public Shared Function LoadSnoozed(ByVal provider As Provider) As GartaNiaObjectList(Of Alert)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.Alert.LoadSnoozed()
        End Function

        Public Shared Function GetActiveDesktopAlertsCount(ByVal provider As Provider) As Integer
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.Alert.GetActiveDesktopAlertsCount()
        End Function

        ''' <summary>Marks the desktop alert as shown.</summary>
        Public Shared Sub MarkDesktopAlertAsViewed(ByVal provider As Provider, ByVal alertId As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.Alert.MarkDesktopAlertAsViewed(alertId)
        End Sub

        ''' <summary>Marks every desktop alert of the event type for the user as shown.</summary>
        Public Shared Sub MarkDesktopAlertGroupAsViewed(ByVal provider As Provider, ByVal userId As Integer, ByVal eventType As Enums.AlertEventType)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.Alert.MarkDesktopAlertGroupAsViewed(userId, eventType)
        End Sub

    End Class

End Namespace
