' Caches contacts by id in a shared dictionary, loading each missing one once through
' Contact.LoadById under a lock. ClearCache discards the dictionary, and the property getter
' recreates it on next use.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.AddressBook

Public Class ContactCache
    Private Shared _ContactCache As GartaNiaDictionary(Of Integer, Contact)
    Private Shared ReadOnly _CacheLock As New Object()

    Public Shared Sub ClearCache()
        SyncLock _CacheLock
            _ContactCache = Nothing
        End SyncLock
    End Sub

    Public Shared Property ContactCache() As GartaNiaDictionary(Of Integer, Contact)
        Get
            If _ContactCache Is Nothing Then
                _ContactCache = New GartaNiaDictionary(Of Integer, Contact)
            End If

            Return _ContactCache
        End Get
        Set(value As GartaNiaDictionary(Of Integer, Contact))
            _ContactCache = value
        End Set
    End Property

    Public Shared Function ContactCache_LoadById(provider As Provider, contactId As Integer) As Contact
        SyncLock _CacheLock
            If ContactCache.ContainsKey(contactId) Then
                Return ContactCache(contactId)
            Else
                Dim returnValue = Contact.LoadById(provider, contactId, False, False)

                If returnValue IsNot Nothing Then
                    ' Stored under the loaded contact's own ContactId. Contacts that fail to load
                    ' are not cached, so each lookup of such an id goes back to the loader.
                    ContactCache.Add(returnValue.ContactId, returnValue)
                End If

                Return returnValue
            End If
        End SyncLock
    End Function
End Class
