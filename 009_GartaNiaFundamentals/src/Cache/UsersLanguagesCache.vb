' Finds the language for a provider's user. It first looks in a per-user dictionary keyed by
' UserId, then loads the user record. As a last resort it compares the provider's current user
' with the shared GopaProvider's current user. The dictionary sits on one lazily created shared
' instance, and each read of it goes through CheckClearCache, so after the base timeout it is
' dropped and recreated empty. Missing or undefined language values are logged through
' LogException.LogFromOutlook, and language value 1 is the fallback.
Imports System.Text

Namespace Cache
    Public NotInheritable Class UsersLanguagesCache
        Inherits CacheBase

        Private Property Provider() As Model.Provider
        Private Shared ReadOnly _lock As New Object()

        Private _UsersLanguagesDictCache As Dictionary(Of Integer, Enums.Languages)
        Private Shared _Instance As UsersLanguagesCache
        ''' <summary>
        ''' The instance is created under the lock on first access, so only the first caller's
        ''' Provider is kept. Later calls ignore their argument.
        ''' </summary>
        Private Shared ReadOnly Property Instance(Provider As Model.Provider) As UsersLanguagesCache
            Get
                SyncLock _lock
                    If _Instance Is Nothing Then
                        _Instance = New UsersLanguagesCache(Provider)
                    End If
                End SyncLock
                Return _Instance
            End Get
        End Property

        ''' <summary>
        ''' Every read can trigger the timed clear, which sets the field to Nothing. The dictionary
        ''' is then recreated empty right away, so callers never get Nothing but may find it emptied
        ''' between two reads.
        ''' </summary>
        Private ReadOnly Property UsersLanguagesDictCache As Dictionary(Of Integer, Enums.Languages)
            Get
                CheckClearCache()
                If _UsersLanguagesDictCache Is Nothing Then
                    _UsersLanguagesDictCache = New Dictionary(Of Integer, Enums.Languages)
                End If
                Return _UsersLanguagesDictCache
            End Get
        End Property

        Public Sub New(provider As Model.Provider)
            Me.Provider = provider
        End Sub

        ''' <summary>
        ''' The base ClearCache does nothing, so dropping the dictionary reference is the whole
        ''' effect.
        ''' </summary>
        Public Overrides Sub ClearCache()
            MyBase.ClearCache()
            _UsersLanguagesDictCache = Nothing
        End Sub

        ''' <summary>
        ''' A cache hit returns at once. Otherwise the language is derived from the two providers'
        ''' current users, and that derived result is not written to the cache.
        ''' </summary>
        Public Shared Function GetLanguageFromUserIdOrProviders(Provider As Model.Provider) As Enums.Languages
            Dim result As Enums.Languages
            If GetLanguageFromCacheDict(Provider, result) Then
                Return result
            Else
                Dim textToPresent As String = String.Empty
                Dim textToPresentFromGoPa As String = String.Empty

                Dim textToPresentPartOfCurrentUserExists As Boolean = False
                Dim textToPresentPartOfGoPaExists As Boolean = False

                Dim currentUsersLanguages As Integer = -1
                Dim gopaUsersLanguages As Integer = -1

                If Provider Is Nothing Then
                    textToPresent = "Provider is null"
                    textToPresentPartOfCurrentUserExists = True
                End If

                ' AndAlso stops Provider.CurrentUser from being read when Provider is Nothing.
                If textToPresentPartOfCurrentUserExists = False AndAlso Provider.CurrentUser Is Nothing Then
                    textToPresent = "Provider.CurrentUser is null"
                    textToPresentPartOfCurrentUserExists = True
                End If

                If textToPresentPartOfCurrentUserExists = False Then
                    currentUsersLanguages = Provider.CurrentUser.Language
                    If System.Enum.IsDefined(GetType(Enums.Languages), currentUsersLanguages) = False Then
                        textToPresent = String.Format("Provider.CurrentUser.Language is wrong {0}", currentUsersLanguages)
                        textToPresentPartOfCurrentUserExists = True
                    End If
                End If

                If textToPresentPartOfCurrentUserExists AndAlso String.IsNullOrEmpty(textToPresent) = False Then
                    textToPresent = "Debug exception (67366) in GetLanguagFromUserIdOrProviders" & vbCrLf & textToPresent
                    Model.Log.LogException.LogFromOutlook(Provider, textToPresent, False)
                End If

                ' GopaProvider is read from the type, not from the Provider argument, so this
                ' check runs even when Provider is Nothing.
                If Model.Provider.GopaProvider Is Nothing Then
                    textToPresentFromGoPa = "GopaProvider is null"
                    textToPresentPartOfGoPaExists = True
                End If

                If textToPresentPartOfGoPaExists = False AndAlso Model.Provider.GopaProvider.CurrentUser Is Nothing Then
                    textToPresentFromGoPa = "GopaProvider.CurrentUser is null"
                    textToPresentPartOfGoPaExists = True
                End If

                If textToPresentPartOfGoPaExists = False Then
                    gopaUsersLanguages = Model.Provider.GopaProvider.CurrentUser.Language
                    If System.Enum.IsDefined(GetType(Enums.Languages), gopaUsersLanguages) = False Then
                        textToPresentFromGoPa = String.Format("GopaProvider.CurrentUser.Language is wrong {0}", gopaUsersLanguages)
                        textToPresentPartOfGoPaExists = True
                    End If
                End If

                ' Only the Gopa message is logged here; the current-user message was already
                ' logged above.
                If textToPresentPartOfGoPaExists AndAlso String.IsNullOrEmpty(textToPresentFromGoPa) = False Then
                    textToPresent = "Debug exception (67366) in GetLanguagFromUserIdOrProviders" & vbCrLf & textToPresentFromGoPa
                    Model.Log.LogException.LogFromOutlook(Provider, textToPresent, False)
                End If

                ' Value 1 stays when both sources fail, or when both are valid but differ. For
                ' example, current 2 with Gopa 3 gives 1, while current 2 with Gopa invalid gives
                ' 2.
                Dim toReturn As Enums.Languages = CType(1, Enums.Languages)

                If textToPresentPartOfCurrentUserExists = False And textToPresentPartOfGoPaExists = False Then
                    If currentUsersLanguages = gopaUsersLanguages Then
                        toReturn = CType(currentUsersLanguages, Enums.Languages)
                    End If
                ElseIf textToPresentPartOfCurrentUserExists = False And textToPresentPartOfGoPaExists Then
                    toReturn = CType(currentUsersLanguages, Enums.Languages)
                ElseIf textToPresentPartOfCurrentUserExists And textToPresentPartOfGoPaExists = False Then
                    toReturn = CType(gopaUsersLanguages, Enums.Languages)
                End If

                Return toReturn
            End If
        End Function

        ''' <summary>
        ''' Users with UserId 0 or below are never cached. An existing entry is overwritten only
        ''' when the language differs. Any exception, such as a concurrent Add of the same key, is
        ''' swallowed.
        ''' </summary>
        Public Shared Sub AddUpdateUsersLanguagesDictCache(Provider As Model.Provider, userLanguage As Enums.Languages)
            If Provider.UserId > 0 Then
                Try
                    If Instance(Provider).UsersLanguagesDictCache.ContainsKey(Provider.UserId) Then
                        If Instance(Provider).UsersLanguagesDictCache(Provider.UserId) <> userLanguage Then
                            Instance(Provider).UsersLanguagesDictCache(Provider.UserId) = userLanguage
                        End If
                    Else
                        Instance(Provider).UsersLanguagesDictCache.Add(Provider.UserId, userLanguage)
                    End If
                Catch ex As Exception
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Does not create the instance, so calling it before any lookup has no effect.
        ''' </summary>
        Public Shared Sub Clear()
            If _Instance IsNot Nothing Then
                _Instance.ClearCache()
            End If
        End Sub

        ''' <summary>
        ''' Returns False for a Nothing provider or a UserId of 0 or below. On a miss it loads the
        ''' user, swallowing load errors. Only a language defined in Enums.Languages is cached and
        ''' returned.
        ''' </summary>
        Private Shared Function GetLanguageFromCacheDict(Provider As Model.Provider, ByRef language As Enums.Languages) As Boolean
            If Provider IsNot Nothing AndAlso Provider.UserId > 0 Then
                If Instance(Provider).UsersLanguagesDictCache.TryGetValue(Provider.UserId, language) Then
                    Return True
                Else
                    Dim user As Model.Users.User = Nothing

                    If Provider IsNot Nothing Then
                        Try
                            user = Model.Users.User.LoadByIdAndFixLanguage(Provider, False)
                        Catch ex As Exception
                        End Try
                    End If

                    If user IsNot Nothing AndAlso [Enum].IsDefined(GetType(Enums.Languages), user.Language) Then
                        language = CType(user.Language, Enums.Languages)
                        AddUpdateUsersLanguagesDictCache(Provider, language)
                        Return True
                    Else
                        Return False
                    End If
                End If
            End If

            Return False
        End Function


        ''' <summary>
        ''' Builds a diagnostic listing with the entry count and one key/value line per entry, with
        ''' values printed as integers.
        ''' </summary>
        Public Shared Function GetContentOfDictionary(Provider As Model.Provider) As String
            Dim text As New StringBuilder()

            Try
                If Instance(Provider).UsersLanguagesDictCache Is Nothing Then
                    text.AppendLine("UsersLanguagesDictCache - is null")
                Else
                    text.AppendLine(String.Format("UsersLanguagesDictCache.Count: {0}", Instance(Provider).UsersLanguagesDictCache.Count))
                    For Each _pair As KeyValuePair(Of Integer, Enums.Languages) In Instance(Provider).UsersLanguagesDictCache
                        text.AppendLine(String.Format("key: {0}, val: {1}", _pair.Key.ToString(), CType(_pair.Value, Integer).ToString()))
                    Next
                End If
            Catch ex As Exception
                ' Any exception text is appended after whatever lines were already written.
                text.Append(ex.ToString())
            End Try

            Return text.ToString()
        End Function
    End Class
End Namespace
