' Implements the file status operations by sending named-parameter requests to the web service
' provider, one Job per operation, and turning the replies into booleans, integers or
' XML-deserialised lists. Reads first check CacheExists and, when it is set, hand the call to
' SharedOfflineProvider.FileStatus instead of the server. Single-item and filtered reads are built
' on LoadAll: they fetch the full list and narrow it in memory, so each one costs a full LoadAll
' round trip when no cache exists.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Setting.SettingEnum
Imports GartaNia.Fundamentals.Model.Setting.SettingDropDownItemNew

Namespace Model.Providers.WebService
  Public Class FileStatus
    Inherits Model.Providers.FileStatus

#Region "Web Service Provider"

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Provider
      Get
        Return Provider
      End Get
    End Property

#End Region

    Public Overrides Sub ResetUniqueStatus(fileStatusPropertyId As Enums.FileStatusProperty)

      Dim request As New Provider.Request()
      request.Parameters.Add("fileStatusPropertyId", CInt(fileStatusPropertyId))

      WebServiceProvider.Execute(Job.FileStatus_ResetUniqueStatus, request)

    End Sub

    Public Overrides Sub Delete(fileStatusId As Integer)

      Dim request As New Provider.Request()
      request.Parameters.Add("fileStatusId", fileStatusId)

      WebServiceProvider.Execute(Job.FileStatus_Delete, request)

    End Sub

    Public Overrides Function InUse(fileStatusId As Integer) As Boolean

      Dim request As New Provider.Request()
      request.Parameters.Add("fileStatusId", fileStatusId)

      Dim response = WebServiceProvider.Execute(Job.FileStatus_InUse, request)

      ' A null server reply is reported as False. Any other reply text goes through Visual Basic's
      ' implicit String-to-Boolean conversion, so it must read as True/False or as a number.
      If response.ServerReturnedNull Then Return False

      Return response.ToString()

    End Function

    Public Overrides Function CheckName(fileStatusId As Integer, status As String) As Boolean
      Dim request As New Provider.Request()
      request.Parameters.Add("fileStatusId", fileStatusId)
      request.Parameters.Add("status", status)

      Dim response = WebServiceProvider.Execute(Job.FileStatus_CheckName, request)

      If response.ServerReturnedNull Then Return False

      Return response.ToString()
    End Function

    Public Overrides Function LoadById(fileStatusId As Integer) As Model.FileStatus

      If CacheExists Then
        Return SharedOfflineProvider.FileStatus.LoadById(fileStatusId)
      End If

      Dim fileStatusList As GartaNiaObjectList(Of Model.FileStatus) = LoadAll()

      If fileStatusList Is Nothing Then Return Nothing

      ' Looks the id up in the full list. If ids 1 and 3 are loaded, asking for 2 gives Nothing
      ' and asking for 3 gives the first item whose FileStatusId is 3.
      If fileStatusList.Where(Function(t) t.FileStatusId = fileStatusId).Count = 0 Then
        Return Nothing
      Else

        Return fileStatusList.Where(Function(t) t.FileStatusId = fileStatusId).First()

      End If

    End Function

    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.FileStatus)

      If CacheExists Then
        Return SharedOfflineProvider.FileStatus.LoadAll()
      End If

      Dim request As New Provider.Request()

      Dim response As Provider.Response = WebServiceProvider.Execute(Job.FileStatus_LoadAll, request)

      ' A null reply yields Nothing rather than an empty list, so the filtering methods below test
      ' for Nothing before using it.
      If response.ServerReturnedNull Then Return Nothing

      Dim fileStatusList As New GartaNiaObjectList(Of Model.FileStatus)

      fileStatusList = GartaNiaObjectList(Of Model.FileStatus).FromXmlString(Provider.FileStatus, response.ToString())

      Return fileStatusList

    End Function

    Public Overrides Function LoadAllShownInFilters() As GartaNiaObjectList(Of Model.FileStatus)

      If CacheExists Then
        Return SharedOfflineProvider.FileStatus.LoadAllShownInFilters()
      End If

      Dim fileStatusList = LoadAll()

      If fileStatusList IsNot Nothing Then

        ' Walks backwards so that RemoveAt does not shift items not yet visited. With three items,
        ' removing index 2 leaves indexes 0 and 1 unchanged for the next passes.
        For i = fileStatusList.Count - 1 To 0 Step -1

          If fileStatusList(i).IsShownInFilter = False Then
            fileStatusList.RemoveAt(i)
          End If

        Next

      End If

      Return fileStatusList

    End Function

    Public Overrides Function Save(fileStatus As Model.FileStatus) As Integer

      Dim request As New Provider.Request()
      request.Parameters.Add("fileStatus", fileStatus.ToXmlString)
      Dim response = WebServiceProvider.Execute(Job.FileStatus_Save, request)

      ' The reply text is converted to Integer on return, so the server must answer with a number.
      Return response.ToString()

    End Function

    Public Overrides Function LoadAvailableStatusList(fileStatusId As Integer, fileTypeId As Integer, fileId As Integer) As GartaNiaObjectList(Of Model.FileStatus)

      Dim currentFileType As Model.FileType = Model.FileType.LoadById(Provider, fileTypeId)

      ' True only when the Show_All_File_Statuses drop-down setting equals Yes.
      Dim allStatuses = Settings.GetDropDownValue(Show_All_File_Statuses) = Yes

      'Excludes all not available statues
      If (currentFileType IsNot Nothing AndAlso currentFileType.IsStatusesEnabled) Or allStatuses Then

        ' The server builds the list when the file type has statuses enabled or all statuses are
        ' shown. This branch comes before the cache check, so it reaches the server even when
        ' CacheExists is set.
        Dim request As New Provider.Request()
        request.Parameters.Add("fileStatusId", fileStatusId)
        request.Parameters.Add("fileTypeId", fileTypeId)
        request.Parameters.Add("fileId", fileId)

        Dim response = WebServiceProvider.Execute(Job.FileStatus_LoadAvailableStatusList, request)
        If response.ServerReturnedNull Then Return Nothing
        Dim fileStatusList As GartaNiaObjectList(Of Model.FileStatus) = GartaNiaObjectList(Of Model.FileStatus).FromXmlString(Provider.FileStatus, response.ToString())

        Return fileStatusList
      Else
        If CacheExists Then
          Return SharedOfflineProvider.FileStatus.LoadAvailableStatusList(fileStatusId, fileTypeId, fileId)
        End If

        Dim fileStatusList As GartaNiaObjectList(Of Model.FileStatus) = LoadAll()

        If fileStatusList IsNot Nothing Then

          For i = fileStatusList.Count - 1 To 0 Step -1
            ' Unavailable statuses are dropped, except the one passed in. If a file's current
            ' status 5 has been made unavailable, the list still contains 5 alongside every
            ' available status.
            If fileStatusList(i).IsAvailable = False AndAlso fileStatusList(i).FileStatusId <> fileStatusId Then
              fileStatusList.RemoveAt(i)
            End If
          Next

        End If

        Return fileStatusList
      End If
    End Function

    Public Overrides Function LoadByFileTypeId(fileTypeId As Integer) As GartaNiaObjectList(Of Model.FileStatus)
      Throw New NotImplementedException("LoadByFileTypeId")
    End Function

    Public Overrides Function FileStatusWithActivenativeStatusExists() As Boolean

      If CacheExists Then
        Return SharedOfflineProvider.FileStatus.FileStatusWithActivenativeStatusExists()
      End If

      Dim result = False
      Dim vFileStatusList = LoadAll()

      If vFileStatusList IsNot Nothing Then
        ' True when at least one status has NativeStatus ACTIVE. An empty list or a Nothing reply
        ' gives False.
        result = (From o In vFileStatusList Where o.NativeStatus = FileStatusNativeStatus.ACTIVE).Count > 0
      End If

      Return result

    End Function


  End Class
End Namespace
