' Handles user alerts through a remote web service, overriding the base provider's operations for
' deleting, saving, counting, loading, pinning, completing, reactivating, snoozing and marking
' alerts as viewed or read. Each method builds a new request, adds its arguments as named
' parameters, and runs it through Execute with the alert Job that picks the server operation.
' Enums go over as integers, dates as OLE Automation numbers, and id groups as one caller-built
' string. Replies are read as integer text, as XML for one alert, or as XML for a list.
Namespace Model.Providers.Webservice.Alert
  Public Class Alert
    Inherits GartaNia.Fundamentals.Model.Providers.Alert.Alert

#Region " Constructors"

    Public Sub New(ByVal provider As WebService.Provider)
      MyBase.New(provider)
    End Sub

#End Region

#Region " Names"

    ''' <summary>
    ''' Casts the base class's provider to the web-service type; the constructor accepts only that
    ''' type.
    ''' </summary>
    Private ReadOnly Property WebServiceProvider() As WebService.Provider
      Get
        Return DirectCast(Me.Provider, WebService.Provider)
      End Get
    End Property

#End Region

#Region " Methods "

#Region " Write "


    ''' <summary>
    ''' Deletes a single alert by id; the methods below remove alerts by expiry or by event instead.
    ''' </summary>
    Public Overrides Sub Delete(ByVal alertId As Integer)
      Dim request As New WebService.Provider.Request
      request.Parameters.Add("alertId", alertId)
      WebServiceProvider.Execute(Enums.Job.AlertDelete, request)
    End Sub

    ''' <summary>
    ''' No parameters are added, so the request carries no criteria for which alerts are removed.
    ''' </summary>
    Public Overrides Sub DeleteExpiredAlerts()
      Dim request As New WebService.Provider.Request
      WebServiceProvider.Execute(Enums.Job.AlertDeleteExpiredAlerts, request)
    End Sub

    ''' <summary>
    ''' An event is addressed by its node type, sent as an integer, plus its record id.
    ''' </summary>
    Public Overrides Sub DeleteAlertsByEvent(ByVal eventNodeType As Enums.NodeType, ByVal eventRecordId As Integer)
      Dim request As New WebService.Provider.Request
      request.Parameters.Add("eventNodeType", CInt(eventNodeType))
      request.Parameters.Add("eventRecordId", eventRecordId)
      WebServiceProvider.Execute(Enums.Job.AlertDeleteAlertsByEvent, request)
    End Sub

    ''' <summary>
    ''' Sends the same event pair as DeleteAlertsByEvent, with the user id added as a third
    ''' parameter.
    ''' </summary>
    Public Overrides Sub DeleteAlertsByEventAndUser(ByVal eventNodeType As Enums.NodeType, ByVal eventRecordId As Integer, ByVal userId As Integer)
      Dim request As New WebService.Provider.Request
      request.Parameters.Add("eventNodeType", CInt(eventNodeType))
      request.Parameters.Add("eventRecordId", eventRecordId)
      request.Parameters.Add("userId", userId)
      WebServiceProvider.Execute(Enums.Job.AlertDeleteAlertsByEventAndUser, request)
    End Sub


#End Region

#Region " Save "


    ''' <summary>
    ''' The alert goes over as one XML string; the reply text is converted by CType, so "57" returns
    ''' 57.
    ''' </summary>
    Public Overrides Function Save(ByVal alert As Model.Alert.Alert) As Integer
      Dim request As New WebService.Provider.Request
      request.Parameters.Add("alert", alert.ToXmlString)
      Dim response As WebService.Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.AlertSave, request)
      Return CType(response.ToString, Integer)
    End Function
#End Region

#Region " Read "

    ''' <summary>
    ''' The count methods send an empty request; a null reply counts as 0, and otherwise reply text
    ''' such as "4" becomes the count.
    ''' </summary>
    Public Overrides Function GetNewAlertsCount() As Integer
      Dim request As New WebService.Provider.Request
      Dim response As WebService.Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.AlertGetAlerts, request)
      If response.ServerReturnedNull Then Return 0
      Return CType(response.ToString, Integer)
    End Function
    ''' <summary>
    ''' Uses the same empty request and null-to-0 rule as GetNewAlertsCount, each count with its own
    ''' Job.
    ''' </summary>
    Public Overrides Function GetActiveAlertsCount() As Integer
      Dim request As New WebService.Provider.Request
      Dim response As WebService.Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.AlertGetActiveAlertsCount, request)
      If response.ServerReturnedNull Then Return 0
      Return CType(response.ToString, Integer)
    End Function

    Public Overrides Function GetActiveDesktopAlertsCount() As Integer
      Dim request As New WebService.Provider.Request
      Dim response As WebService.Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.AlertGetActiveDesktopAlertsCount, request)
      If response.ServerReturnedNull Then Return 0
      Return CType(response.ToString, Integer)
    End Function
    ''' <summary>
    ''' A null reply yields Nothing; otherwise the reply's XML element is turned into an alert by
    ''' FromXML, with this provider passed in.
    ''' </summary>
    Public Overrides Function LoadById(ByVal alertId As Integer) As Model.Alert.Alert
      Dim request As New WebService.Provider.Request
      request.Parameters.Add("alertId", alertId)
      Dim response As WebService.Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.AlertLoadById, request)
      If response.ServerReturnedNull Then Return Nothing
      Return Model.Alert.Alert.FromXML(Me.Provider, response.ToXmlElement)
    End Function

    ''' <summary>
    ''' List loads return Nothing on a null reply, not an empty list, so callers must test for
    ''' Nothing before iterating. Otherwise FromXmlString rebuilds the list from the reply text,
    ''' given the provider's Alert member.
    ''' </summary>
    Public Overrides Function LoadNew() As GartaNiaObjectList(Of Model.Alert.Alert)
      Dim request As New WebService.Provider.Request
      Dim response As WebService.Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.AlertLoadNew, request)
      If response.ServerReturnedNull Then Return Nothing

      Dim resultList As New GartaNiaObjectList(Of Model.Alert.Alert)
      Return GartaNiaObjectList(Of Model.Alert.Alert).FromXmlString(Me.Provider.Alert, response.ToString)
    End Function

    ''' <summary>
    ''' The desktop and mobile lists send empty requests and differ only in the Job.
    ''' </summary>
    Public Overrides Function LoadActiveDesktop() As GartaNiaObjectList(Of Model.Alert.Alert)
      Dim request = New WebService.Provider.Request
      Dim response = Me.WebServiceProvider.Execute(Enums.Job.AlertLoadActiveDesktopAlerts, request)
      If response.ServerReturnedNull Then Return Nothing

      Dim resultList = New GartaNiaObjectList(Of Model.Alert.Alert)
      Return GartaNiaObjectList(Of Model.Alert.Alert).FromXmlString(Me.Provider.Alert, response.ToString)

    End Function

    Public Overrides Function LoadActiveMobile() As GartaNiaObjectList(Of Model.Alert.Alert)
      Dim request = New WebService.Provider.Request
      Dim response = Me.WebServiceProvider.Execute(Enums.Job.AlertLoadActiveMobileAlert, request)
      If response.ServerReturnedNull Then Return Nothing

      Dim resultList = New GartaNiaObjectList(Of Model.Alert.Alert)
      Return GartaNiaObjectList(Of Model.Alert.Alert).FromXmlString(Me.Provider.Alert, response.ToString)

    End Function

    ''' <summary>
    ''' The request carries the node type as an integer and the page size, but no page position.
    ''' </summary>
    Public Overrides Function LoadForAlertExplorer(nodeType As Enums.NodeType, itemsPerPage As Integer) As GartaNiaObjectList(Of Model.Alert.Alert)
      Dim request = New WebService.Provider.Request
      request.Parameters.Add("nodeType", CInt(nodeType))
      request.Parameters.Add("itemsPerPage", itemsPerPage)
      Dim response = Me.WebServiceProvider.Execute(Enums.Job.AlertLoadForAlertExplorer, request)
      If response.ServerReturnedNull Then Return Nothing

      Dim resultList = New GartaNiaObjectList(Of Model.Alert.Alert)
      Return GartaNiaObjectList(Of Model.Alert.Alert).FromXmlString(Me.Provider.Alert, response.ToString)
    End Function

    ''' <summary>
    ''' Sends the same parameters as LoadForAlertExplorer and differs only in the Job, so nothing in
    ''' the request says which page follows.
    ''' </summary>
    Public Overrides Function LoadNextForAlertExplorer(nodeType As Enums.NodeType, itemsPerPage As Integer) As GartaNiaObjectList(Of Model.Alert.Alert)
      Dim request = New WebService.Provider.Request
      request.Parameters.Add("nodeType", CInt(nodeType))
      request.Parameters.Add("itemsPerPage", itemsPerPage)
      Dim response = Me.WebServiceProvider.Execute(Enums.Job.AlertLoadNextForAlertExplorer, request)
      If response.ServerReturnedNull Then Return Nothing

      Dim resultList = New GartaNiaObjectList(Of Model.Alert.Alert)
      Return GartaNiaObjectList(Of Model.Alert.Alert).FromXmlString(Me.Provider.Alert, response.ToString)
    End Function

    ''' <summary>
    ''' Both flags travel as Boolean parameters and only change what the server is asked to do; the
    ''' reply is parsed like the other list loads.
    ''' </summary>
    Public Overrides Function LoadActive(ByVal loadSigners As Boolean, ByVal updateShowTime As Boolean) As GartaNiaObjectList(Of Model.Alert.Alert)
      Dim request = New WebService.Provider.Request
      request.Parameters.Add("loadSigners", loadSigners)
      request.Parameters.Add("updateShowTime", updateShowTime)
      Dim response = Me.WebServiceProvider.Execute(Enums.Job.AlertLoadActive, request)
      If response.ServerReturnedNull Then Return Nothing

      Dim resultList As New GartaNiaObjectList(Of Model.Alert.Alert)

      Return GartaNiaObjectList(Of Model.Alert.Alert).FromXmlString(Me.Provider.Alert, response.ToString)

    End Function

    ''' <summary>
    ''' The snoozed and completed lists also send no parameters.
    ''' </summary>
    Public Overrides Function LoadSnoozed() As GartaNiaObjectList(Of Model.Alert.Alert)
      Dim request As New WebService.Provider.Request
      Dim response As WebService.Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.AlertLoadSnoozed, request)
      If response.ServerReturnedNull Then Return Nothing

      Dim resultList As New GartaNiaObjectList(Of Model.Alert.Alert)
      Return GartaNiaObjectList(Of Model.Alert.Alert).FromXmlString(Me.Provider.Alert, response.ToString)
    End Function

    Public Overrides Function LoadCompleted() As GartaNiaObjectList(Of Model.Alert.Alert)
      Dim request As New WebService.Provider.Request
      Dim response As WebService.Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.AlertLoadCompleted, request)
      If response.ServerReturnedNull Then Return Nothing

      Dim resultList As New GartaNiaObjectList(Of Model.Alert.Alert)
      Return GartaNiaObjectList(Of Model.Alert.Alert).FromXmlString(Me.Provider.Alert, response.ToString)
    End Function

    ''' <summary>
    ''' Filters by user and by the event pair of node type, sent as an integer, and record id.
    ''' </summary>
    Public Overrides Function LoadByEventAndUser(ByVal userId As Integer, ByVal eventNodeType As Enums.NodeType, ByVal eventRecordId As Integer) As GartaNiaObjectList(Of Model.Alert.Alert)
      Dim request = New WebService.Provider.Request
      request.Parameters.Add("userId", userId)
      request.Parameters.Add("eventNodeType", CInt(eventNodeType))
      request.Parameters.Add("eventRecordId", eventRecordId)
      Dim response = Me.WebServiceProvider.Execute(Enums.Job.AlertLoadByEventAndUser, request)
      If response.ServerReturnedNull Then Return Nothing

      Dim resultList As New GartaNiaObjectList(Of Model.Alert.Alert)
      Return GartaNiaObjectList(Of Model.Alert.Alert).FromXmlString(Me.Provider.Alert, response.ToString)
    End Function

