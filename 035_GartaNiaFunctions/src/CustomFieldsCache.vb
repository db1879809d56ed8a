' Caches each form's custom field dictionary by form id, loading it through the provider on first
' request and handing it to MetaFormCache. CustomFields loads and stores under the lock, then
' fills the matching MetaFormCache entry after releasing it. CustomFieldsWithoutLoad only reads or
' seeds the cache, and ClearCache drops everything so the next request reloads.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.MetaForms
Imports CommonEnums

Public Class CustomFieldsCache

    Private Shared _CustomFieldsCache As Dictionary(Of Integer, GartaNiaDictionary(Of String, Fundamentals.Model.MetaForms.Field))
    Private Shared ReadOnly _CacheLock As New Object()

    ''' <summary>
    ''' Creates the outer dictionary on demand, so after ClearCache sets it to Nothing it comes back
    ''' empty.
    ''' </summary>
    Private Shared ReadOnly Property AllCustomFields As Dictionary(Of Integer, GartaNiaDictionary(Of String, Fundamentals.Model.MetaForms.Field))
        Get
            If _CustomFieldsCache Is Nothing Then
                _CustomFieldsCache = New Dictionary(Of Integer, GartaNiaDictionary(Of String, Fundamentals.Model.MetaForms.Field))
            End If

            Return _CustomFieldsCache
        End Get
    End Property

    Public Shared ReadOnly Property CustomFields(provider As Provider, formId As Integer) As GartaNiaDictionary(Of String, Fundamentals.Model.MetaForms.Field)
        Get
            Dim fieldsDictionary As GartaNiaDictionary(Of String, Fundamentals.Model.MetaForms.Field)

            ' MetaFormCache is used only after this lock is released, as MetaFormCache.MetaForm
            ' holds its own lock while it calls CustomFieldsWithoutLoad.
            SyncLock _CacheLock
                ' Returning here skips the MetaFormCache update below, so only the call that
                ' actually loads a form passes its fields to MetaFormCache.
                If AllCustomFields.ContainsKey(formId) Then Return AllCustomFields.Item(formId)

                fieldsDictionary = Fundamentals.Model.MetaForms.Field.LoadByFormIdToDictionary(provider, formId)
                ' Whatever the load returned is stored, even an empty dictionary, so later calls
                ' reuse it instead of loading again.
                AllCustomFields.Add(formId, fieldsDictionary)
            End SyncLock

            If MetaFormCache.MetaFormWithoutLoad(formId) IsNot Nothing Then
                If MetaFormCache.MetaFormWithoutLoad(formId).CustomFieldsDictionaryWithoutLoad Is Nothing Then
                    ' The meta form is filled only if it has no dictionary yet. An empty load is
                    ' stored as an empty field list, and any other result is assigned as the
                    ' dictionary.
                    If fieldsDictionary IsNot Nothing AndAlso fieldsDictionary.Count = 0 Then
                        MetaFormCache.MetaFormWithoutLoad(formId).CustomFields = New GartaNiaObjectList(Of Fundamentals.Model.MetaForms.Field)
                    Else
                        MetaFormCache.MetaFormWithoutLoad(formId).CustomFieldsDictionaryWithoutLoad = fieldsDictionary
                    End If
                End If
            End If

            Return fieldsDictionary
        End Get
    End Property

    Public Shared Property CustomFieldsWithoutLoad(formId As Integer) As GartaNiaDictionary(Of String, Fundamentals.Model.MetaForms.Field)
        Get
            If AllCustomFields.ContainsKey(formId) Then
                Return AllCustomFields.Item(formId)
            Else
                Return Nothing
            End If
        End Get
        Set(value As GartaNiaDictionary(Of String, Fundamentals.Model.MetaForms.Field))
            ' Only non-empty dictionaries are stored, and an existing entry is never replaced, so
            ' the first stored value for a form wins.
            If value IsNot Nothing AndAlso value.Count > 0 Then
                SyncLock _CacheLock
                    If _CustomFieldsCache Is Nothing Then
                        _CustomFieldsCache = New Dictionary(Of Integer, GartaNiaDictionary(Of String, Fundamentals.Model.MetaForms.Field))
                    End If

                    If Not _CustomFieldsCache.ContainsKey(formId) Then
                        _CustomFieldsCache.Add(formId, value)
                    End If
                End SyncLock
            End If
        End Set
    End Property

    ''' <summary>
    ''' The next read through AllCustomFields starts a new empty dictionary, so every form loads
    ''' again.
    ''' </summary>
    Public Shared Sub ClearCache()
        SyncLock _CacheLock
            _CustomFieldsCache = Nothing
        End SyncLock
    End Sub

End Class
