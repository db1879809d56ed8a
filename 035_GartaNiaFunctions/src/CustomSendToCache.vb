' Caches the current user's custom send-to entries, grouped by item type and loaded once through
' the provider given to Initialize. Initialize must run before the first lookup, because the load
' uses that provider.
Imports GartaNia.Fundamentals.Model
Imports CommonEnums

Public Class CustomSendToCache
    Private Shared _SharedProvider As Provider

    Private Shared Property SharedProvider As Provider
        Get
            Return _SharedProvider
        End Get
        Set(value As Provider)
            _SharedProvider = value
        End Set
    End Property


    Private Shared _AllCustomSendTo As GartaNiaDictionary(Of CustomSendTo.ItemType, GartaNiaObjectList(Of CustomSendTo))
    Private Shared ReadOnly Property AllCustomSendTo As GartaNiaDictionary(Of CustomSendTo.ItemType, GartaNiaObjectList(Of CustomSendTo))
        Get
            If _AllCustomSendTo Is Nothing Then
                ' Loads all types at once. A Nothing result becomes an empty dictionary, so
                ' lookups never see Nothing.
                _AllCustomSendTo = CustomSendTo.LoadAllByCurrentUserId(SharedProvider)
                If _AllCustomSendTo Is Nothing Then
                    _AllCustomSendTo = New GartaNiaDictionary(Of CustomSendTo.ItemType, GartaNiaObjectList(Of CustomSendTo))
                End If
            End If

            Return _AllCustomSendTo
        End Get
    End Property

    Public Shared Sub Initialize(provider As Provider)
        SharedProvider = provider
    End Sub

    Public Shared Sub ClearCache()
        _AllCustomSendTo = Nothing
    End Sub

    ''' <summary>
    ''' Removes one type without reloading. That type then reads as an empty list until ClearCache()
    ''' forces a full reload.
    ''' </summary>
    Public Shared Sub ClearCache(type As CustomSendTo.ItemType)
        If _AllCustomSendTo IsNot Nothing AndAlso _AllCustomSendTo.ContainsKey(type) Then
            _AllCustomSendTo.Remove(type)
        End If
    End Sub

    Public Shared Function GetCustomSendToListByType(type As CustomSendTo.ItemType) As GartaNiaObjectList(Of CustomSendTo)
        If AllCustomSendTo.ContainsKey(type) Then
            GetCustomSendToListByType = AllCustomSendTo.Item(type)
        End If

        ' A missing type or a stored Nothing yields a new empty list that is not cached, so items
        ' added to it are not kept.
        If GetCustomSendToListByType Is Nothing Then
            GetCustomSendToListByType = New GartaNiaObjectList(Of CustomSendTo)
        End If
    End Function

End Class
