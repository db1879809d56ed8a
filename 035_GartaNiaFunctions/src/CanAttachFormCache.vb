' Memoises, per pair of form ids, whether one form can be attached to another. The actual check is
' delegated to Form.CanAttachForm, and a lock guards the shared dictionary.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model

Public Class CanAttachFormCache
    Private Shared _CanAttachFormCache As Dictionary(Of String, Boolean)
    Private Shared ReadOnly _CacheLock As New Object()

    Private Shared ReadOnly Property CanAttachFormCache() As Dictionary(Of String, Boolean)
        Get
            If _CanAttachFormCache Is Nothing Then
                _CanAttachFormCache = New Dictionary(Of String, Boolean)
            End If

            Return _CanAttachFormCache
        End Get
    End Property

    Public Shared Sub ClearCache()
        SyncLock _CacheLock
            _CanAttachFormCache = Nothing
        End SyncLock
    End Sub

    Public Shared Function CanAttachForm(provider As Provider, formId As Integer, attachedFormId As Integer) As Boolean
        ' A missing provider yields False without touching the cache.
        If provider Is Nothing Then
            Return False
        Else
            ' The key joins both ids in order, e.g. form 12 and attached form 34 give "12;34", so
            ' the reverse pair is cached separately.
            Dim key As String = formId.ToString() & ";" & attachedFormId.ToString()

            ' The lock is held during the underlying check, so concurrent callers wait; both True
            ' and False results are kept.
            SyncLock _CacheLock
                If CanAttachFormCache.ContainsKey(key) Then
                    Return CanAttachFormCache(key)
                Else
                    Dim returnValue As Boolean = Fundamentals.Model.MetaForms.Form.CanAttachForm(provider, formId, attachedFormId)

                    CanAttachFormCache.Add(key, returnValue)

                    Return returnValue
                End If
            End SyncLock
        End If
    End Function
End Class