#End Region

#Region " Pin "

    ''' <summary>
    ''' Pin and Unpin send the same alert id parameter and differ only in the Job.
    ''' </summary>
    Public Overrides Sub Pin(ByVal alertId As Integer)
      Dim request As New WebService.Provider.Request
      request.Parameters.Add("alertId", alertId)
      WebServiceProvider.Execute(Enums.Job.AlertPin, request)
    End Sub

    Public Overrides Sub Unpin(ByVal alertId As Integer)
      Dim request As New WebService.Provider.Request
      request.Parameters.Add("alertId", alertId)
      WebServiceProvider.Execute(Enums.Job.AlertUnpin, request)
    End Sub

#End Region

#Region " Complete "

    ''' <summary>
    ''' Completes one alert by id; CompleteGroup below handles several in one call.
    ''' </summary>
    Public Overrides Sub Complete(ByVal alertId As Integer)
      Dim request As New WebService.Provider.Request
      request.Parameters.Add("alertId", alertId)
      WebServiceProvider.Execute(Enums.Job.AlertComplete, request)
    End Sub

    ''' <summary>
    ''' alertIds is passed through as a single string, so its format is set by the caller, not here.
    ''' </summary>
    Public Overrides Sub CompleteGroup(alertIds As String)
      Dim request As New WebService.Provider.Request
      request.Parameters.Add("alertIds", alertIds)
      WebServiceProvider.Execute(Enums.Job.AlertCompleteGroup, request)
    End Sub

#End Region

#Region " Reactivate "

    ''' <summary>
    ''' Sends only the alert id; unlike Snooze, no new show time is given.
    ''' </summary>
    Public Overrides Sub Reactivate(ByVal alertId As Integer)
      Dim request As New WebService.Provider.Request
      request.Parameters.Add("alertId", alertId)
      WebServiceProvider.Execute(Enums.Job.AlertReactivate, request)
    End Sub

