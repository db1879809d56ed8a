' Manages the links between file status properties and file statuses through the web service.
' Save, Delete and SaveListByFileStatus send a pair of ids or an XML list under a Job and read no
' reply, while InUseByOtherFileStatus asks the server directly. Every read goes through LoadAll,
' which delegates to SharedOfflineProvider when CacheExists is set and otherwise downloads every
' link. The lookups narrow that list in memory, so each lookup costs one full download.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers.WebService
  Public Class FileStatusPropertyFileStatus
    Inherits Model.Providers.FileStatusPropertyFileStatus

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

    ''' <summary>
    ''' The pair of ids identifies the single link to remove.
    ''' </summary>
    Public Overrides Sub Delete(fileStatusPropertyId As Integer, FileStatusId As Integer)
      Dim request As New Provider.Request()
      request.Parameters.Add("fileStatusPropertyId", fileStatusPropertyId)
      request.Parameters.Add("fileStatusId", FileStatusId)

      WebServiceProvider.Execute(Job.FileStatusPropertyFileStatus_Delete, request)
    End Sub
    Public Overrides Function LoadByFileStatus(FileStatus As Model.FileStatus) As GartaNiaObjectList(Of Model.FileStatusPropertyFileStatus)

      If CacheExists Then
        Return SharedOfflineProvider.FileStatusPropertyFileStatus.LoadByFileStatus(FileStatus)
      End If

      Dim fileStatusPropertyFileStatusList = LoadAll()

      If fileStatusPropertyFileStatusList IsNot Nothing Then

        ' Removes from the back so RemoveAt cannot skip an element. Only links whose FileStatusId
        ' matches the given status remain, and FileStatus must not be Nothing once the list has
        ' items.
        For i = fileStatusPropertyFileStatusList.Count - 1 To 0 Step -1
          If fileStatusPropertyFileStatusList(i).FileStatusId <> FileStatus.FileStatusId Then
            fileStatusPropertyFileStatusList.RemoveAt(i)
          End If
        Next

      End If

      Return fileStatusPropertyFileStatusList

    End Function

    Public Overrides Sub Save(fileStatusPropertyId As Integer, fileStatusId As Integer)

      Dim request As New Provider.Request()
      request.Parameters.Add("fileStatusPropertyId", fileStatusPropertyId)
      request.Parameters.Add("fileStatusId", fileStatusId)

      WebServiceProvider.Execute(Job.FileStatusPropertyFileStatus_Save, request)

    End Sub

    Public Overrides Sub SaveListByFileStatus(fileStatusId As Integer, fileStatusPropertyFileStatusList As GartaNiaObjectList(Of Model.FileStatusPropertyFileStatus))
      Dim request As New Provider.Request()
      request.Parameters.Add("fileStatusId", fileStatusId)
      ' The whole set of links for one status is sent at once as XML, together with the status id.
      request.Parameters.Add("fileStatusPropertyFileStatusList", fileStatusPropertyFileStatusList.ToXmlString())

      WebServiceProvider.Execute(Job.FileStatusPropertyFileStatus_SaveListByFileStatus, request)
    End Sub

    Public Overrides Function InUseByOtherFileStatus(fileStatusPropertyId As Enums.FileStatusProperty, fileStatusId As Integer) As Boolean

      Dim request As New Provider.Request()
      request.Parameters.Add("fileStatusPropertyId", CInt(fileStatusPropertyId))
      request.Parameters.Add("fileStatusId", fileStatusId)

      Dim response = WebServiceProvider.Execute(Job.FileStatusPropertyFileStatus_InUseByOtherFileStatus, request)

      ' The reply text is converted to Boolean by Visual Basic's implicit conversion, so it must
      ' read as True/False or as a number.
      Return response.ToString()
    End Function

    Public Overrides Function LoadByFileStatusPropertyId(fileStatusPropertyId As Enums.FileStatusProperty) As GartaNiaObjectList(Of Model.FileStatusPropertyFileStatus)

      If CacheExists Then
        Return SharedOfflineProvider.FileStatusPropertyFileStatus.LoadByFileStatusPropertyId(fileStatusPropertyId)
      End If

      Dim fileStatusPropertyFileStatusList = LoadAll()

      If fileStatusPropertyFileStatusList IsNot Nothing Then

        For i = fileStatusPropertyFileStatusList.Count - 1 To 0 Step -1
          ' The enum parameter is compared with each link's FileStatusPropertyId, so links for any
          ' other property are dropped.
          If fileStatusPropertyFileStatusList(i).FileStatusPropertyId <> fileStatusPropertyId Then
            fileStatusPropertyFileStatusList.RemoveAt(i)
          End If
        Next

      End If

      Return fileStatusPropertyFileStatusList

    End Function

    Public Overrides Function Load(FileStatusId As Integer, fileStatusPropertyId As Integer) As Model.FileStatusPropertyFileStatus
      If CacheExists Then
        Return SharedOfflineProvider.FileStatusPropertyFileStatus.Load(FileStatusId, fileStatusPropertyId)
      End If

      Dim fileStatusPropertyFileStatusList = LoadAll()

      If fileStatusPropertyFileStatusList Is Nothing Then Return Nothing

      ' Both ids must match. With links (status 4, property 1) and (4, 2), Load(4, 2) returns the
      ' second link and Load(2, 4) returns Nothing, because the arguments are status first, then
      ' property.
      If fileStatusPropertyFileStatusList.Where(Function(t) t.FileStatusId = FileStatusId AndAlso t.FileStatusPropertyId = fileStatusPropertyId).Count = 0 Then
        Return Nothing
      Else

        Return fileStatusPropertyFileStatusList.Where(Function(t) t.FileStatusId = FileStatusId AndAlso t.FileStatusPropertyId = fileStatusPropertyId).First()

      End If
    End Function

    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.FileStatusPropertyFileStatus)

      If CacheExists Then
        Return SharedOfflineProvider.FileStatusPropertyFileStatus.LoadAll()
      End If

      Dim request As New Provider.Request()
      Dim response As Provider.Response = WebServiceProvider.Execute(Job.FileStatusPropertyFileStatus_LoadAll, request)

      ' A null reply returns Nothing, which each lookup above either passes on or turns into
      ' Nothing.
      If response.ServerReturnedNull Then Return Nothing

      Dim fileStatusPropertyFileStatusList As New GartaNiaObjectList(Of Model.FileStatusPropertyFileStatus)

      fileStatusPropertyFileStatusList = GartaNiaObjectList(Of Model.FileStatusPropertyFileStatus).FromXmlString(Provider.FileStatusPropertyFileStatus, response.ToString())

      Return fileStatusPropertyFileStatusList

    End Function

  End Class
End Namespace
