
Namespace Model
	''' <summary>
	''' What every provider knows about the user it works for (id, user, credentials, admin mode),
	''' the process-wide online and offline providers, and the offline cache of the part providers.
	''' Written from the concrete providers and the callers.
	''' </summary>
	Partial Public MustInherit Class Provider

		Private _UserId As Integer
		Private _CurrentUser As Users.User
		Private _LoadingUserId As Boolean
		Protected _IsAdmin As Boolean

		''' <summary>
		''' A provider for the given user, who signs in with userName and password.
		''' </summary>
		Public Sub New(ByVal user As Users.User, ByVal userName As String, ByVal password As String)
			Me.New(False)
			Me._CurrentUser = user
			If user IsNot Nothing Then Me._UserId = user.UserId
			Me.UserName = userName
			Me.Password = password
			Me.LoggedUserUsed = True
		End Sub

		''' <summary>
		''' Stamped when the provider is made; tells providers apart in logs.
		''' </summary>
		Public Property CheckCode As String

		Public Property UserName As String
		Public Property Password As String

		''' <summary>
		''' True when the provider was made for a signed-in user (with user name and password)
		''' rather than for the program's own identity.
		''' </summary>
		Public Property LoggedUserUsed As Boolean

		Public ReadOnly Property IsAdmin As Boolean
			Get
				Return _IsAdmin
			End Get
		End Property

		''' <summary>
		''' The exception type the log gives exceptions raised through this provider; Nothing
		''' leaves the choice to the log.
		''' </summary>
		Public Property ExceptionTypeForLogExceptions As Log.ExceptionType?

		''' <summary>
		''' The id of the user the provider works for: the given user's id, else the id the
		''' storage reports for the signed-in identity (asked once).
		''' </summary>
		Public Property UserId As Integer
			Get
				If _UserId <= 0 AndAlso _CurrentUser IsNot Nothing Then _UserId = _CurrentUser.UserId
				If _UserId <= 0 AndAlso Not _LoadingUserId Then
					_LoadingUserId = True
					Try
						_UserId = Me.User.LoadUserId()
					Catch ex As NotImplementedException
						' This storage cannot report the signed-in user.
					End Try
				End If
				Return _UserId
			End Get
			Set(value As Integer)
				_UserId = value
				If _CurrentUser IsNot Nothing AndAlso _CurrentUser.UserId <> value Then _CurrentUser = Nothing
			End Set
		End Property

		''' <summary>
		''' The user the provider works for, loaded by UserId on first read.
		''' </summary>
		Public Property CurrentUser As Users.User
			Get
				If _CurrentUser Is Nothing AndAlso UserId > 0 Then
					_CurrentUser = Me.User.LoadById(UserId)
				End If
				Return _CurrentUser
			End Get
			Set(value As Users.User)
				_CurrentUser = value
				If value IsNot Nothing Then _UserId = value.UserId
			End Set
		End Property

		''' <summary>
		''' Copies the user, credentials and modes of source into this provider (used by clones).
		''' </summary>
		Public Sub CopyValues(ByVal source As Provider)
			If source Is Nothing Then Return
			Me._UserId = source._UserId
			Me._CurrentUser = source._CurrentUser
			Me._IsAdmin = source._IsAdmin
			Me.UserName = source.UserName
			Me.Password = source.Password
			Me.LoggedUserUsed = source.LoggedUserUsed
			Me.ExceptionTypeForLogExceptions = source.ExceptionTypeForLogExceptions
		End Sub

		''' <summary>
		''' A shallow copy of this provider.
		''' </summary>
		Public Overridable Function Clone() As Object
			Return Me.MemberwiseClone()
		End Function

#Region " Process-wide providers and the offline cache "

		Public Shared Property SharedOnlineProvider As Provider
		Public Shared Property SharedOfflineProvider As Provider
		Public Shared Property GopaProvider As Provider

		Private Shared _CacheFolderPath As String

		''' <summary>
		''' Folder of the program's local cache; by default GartaNia\Cache under the user's local
		''' application data.
		''' </summary>
		Public Shared Property CacheFolderPath As String
			Get
				If String.IsNullOrEmpty(_CacheFolderPath) Then
					_CacheFolderPath = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "GartaNia", "Cache")
				End If
				Return _CacheFolderPath
			End Get
			Set(value As String)
				_CacheFolderPath = value
			End Set
		End Property

		''' <summary>
		''' The part providers of the shared offline provider, each a cache for its node type.
		''' </summary>
		Private Shared Function CacheProviders() As List(Of Providers.ProviderBaseClass)
			Dim result As New List(Of Providers.ProviderBaseClass)
			Dim offline As Provider = SharedOfflineProvider
			If offline Is Nothing Then Return result
			For Each p As Reflection.PropertyInfo In offline.GetType().GetProperties(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance)
				If p.GetIndexParameters().Length = 0 AndAlso GetType(Providers.ProviderBaseClass).IsAssignableFrom(p.PropertyType) Then
					Dim part As Providers.ProviderBaseClass = Nothing
					Try
						part = TryCast(p.GetValue(offline, Nothing), Providers.ProviderBaseClass)
					Catch ex As Reflection.TargetInvocationException
						' A part the offline storage does not serve.
					End Try
					If part IsNot Nothing AndAlso Not result.Contains(part) Then result.Add(part)
				End If
			Next
			Return result
		End Function

		Public Shared Function GetCacheProviderByNodeType(ByVal nodeType As Enums.NodeType) As Providers.ProviderBaseClass
			For Each part As Providers.ProviderBaseClass In CacheProviders()
				Dim partNodeType As Enums.NodeType
				Try
					partNodeType = part.NodeType
				Catch ex As Exception
					Continue For
				End Try
				If partNodeType = nodeType Then Return part
			Next
			Return Nothing
		End Function

		Public Shared Function GetCacheProvidersWhereOfflineExists() As List(Of Providers.ProviderBaseClass)
			Dim result As New List(Of Providers.ProviderBaseClass)
			For Each part As Providers.ProviderBaseClass In CacheProviders()
				Try
					If part.IsOfflineExists() Then result.Add(part)
				Catch ex As Exception
					' A part without an offline file.
				End Try
			Next
			Return result
		End Function

		''' <summary>
		''' Empties the offline cache of the part provider for nodeType, if there is one.
		''' </summary>
		Public Shared Sub ClearCashe(ByVal nodeType As Enums.NodeType)
			Dim part As Providers.ProviderBaseClass = GetCacheProviderByNodeType(nodeType)
			If part IsNot Nothing Then part.ClearCashe()
		End Sub

		''' <summary>
		''' The current value of the high-resolution performance counter.
		''' </summary>
		Public Shared Sub QueryPerformanceCounter(ByRef value As Long)
			value = Stopwatch.GetTimestamp()
		End Sub

#End Region

	End Class
End Namespace