#End Region

#Region " Snooze "

    Public Overrides Sub Snooze(ByVal alertId As Integer, ByVal newShowTime As Date)
      Dim request As New WebService.Provider.Request
      request.Parameters.Add("alertId", alertId)
      ' ToOADate gives the days as a whole number plus the time of day as a fraction, so 18:00
      ' adds .75; the value is then sent as text.
      Dim strDate As String = newShowTime.ToOADate.ToString
      request.Parameters.Add("newShowTime", strDate)
      WebServiceProvider.Execute(Enums.Job.AlertSnooze, request)
    End Sub

#End Region

#Region " Desktop "

    Public Overrides Sub MarkDesktopAlertAsViewed(alertId As Integer)
      Dim request = New WebService.Provider.Request
      request.Parameters.Add("alertId", alertId)
      WebServiceProvider.Execute(Enums.Job.AlertMarkDesktopAsViewed, request)
    End Sub

    ''' <summary>
    ''' Marks a group by user id and event type, with the enum sent as its integer value, rather
    ''' than by alert ids.
    ''' </summary>
    Public Overrides Sub MarkDesktopAlertGroupAsViewed(ByVal userId As Integer, ByVal eventType As Enums.AlertEventType)
      Dim request = New WebService.Provider.Request
      request.Parameters.Add("userId", userId)
      request.Parameters.Add("eventType", CInt(eventType))
      WebServiceProvider.Execute(Enums.Job.AlertMarkDesktopGroupAsViewed, request)
    End Sub

