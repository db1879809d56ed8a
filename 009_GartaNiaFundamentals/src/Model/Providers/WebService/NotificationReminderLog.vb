' Forwards notification reminder log persistence to a remote web service. Each call packs its
' arguments into a Provider.Request, runs the matching Job through the web-service Provider, and
' turns the text reply back into model data.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService

  Public Class NotificationReminderLog
    Inherits GartaNia.Fundamentals.Model.Providers.NotificationReminderLog

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Provider
      Get
        Return DirectCast(Me.Provider, Provider)
      End Get
    End Property


#Region "Save"

    ''' <summary>
    ''' Sends the log as one XML string parameter and returns the server's text reply converted with
    ''' CInt, which throws if the reply is not numeric.
    ''' </summary>
    Public Overrides Function Save(notificationReminderLog As GartaNia.Fundamentals.Model.Notification.NotificationReminderLog) As Integer
      Dim request As New Provider.Request()
      request.Parameters.Add("notificationReminderLog", notificationReminderLog.ToXmlString())
      Return CInt(WebServiceProvider.Execute(Job.NotificationReminderLogSave, request).ToString())
    End Function

#End Region

#Region "LoadAll"
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Fundamentals.Model.Notification.NotificationReminderLog)
      Dim request As New Provider.Request()
      Dim response As Provider.Response

      response = WebServiceProvider.Execute(Job.NotificationReminderLogLoadAll, request)
      ' A null server reply yields Nothing rather than an empty list, so callers must check for
      ' it.
      If response.ServerReturnedNull Then

        Return Nothing
      Else
        Dim notificationReminderLogs As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Notification.NotificationReminderLog)

        Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Notification.NotificationReminderLog).FromXmlString(Me.Provider.NotificationReminderLog, response.ToString())

      End If

    End Function
#End Region

  End Class

End Namespace
