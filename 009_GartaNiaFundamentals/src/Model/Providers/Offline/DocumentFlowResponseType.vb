' Serves document flow response types offline from a cached XML file and forwards writes to the
' shared online provider. LoadAll picks the source: the cache file when it exists, otherwise the
' online provider. LoadByDocumentFlowTypeId filters that list in memory. Delete, Save and SaveAll
' throw NotImplementedException without an online provider, and DeleteByDocumentFlowTypeId always
' throws.
Namespace Model.Providers.Offline
    Public Class DocumentFlowResponseType
        Inherits Providers.DocumentFlowResponseType


        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Private Shadows ReadOnly Property OfflineProvider As Provider
            Get
                Return DirectCast(Provider, Provider)
            End Get
        End Property

        Public Overrides ReadOnly Property OfflineStoragePath As String
            Get
                ' This is the same file that DocumentFlowType lists in
                ' OfflineRelatedStoragePathListToDelete, which ties the two caches together.
                Return IO.Path.Combine(OfflineProvider.CacheStorage.FullName, "documentFlowResponseType.xml")
            End Get
        End Property


        Public Overrides Sub Delete(responseId As Integer)
            If SharedOnlineProvider Is Nothing Then
                Throw New NotImplementedException("Offline provider shouldn't call Delete method for this object type")
            End If
            SharedOnlineProvider.DocumentFlowResponseType.Delete(responseId)
        End Sub

        Public Overrides Function Save(documentFlowResponseType As Model.DocumentFlowResponseType) As Integer
            If SharedOnlineProvider Is Nothing Then
                Throw New NotImplementedException("Offline provider shouldn't call Save method for this object type")
            End If

            ' Passes the object on unchanged and returns whatever Integer the online provider
            ' gives back.
            Return SharedOnlineProvider.DocumentFlowResponseType.Save(documentFlowResponseType)
        End Function

        Public Overrides Function SaveAll(documentFlowResponseTypeList As GartaNiaObjectList(Of Model.DocumentFlowResponseType)) As Boolean
            If SharedOnlineProvider Is Nothing Then
                Throw New NotImplementedException("Offline provider shouldn't call Save method for this object type")
            End If

            Return SharedOnlineProvider.DocumentFlowResponseType.SaveAll(documentFlowResponseTypeList)
        End Function

        Public Overrides Function LoadByDocumentFlowTypeId(documentFlowTypeId As Integer) As GartaNiaObjectList(Of Model.DocumentFlowResponseType)
            Dim list As GartaNiaObjectList(Of Model.DocumentFlowResponseType) = LoadAll()

            If list IsNot Nothing Then
                ' No match gives Nothing rather than an empty list. For cached items with type ids
                ' 1, 1 and 2, id 1 yields a new two-item list and id 3 yields Nothing.
                If list.Where(Function(t) t.DocumentFlowTypeId = documentFlowTypeId).Count > 0 Then
                    Dim returnList As GartaNiaObjectList(Of Model.DocumentFlowResponseType) = New GartaNiaObjectList(Of Model.DocumentFlowResponseType)
                    returnList.AddRange(list.Where(Function(t) t.DocumentFlowTypeId = documentFlowTypeId))
                    Return returnList
                End If
            End If

            Return Nothing
        End Function

        Public Overrides Sub DeleteByDocumentFlowTypeId(documentFlowTypeId As Integer)
            ' Throws whether or not an online provider is set.
            Throw New NotImplementedException("Offline provider shouldn't call DeleteByDocumentFlowTypeId method for this object type")
        End Sub

        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.DocumentFlowResponseType)
            ' An existing but empty cache file returns Nothing without falling back to the online
            ' provider.
            If IsOfflineExists() Then
                Dim xml As String = LoadXmlString()

                If Not String.IsNullOrEmpty(xml) Then
                    Return GartaNiaObjectList(Of Model.DocumentFlowResponseType).FromXmlString(OfflineProvider.DocumentFlowResponseType, xml)
                End If
            ElseIf SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.DocumentFlowResponseType.LoadAll
            End If

            Return Nothing
        End Function

    End Class
End Namespace