#End Region

#Region " Mobile "

    ''' <summary>
    ''' Mobile viewing is marked per alert id, while MarkGroupAsRead takes a caller-built string of
    ''' ids passed through unchanged.
    ''' </summary>
    Public Overrides Sub MarkMobileAlertAsViewed(ByVal alertId As Integer)
      Dim request = New WebService.Provider.Request
      request.Parameters.Add("alertId", alertId)
      WebServiceProvider.Execute(Enums.Job.AlertMarkMobileAsViewed, request)
    End Sub

    Public Overrides Sub MarkGroupAsRead(alertIds As String)
      Dim request = New WebService.Provider.Request
      request.Parameters.Add("alertIds", alertIds)
      WebServiceProvider.Execute(Enums.Job.AlertMarkGroupAsRead, request)
    End Sub

#End Region


#Region " Delete Obsolete System Generated Warning For Expire Password "

    ''' <summary>
    ''' Returns the integer read from the reply, or 0 when the reply is null or not a whole number.
    ''' </summary>
    Public Overrides Function DeleteObsoleteWarningsForExpirePassword(ByVal passwordExpireDateIntAndDelayList As String) As Integer
      Dim request As New WebService.Provider.Request
      ' The list string is sent unchanged, so its format is decided by the caller.
      request.Parameters.Add("passwordExpireDateIntAndDelayList", passwordExpireDateIntAndDelayList)
      Dim response As WebService.Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.AlertDeleteObsoleteWarningsForPasswordExpiration, request)
      If response.ServerReturnedNull Then Return 0

      Dim result As Integer = 0
      ' TryParse keeps a non-numeric reply from throwing: "3" returns 3, while "abc" returns 0,
      ' the same as a null reply.
      If Integer.TryParse(response.ToString, result) Then
        Return result
      Else
        Return 0
      End If
    End Function

#End Region


#End Region
  End Class
End Namespace
