' Serves document extension lookups and changes over the web service, or from the shared offline
' provider when CacheExists reports a local cache. Reads go through LoadAll, which runs one job
' and parses the XML reply into a list. The single-item lookups filter that list in memory, so
' each lookup without a cache downloads every extension. Each write or check sends one job with
' named parameters and converts the plain-text reply, turning a null reply into Nothing, 0 or
' False.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers
Namespace Model.Providers.WebService
Public Class DocumentExtension : Inherits Providers.DocumentExtension
  Public Sub New(provider As Provider)
    MyBase.New(provider)
  End Sub

  ''' <summary>
  ''' Casts the base Provider to the web service Provider; the cast throws InvalidCastException if
  ''' this object was built with any other provider kind.
  ''' </summary>
  Public ReadOnly Property WebServiceProvider() As Provider
    Get
      Return CType(Provider, Provider)
    End Get
  End Property

  Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.DocumentExtension)
    Try
      ' Any exception from CacheExists or the offline lookup is caught and dropped, so a failing
      ' cache falls through to the web service instead of reaching the caller.
      If CacheExists() Then Return SharedOfflineProvider.DocumentExtension.LoadAll()
    Catch ex As Exception
    End Try

    Dim request As Provider.Request = New Provider.Request()
    Dim resp As Provider.Response = WebServiceProvider.Execute(Job.DocumentExtension_LoadAll, request)

    ' A null reply yields Nothing rather than an empty list, and LoadById and LoadByExtension
    ' check for that before filtering.
    If resp.ServerReturnedNull Then
      Return Nothing
    End If

    Dim resultList = New GartaNiaObjectList(Of Model.DocumentExtension)()
    Return GartaNiaObjectList(Of Model.DocumentExtension).FromXmlString(Provider.DocumentExtension, resp.ToString())

  End Function

  Public Overrides Function LoadById(documentExtensionId As Integer) As Model.DocumentExtension
    ' This cache check has no Try, so an exception from CacheExists or the offline lookup here
    ' reaches the caller.
    If CacheExists() Then Return SharedOfflineProvider.DocumentExtension.LoadById(documentExtensionId)

    Dim list = LoadAll()
    If list Is Nothing Then Return Nothing
    ' If no item has this id, the result is Nothing.
    Return list.Where(Function(t) t.DocumentExtensionId = documentExtensionId).FirstOrDefault()
  End Function

  Public Overrides Function LoadByExtension(extension As String) As Model.DocumentExtension
    Try
      If CacheExists() Then Return SharedOfflineProvider.DocumentExtension.LoadByExtension(extension)
    Catch ex As Exception
    End Try

    Dim list = LoadAll()
    If list Is Nothing Then Return Nothing
    ' Both sides are lowercased, so a search for "PDF" matches a stored "pdf". The argument and
    ' every item's Extension must be non-null, or ToLower throws.
    Return list.Where(Function(t) t.Extension.ToLower() = extension.ToLower()).FirstOrDefault()
  End Function


  Public Overrides Function Save(documentExtension As Model.DocumentExtension) As Integer
    Dim request = New Provider.Request()
    ' The whole object travels as XML text from ToXmlString under the key "documentExtension".
    request.Parameters.Add("documentExtension", documentExtension.ToXmlString())
    Dim resp As Provider.Response = WebServiceProvider.Execute(Job.DocumentExtension_Save, request)

    If resp.ServerReturnedNull Then
      Return 0
    End If

    ' The reply text goes through CInt, so "42" gives 42 and non-numeric text throws
    ' InvalidCastException.
    Return CInt(resp.ToString)
  End Function

  Public Overrides Sub Delete(documentExtensionId As Integer)
    Dim request = New Provider.Request()
    request.Parameters.Add("documentExtensionId", documentExtensionId)
    Dim resp As Provider.Response = WebServiceProvider.Execute(Job.DocumentExtension_Delete, request)
  End Sub

  Public Overrides Function CheckName(documentExtensionId As Integer, extension As String) As Boolean
    Dim request = New Provider.Request()
    request.Parameters.Add("documentExtensionId", documentExtensionId)
    request.Parameters.Add("extension", extension)
    Dim resp As Provider.Response = WebServiceProvider.Execute(Job.DocumentExtension_CheckName, request)


    If resp.ServerReturnedNull Then
      Return False
    End If

    ' The reply text goes through CBool, so "True" gives True.
    Return CBool(resp.ToString)
  End Function

  Public Overrides Function InUse(extension As String) As Boolean
    Dim request = New Provider.Request()
    request.Parameters.Add("extension", extension)
    Dim resp As Provider.Response = WebServiceProvider.Execute(Job.DocumentExtension_InUse, request)

    If resp.ServerReturnedNull Then
      Return False
    End If

    Return CBool(resp.ToString)
  End Function
End Class

End Namespace
