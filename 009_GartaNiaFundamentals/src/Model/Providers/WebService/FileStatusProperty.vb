' Provides the file status property operations over the web service. LoadAll and IsSetOnFile query
' the server, and Save posts a property as XML. LoadById filters LoadAll in memory, or uses
' SharedOfflineProvider when CacheExists is set.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers.WebService
  Public Class FileStatusProperty
    Inherits Model.Providers.FileStatusProperty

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

    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.FileStatusProperty)

      ' No CacheExists check is made here, so this always issues a request; LoadById only reaches
      ' it when no cache exists.
      Dim request As New Provider.Request()
      Dim response As Provider.Response = WebServiceProvider.Execute(Job.FileStatusProperty_LoadAll, request)

      If response.ServerReturnedNull Then Return Nothing

      Dim fileStatusPropertyList As New GartaNiaObjectList(Of Model.FileStatusProperty)

      fileStatusPropertyList = GartaNiaObjectList(Of Model.FileStatusProperty).FromXmlString(Provider.FileStatusProperty, response.ToString())

      Return fileStatusPropertyList

    End Function

    Public Overrides Function LoadById(fileStatusPropertyId As Integer) As Model.FileStatusProperty
      If CacheExists Then
        Return SharedOfflineProvider.FileStatusProperty.LoadById(fileStatusPropertyId)
      End If

      Dim fileStatusPropertyList As GartaNiaObjectList(Of Model.FileStatusProperty) = LoadAll()

      If fileStatusPropertyList Is Nothing Then Return Nothing

      ' FirstOrDefault yields Nothing when no property has the requested id, and the first match
      ' if several share it.
      Return fileStatusPropertyList.Where(Function(t) t.FileStatusPropertyId = fileStatusPropertyId).FirstOrDefault()
    End Function

    Public Overrides Sub Save(fileStatusProperty As Model.FileStatusProperty)
      Dim request As New Provider.Request()
      request.Parameters.Add("fileStatusProperty", fileStatusProperty.ToXmlString())

      WebServiceProvider.Execute(Job.FileStatusProperty_Save, request)
    End Sub

    Public Overrides Function IsSetOnFile(fileId As Integer, fileStatusPropertyId As Enums.FileStatusProperty) As Boolean

      Dim request As New Provider.Request()
      request.Parameters.Add("fileId", fileId)
      ' The enum is sent as its Integer value. A null reply is False; other reply text goes
      ' through Visual Basic's implicit String-to-Boolean conversion.
      request.Parameters.Add("fileStatusPropertyId", CInt(fileStatusPropertyId))

      Dim response = WebServiceProvider.Execute(Job.FileStatusProperty_IsSetOnFile, request)

      If response.ServerReturnedNull Then Return False

      Return response.ToString()

    End Function

  End Class
End Namespace
