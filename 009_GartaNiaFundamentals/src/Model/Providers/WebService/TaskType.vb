' Serves task types from either a shared offline cache or the web service. With CacheExists set,
' LoadAll and LoadById defer to SharedOfflineProvider.TaskType. Without it, LoadAll fetches every
' type from the server and LoadById picks the matching id from that list. Name checks, usage
' checks, deletes and saves are sent straight to the server as jobs.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService

  Public Class TaskType
    Inherits GartaNia.Fundamentals.Model.Providers.TaskType

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Casts the inherited Provider to the web-service Provider so that Execute is available;
    ''' DirectCast throws if another type is held.
    ''' </summary>
    Public ReadOnly Property WebServiceProvider As Provider
      Get
        Return DirectCast(Me.Provider, Provider)
      End Get
    End Property

#Region "Load by Id"
    Public Overrides Function LoadById(TaskTypeId As Integer) As GartaNia.Fundamentals.Model.Notification.TaskType
      ' Võtab kõik tagastatud kirjed ja vastavalt tingimusele valib sobiva kirje

      Dim result As GartaNia.Fundamentals.Model.Notification.TaskType
      ' The cached branch stores its answer in result and falls through to the final Return.
      If Me.CacheExists Then
        result = SharedOfflineProvider.TaskType.LoadById(TaskTypeId)
      Else
        Dim taskTypes As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Notification.TaskType)
        taskTypes = Me.LoadAll()
        If taskTypes IsNot Nothing Then
          ' Matching is by TaskTypeId equality; if several entries share an id, First returns the
          ' earliest in list order.
          If taskTypes.Where(Function(t) t.TaskTypeId = TaskTypeId).Count <> 0 Then
            Return taskTypes.Where(Function(t) t.TaskTypeId = TaskTypeId).First
          End If
        End If
      End If
      Return result
    End Function
#End Region

#Region "Load All"

    Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Notification.TaskType)
      If Me.CacheExists Then
        Dim taskTypes As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Notification.TaskType)
        taskTypes = SharedOfflineProvider.TaskType.LoadAll()
        Return taskTypes
      Else
        Dim request As New Provider.Request()
        Dim response As Provider.Response

        response = WebServiceProvider.Execute(Job.TaskTypeLoadAll, request)
        If response.ServerReturnedNull Then

          ' Nothing, not an empty list, comes back when the server replies null.
          Return Nothing
        Else
          Dim taskTypes As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Notification.TaskType)

          Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Notification.TaskType).FromXmlString(Me.Provider.TaskType, response.ToString())

        End If
      End If
    End Function
#End Region

#Region "Check Name"
    Public Overrides Function CheckName(taskTypeId As Integer, name As String) As Boolean

      Dim request As New Provider.Request()
      Dim response As Provider.Response
      ' The id travels as text and the name is sent unchanged; a null reply means False.
      request.Parameters.Add("taskTypeId", taskTypeId.ToString)
      request.Parameters.Add("name", name)

      response = WebServiceProvider.Execute(Job.TaskTypeCheckName, request)
      If response.ServerReturnedNull Then
        Return False
      Else
        Return CBool(response.ToString)
      End If

    End Function
#End Region

#Region "Delete"
    Public Overrides Sub Delete(taskTypeId As Integer)
      Dim request As New Provider.Request()
      request.Parameters.Add("taskTypeId", taskTypeId.ToString)
      ' No reply is read, so a failed delete only surfaces if Execute itself throws.
      WebServiceProvider.Execute(Job.TaskTypeDelete, request)
    End Sub
#End Region

#Region "In Use"
    ''' <summary>
    ''' The usage check returns False on a null reply and CBool of the reply text otherwise.
    ''' </summary>
    Public Overrides Function InUse(taskTypeId As Integer) As Boolean
      Dim request As New Provider.Request()
      Dim response As Provider.Response
      request.Parameters.Add("taskTypeId", taskTypeId.ToString)

      response = WebServiceProvider.Execute(Job.TaskTypeInUse, request)
      If response.ServerReturnedNull Then
        Return False
      Else
        Return CBool(response.ToString)
      End If
    End Function

#End Region

#Region "save"
    Public Overrides Function Save(TaskType As GartaNia.Fundamentals.Model.Notification.TaskType) As Integer
      Dim request As New Provider.Request()
      request.Parameters.Add("taskType", TaskType.ToXmlString())
      ' CInt converts the server's text reply to the returned integer and throws on non-numeric
      ' text.
      Return CInt(WebServiceProvider.Execute(Job.TaskTypeSave, request).ToString())
    End Function
#End Region

  End Class

End Namespace
