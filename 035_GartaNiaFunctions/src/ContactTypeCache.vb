' Caches contact types by id, loading each missing one once through ContactType.LoadById while
' holding a lock on the shared dictionary.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.AddressBook

Public Class ContactTypeCache
    Private Shared _ContactTypeCache As GartaNiaDictionary(Of Integer, ContactType)
    Private Shared ReadOnly _CacheLock As New Object()

    Public Shared Function ContactTypeCache_LoadById(provider As Provider, ContactTypeId As Integer) As ContactType
        SyncLock _CacheLock
            If ContactTypeCache.ContainsKey(ContactTypeId) Then
                Return ContactTypeCache(ContactTypeId)
            Else
                Dim returnValue = ContactType.LoadById(provider, ContactTypeId)

                If returnValue IsNot Nothing Then
                    ' Keyed by the loaded type's ContactTypeId; a Nothing result is returned but
                    ' not stored, so that id is reloaded next time.
                    ContactTypeCache.Add(returnValue.ContactTypeId, returnValue)
                End If

                Return returnValue
            End If
        End SyncLock
    End Function

    Public Shared Property ContactTypeCache() As GartaNiaDictionary(Of Integer, ContactType)
        Get
            If _ContactTypeCache Is Nothing Then
                _ContactTypeCache = New GartaNiaDictionary(Of Integer, ContactType)
            End If

            Return _ContactTypeCache
        End Get
        Set(ByVal value As GartaNiaDictionary(Of Integer, ContactType))
            _ContactTypeCache = value
        End Set
    End Property

    ''' <summary>
    ''' Empties the existing dictionary instead of discarding it; going through the property creates
    ''' it first if it was never used.
    ''' </summary>
    Public Shared Sub Clear()
        SyncLock _CacheLock
            ContactTypeCache.Clear()
        End SyncLock
    End Sub
End Class
