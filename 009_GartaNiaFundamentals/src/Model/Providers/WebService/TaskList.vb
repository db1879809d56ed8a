' Reads and maintains task lists, choosing between a shared offline cache and the web service.
' When CacheExists is true, LoadAll and LoadById read from SharedOfflineProvider.TaskList.
' Otherwise LoadAll calls the server and LoadById filters that full list in memory. Name checks,
' usage checks, deletes and saves always go to the server, sending ids as text.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService

  Public Class TaskList
    Inherits GartaNia.Fundamentals.Model.Providers.TaskList

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Provider
      Get
        Return DirectCast(Me.Provider, Provider)
      End Get
    End Property

#Region "Load by Id"
    ''' <summary>
    ''' Each uncached lookup downloads every task list, so its cost grows with the size of the list
    ''' rather than with one record.
    ''' </summary>
    Public Overrides Function LoadById(taskListId As Integer) As GartaNia.Fundamentals.Model.Notification.TaskList
      ' Võtab kõik tagastatud kirjed ja vastavalt tingimusele valib sobiva kirje

      Dim result As GartaNia.Fundamentals.Model.Notification.TaskList

      Dim taskLists As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Notification.TaskList)
      ' When a cache is present, the offline provider answers directly and the server is never
      ' contacted.
      If Me.CacheExists Then
        result = SharedOfflineProvider.TaskList.LoadById(taskListId)
        Return result
      Else
        taskLists = Me.LoadAll()
      End If

      If taskLists IsNot Nothing Then
        ' Where runs twice, once to count and once to take First; with duplicate ids, the first
        ' entry in list order wins.
        If taskLists.Where(Function(t) t.TaskListId = taskListId).Count <> 0 Then

          ' Tagastame vaata siis mis taskList on
          Return taskLists.Where(Function(t) t.TaskListId = taskListId).First
        End If
      End If

      Return result
    End Function
#End Region

#Region "Load All"

    Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Notification.TaskList)
      If Me.CacheExists Then
        Dim taskLists As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Notification.TaskList)
        taskLists = SharedOfflineProvider.TaskList.LoadAll()
        Return taskLists
      Else
        Dim request As New Provider.Request()
        Dim response As Provider.Response

        response = WebServiceProvider.Execute(Job.TaskLoadAll, request)
        If response.ServerReturnedNull Then

          ' A null reply returns Nothing, which LoadById treats as no match.
          Return Nothing
        Else
          Dim taskLists As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Notification.TaskList)

          Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Notification.TaskList).FromXmlString(Me.Provider.TaskList, response.ToString())

        End If
      End If
    End Function
#End Region

#Region "Check Name"
    Public Overrides Function CheckName(taskListId As Integer, name As String) As Boolean

      Dim request As New Provider.Request()
      Dim response As Provider.Response
      ' Ids are sent as strings here, unlike the integer parameters used by the organizational
      ' unit provider.
      request.Parameters.Add("taskListId", taskListId.ToString)
      request.Parameters.Add("name", name)

      response = WebServiceProvider.Execute(Job.TaskCheckName, request)
      If response.ServerReturnedNull Then
        Return False
      Else
        ' A null reply counts as False; any text CBool cannot convert throws.
        Return CBool(response.ToString)
      End If

    End Function
#End Region

#Region "Delete"
    Public Overrides Sub Delete(taskListId As Integer)
      Dim request As New Provider.Request()
      request.Parameters.Add("taskListId", taskListId.ToString)
      WebServiceProvider.Execute(Job.TaskDelete, request)
    End Sub
#End Region

#Region "In Use"
    Public Overrides Function InUse(taskListId As Integer) As Boolean
      Dim request As New Provider.Request()
      Dim response As Provider.Response
      request.Parameters.Add("taskListId", taskListId.ToString)

      response = WebServiceProvider.Execute(Job.TaskInUse, request)
      If response.ServerReturnedNull Then
        Return False
      Else
        Return CBool(response.ToString)
      End If

    End Function
#End Region

#Region "save"
    Public Overrides Function Save(TaskList As GartaNia.Fundamentals.Model.Notification.TaskList) As Integer
      Dim request As New Provider.Request()
      request.Parameters.Add("taskList", TaskList.ToXmlString())
      ' The server's reply is parsed with CInt and returned; non-numeric text throws.
      Return CInt(WebServiceProvider.Execute(Job.TaskSave, request).ToString())
    End Function
#End Region

  End Class

End Namespace
