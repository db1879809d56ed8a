' Keeps an in-memory store of model objects for the offline provider, grouped by short type name
' and then by integer id. Each entry may own a file in an OfflineStorage over the given directory.
' The constructor fills the store with the users that User.LoadAll returns for the provider, with
' no file attached. InsertObject writes the object's XML to a new file and caches it, UpdateObject
' swaps in a new instance and rewrites that file, and DeleteObject deletes both the file and the
' entry. Ids come from GetIdValue, which knows only NumberSeriesYear and User, so inserting any
' other type throws NotImplementedException.
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers.Offline
    Friend Class OfflineCache
        Private _OfflineDirectory As IO.DirectoryInfo
        Private _OfflineStorage As OfflineStorage
        Private _Provider As Provider
        ''' <summary>
        ''' The outer key is the runtime type's short Name; the inner key is the id from GetIdValue.
        ''' </summary>
        Private _ObjectCache As Dictionary(Of String, Dictionary(Of Integer, CacheObject))

        Private Class CacheObject
            Public GartaNiaObject As GartaNiaObject
            Public OfflineFile As OfflineStorage.OfflineFile

            Public Sub New(gartaNiaObject As GartaNiaObject, offlineFile As OfflineStorage.OfflineFile)
                Me.GartaNiaObject = gartaNiaObject
                Me.OfflineFile = offlineFile
            End Sub

        End Class

        ''' <summary>
        ''' InstantiateObjects runs last, after every field is set, because it reads _Provider and
        ''' writes into _ObjectCache.
        ''' </summary>
        Public Sub New(directory As IO.DirectoryInfo, provider As Provider)
            _OfflineDirectory = directory
            _OfflineStorage = New OfflineStorage(_OfflineDirectory)
            _Provider = provider
            _ObjectCache = New Dictionary(Of String, Dictionary(Of Integer, CacheObject))
            InstantiateObjects()
        End Sub

        Private Sub InstantiateObjects()
            ' Users are cached without an OfflineFile, so later updates and deletes of them change
            ' only memory, never the disk.
            Dim userList As GartaNiaObjectList(Of Model.Users.User) = Model.Users.User.LoadAll(_Provider)
            If userList IsNot Nothing AndAlso userList.Count > 0 Then
                For Each user As Model.Users.User In userList
                    Dim entry As New CacheObject(user, Nothing)
                    AddToCache(entry)
                Next
            End If
        End Sub

        Private Function InstantiateObject(xml As Xml.XmlDocument) As GartaNiaObject
            ' The object's type is read from the name of the first element under the root "object"
            ' element; a document without one yields Nothing.
            Dim currentElement As System.Xml.XmlElement = TryCast(xml.SelectSingleNode("/object/*"), System.Xml.XmlElement)
            If currentElement IsNot Nothing Then
                Select Case currentElement.Name
                    Case GetType(Model.NumberSeriesYear).Name
                    Case GetType(Model.Users.UserInformation).Name
                        Return Model.Users.UserInformation.FromXml(_Provider, currentElement)
                    Case Else
                        Throw New NotImplementedException($"Support for the class {currentElement.Name} is not implemented in the offline provider")
                End Select
            End If
        End Function

        Private Sub AddToCache(cacheObject As CacheObject)
            ' Keys use the runtime type's short name, so lookups must pass that exact type, not a
            ' base type, and two types with the same short name share one group.
            Dim key As String = cacheObject.GartaNiaObject.GetType().Name
            If Not _ObjectCache.ContainsKey(key) Then
                _ObjectCache.Add(key, New Dictionary(Of Integer, CacheObject))
            End If

            Dim keyId As Integer = GetIdValue(cacheObject.GartaNiaObject)
            ' A second object with the same type and id replaces the earlier entry instead of
            ' being added beside it.
            If Not _ObjectCache(key).ContainsKey(keyId) Then
                _ObjectCache(key).Add(keyId, cacheObject)
            Else
                _ObjectCache(key)(keyId) = cacheObject
            End If
        End Sub

        Private Sub RemoveFromCache(object_ As GartaNiaObject)
            Dim key As String = object_.GetType().Name
            If _ObjectCache.ContainsKey(key) AndAlso _ObjectCache(key).ContainsKey(GetIdValue(object_)) Then
                ' The stored file, if it has one, is deleted before the entry leaves the cache.
                Dim fileInfo As OfflineStorage.OfflineFile = _ObjectCache(key)(GetIdValue(object_)).OfflineFile
                If fileInfo IsNot Nothing Then _OfflineStorage.DeleteFile(fileInfo)
                _ObjectCache(key).Remove(GetIdValue(object_))
            End If
        End Sub

        ''' <summary>
        ''' Maps an object to its cache id: NumberSeriesYear uses NumberSeriesId and User uses
        ''' UserId.
        ''' </summary>
        Private Function GetIdValue(gartaNiaObject As GartaNiaObject) As Integer
            Select Case gartaNiaObject.GetType().Name
                Case GetType(Model.NumberSeriesYear).Name
                    Return DirectCast(gartaNiaObject, Model.NumberSeriesYear).NumberSeriesId
				Case GetType(Model.Users.User).Name
					Return DirectCast(gartaNiaObject, Model.Users.User).UserId
				Case Else
                    Throw New NotImplementedException($"Support for the class {gartaNiaObject.GetType().Name} is not implemented in the offline provider")
            End Select
        End Function

        Public Function ObjectsExists(type As Type) As Boolean
            Return _ObjectCache IsNot Nothing AndAlso _ObjectCache.ContainsKey(type.Name)
        End Function

        Public Function ObjectExists(type As Type, id As Integer) As Boolean
            Return _ObjectCache IsNot Nothing AndAlso _ObjectCache.ContainsKey(type.Name) AndAlso _ObjectCache(type.Name).ContainsKey(id)
        End Function

        ''' <summary>
        ''' Returns Nothing when the type or id is not cached.
        ''' </summary>
        Public Function GetObject(type As Type, id As Integer) As GartaNiaObject
            If ObjectExists(type, id) Then
                Return _ObjectCache(type.Name)(id).GartaNiaObject
            End If
        End Function

        ''' <summary>
        ''' Builds a new list on each call, holding the cached instances themselves. A type with no
        ''' group gives Nothing, not an empty list.
        ''' </summary>
        Public Function GetObjects(type As Type) As GartaNiaObjectList(Of GartaNiaObject)
            If _ObjectCache.ContainsKey(type.Name) Then
                Dim list As New GartaNiaObjectList(Of GartaNiaObject)
                For Each cacheObject As CacheObject In _ObjectCache(type.Name).Values
                    list.Add(cacheObject.GartaNiaObject)
                Next
                Return list
            End If
        End Function

        Public Sub InsertObject(object_ As GartaNiaObject)
            ' CreateFile writes the object's current XML, and the returned file becomes the
            ' entry's OfflineFile, which UpdateObject later rewrites and RemoveFromCache deletes.
            Dim entry As New CacheObject(object_, _OfflineStorage.CreateFile(object_.ToXmlString()))
            AddToCache(entry)
        End Sub

        Public Sub UpdateObject(object_ As GartaNiaObject)
            Dim key As String = object_.GetType().Name
            ' An object that is not already cached is ignored; UpdateObject never inserts.
            If _ObjectCache.ContainsKey(key) Then
                Dim keyId As Integer = GetIdValue(object_)
                If _ObjectCache(key).ContainsKey(keyId) Then
                    Dim cacheObject As CacheObject = _ObjectCache(key)(keyId)
                    ' The entry takes the new instance, and its file, if it has one, is rewritten
                    ' from that instance.
                    cacheObject.GartaNiaObject = object_
                    If cacheObject.OfflineFile IsNot Nothing Then
                        cacheObject.OfflineFile.Content = cacheObject.GartaNiaObject.ToXmlString()
                        _OfflineStorage.SaveFile(cacheObject.OfflineFile)
                    End If
                End If
            End If
        End Sub

        Public Sub DeleteObject(gartaNiaObject As GartaNiaObject)
            ' Removal goes by type and id, so any instance with the same id removes the cached
            ' entry, not only the instance that was inserted.
            RemoveFromCache(gartaNiaObject)
        End Sub

    End Class

End Namespace
