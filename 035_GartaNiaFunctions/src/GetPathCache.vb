Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Enums


Public Class GetPathCache


#Region "Private members"

  Private Shared _GetPathCache As Dictionary(Of String, GartaNiaObjectList(Of PathElement))
  Private Shared ReadOnly _CacheLock As New Object()

#End Region


#Region "Private properties"

  ''' <summary>
  ''' #25024
  ''' caches the GetPath from dbo.PathElement.
  ''' This global cache helps to avoid more calls for retrieving the PathElements which are nearly the same each time.
  ''' Especially needful with big result sets.
  ''' The dictionary key is defined as
  ''' point in query + constants/arguments/id's and so on...
  ''' </summary>
  Private Shared ReadOnly Property GetPathCache As Dictionary(Of String, GartaNiaObjectList(Of PathElement))
    Get
      If _GetPathCache Is Nothing Then _GetPathCache = New Dictionary(Of String, GartaNiaObjectList(Of PathElement))()
      Return _GetPathCache
    End Get
  End Property

#End Region


#Region "Public methods"

  ''' <summary>
  ''' #25024
  ''' clears the GetPath cache.
  ''' </summary>
  Public Shared Sub ClearCache()
    SyncLock _CacheLock
      _GetPathCache = Nothing
    End SyncLock
  End Sub


  ''' <summary>
  ''' #25024
  ''' Loads the PathElements from cache or database.
  ''' The retrieved PathElements should always be the same for a specific id + type combination relative to the parent path.
  ''' </summary>
  Public Shared Function GetPathToNode(ByVal provider As Provider, ByVal nodeId As Integer, ByVal nodeType As NodeType) As GartaNiaObjectList(Of PathElement)

    ' Without a provider nothing is loaded, and the cache is neither read nor filled.
    If provider Is Nothing Then Return Nothing


    ' The key is the node id and the numeric type, e.g. node 15 of type 3 gives "15;3". The user
    ' is not part of the key, so cached paths are shared across users.
    Dim cacheKey As String = nodeId.ToString() & ";" & CType(nodeType, Integer).ToString()

    SyncLock _CacheLock
      If GetPathCache.ContainsKey(cacheKey) Then
        ' The same list instance is handed to every caller, so changing it changes the cached
        ' path.
        Return GetPathCache(cacheKey)
      End If

      Dim parentPath As GartaNiaObjectList(Of PathElement) = provider.PathElement.GetPath(nodeType, nodeId)

      ' A Nothing result is not cached and is looked up again on the next call.
      If parentPath Is Nothing Then
        Return parentPath
      End If

      GetPathCache.Add(cacheKey, parentPath)

      Return parentPath
    End SyncLock


  End Function


  ''' <summary>
  ''' #26265
  ''' Loads the path to the specified noded and returns it as string.
  ''' </summary>
  ''' <param name="includeRoot">
  ''' Determines whether the root should be included in the string path.
  ''' </param>
  Public Shared Function GetStringPathToNode(ByVal provider As Provider, ByVal nodeId As Integer, ByVal nodeType As NodeType, Optional ByVal includeRoot As Boolean = True) As String

    Dim parentPath As GartaNiaObjectList(Of PathElement) = GetPathToNode(provider, nodeId, nodeType)

    ' A missing or empty path gives an empty string.
    If parentPath Is Nothing OrElse parentPath.Count = 0 Then
      Return String.Empty
    End If

    Dim pathString As String = String.Empty

    If includeRoot Then
      For Each element As PathElement In parentPath
        ' Each name is followed by a backslash, e.g. Root, A, B gives "Root\A\B\".
        pathString &= element.Name & "\"
      Next
    Else
      ' A path of one element returns that element's name without a trailing backslash, even
      ' though it is the root.
      If parentPath.Count = 1 Then
        pathString = parentPath(0).Name
      Else
        ' Starting at index 1 skips the root, e.g. Root, A, B gives "A\B\".
        For i As Integer = 1 To parentPath.Count - 1
          Dim element As PathElement = parentPath(i)
          pathString &= element.Name & "\"
        Next
      End If
    End If

    Return pathString

  End Function

#End Region

End Class
