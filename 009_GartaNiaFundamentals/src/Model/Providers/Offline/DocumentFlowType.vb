' Serves document flow types offline from a cached XML file and forwards every check and write to
' the shared online provider. LoadAll chooses the source: the cache file when it exists, otherwise
' the online provider. LoadByDocumentFlowTypeId picks one entry from that list. Save, Copy and
' Delete call ClearCashe along with the online call, and the type also names the response-type
' cache file as related storage. Without an online provider, every method except the two loaders
' throws NotImplementedException.
Namespace Model.Providers.Offline
    Public Class DocumentFlowType
        Inherits Providers.DocumentFlowType


        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Casts the base Provider to the offline Provider type; DirectCast throws
        ''' InvalidCastException for any other type.
        ''' </summary>
        Private Shadows ReadOnly Property OfflineProvider As Provider
            Get
                Return DirectCast(Provider, Provider)
            End Get
        End Property

        Public Overrides ReadOnly Property OfflineStoragePath As String
            Get
                Return IO.Path.Combine(OfflineProvider.CacheStorage.FullName, "documentFlowType.xml")
            End Get
        End Property

        ''' <summary>
        ''' Returns one path, the same file DocumentFlowResponseType builds in its
        ''' OfflineStoragePath, whose entries carry a DocumentFlowTypeId.
        ''' </summary>
        Public Overrides ReadOnly Property OfflineRelatedStoragePathListToDelete As String()
            Get
                Return {
                            IO.Path.Combine(OfflineProvider.CacheStorage.FullName, "documentFlowResponseType.xml")
                    }
            End Get
        End Property

        Public Overrides Function CheckName(id As Integer, name As String) As Boolean
            If SharedOnlineProvider Is Nothing Then
                Throw New NotImplementedException("Offline provider shouldn't call CheckName method for this object type")
            End If

            Return SharedOnlineProvider.DocumentFlowType.CheckName(id, name)
        End Function

        Public Overrides Sub Delete(documentFlowTypeId As Integer)
            If SharedOnlineProvider Is Nothing Then
                Throw New NotImplementedException("Offline provider shouldn't call Delete method for this object type")
            End If
            SharedOnlineProvider.DocumentFlowType.Delete(documentFlowTypeId)
            ' Cleared after the online delete returns, so a failing delete leaves the cache
            ' untouched.
            ClearCashe()
        End Sub

        Public Overrides Function InUse(documentFlowTypeId As Integer) As Boolean
            If SharedOnlineProvider Is Nothing Then
                Throw New NotImplementedException("Offline provider shouldn't call InUse method for this object type")
            End If

            Return SharedOnlineProvider.DocumentFlowType.InUse(documentFlowTypeId)
        End Function

        Public Overrides Function CanBeDeleted(documentFlowTypeId As Integer) As Boolean
            If SharedOnlineProvider Is Nothing Then
                Throw New NotImplementedException("Offline provider shouldn't call CanBeDeleted method for this object type")
            End If

            Return SharedOnlineProvider.DocumentFlowType.CanBeDeleted(documentFlowTypeId)
        End Function

        Public Overrides Function Save(documentFlowType As Model.DocumentFlowType) As Integer
            If SharedOnlineProvider Is Nothing Then
                Throw New NotImplementedException("Offline provider shouldn't call Save method for this object type")
            End If

            ' Cleared before the online save, so the cache is gone even if the save throws.
            ClearCashe()

            Return SharedOnlineProvider.DocumentFlowType.Save(documentFlowType)
        End Function

        Public Overrides Function LoadAll(loadOnlyAllowed As Boolean) As GartaNiaObjectList(Of Model.DocumentFlowType)
            ' loadOnlyAllowed reaches only the online call. A cached file is returned in full
            ' whatever the flag says, and an existing but empty file gives Nothing.
            If IsOfflineExists() Then
                Dim xml As String = LoadXmlString()

                If Not String.IsNullOrEmpty(xml) Then
                    Return GartaNiaObjectList(Of Model.DocumentFlowType).FromXmlString(OfflineProvider.DocumentFlowType, xml)
                End If
            ElseIf SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.DocumentFlowType.LoadAll(loadOnlyAllowed)
            End If

            Return Nothing
        End Function

        Public Overrides Function Copy(originalDocumentFlowTypeId As Integer, newName As String) As Model.DocumentFlowType
            If SharedOnlineProvider Is Nothing Then
                Throw New NotImplementedException("Offline provider shouldn't call Copy method for this object type")
            End If

            ' As with Save, clearing precedes the online call and happens even if the copy throws.
            ClearCashe()

            Return SharedOnlineProvider.DocumentFlowType.Copy(originalDocumentFlowTypeId, newName)
        End Function

        Public Overrides Function LoadByDocumentFlowTypeId(documentFlowTypeId As Integer) As Model.DocumentFlowType
            ' Passes True, so only allowed types are searched when the list comes from the online
            ' provider; from the cache, every cached type is searched.
            Dim list As GartaNiaObjectList(Of Model.DocumentFlowType) = LoadAll(True)

            If list IsNot Nothing Then
                ' Count and then First scan the list twice. A missing id returns Nothing, and
                ' duplicate ids return the first in list order.
                If list.Where(Function(t) t.DocumentFlowTypeId = documentFlowTypeId).Count > 0 Then
                    Return list.Where(Function(t) t.DocumentFlowTypeId = documentFlowTypeId).First
                End If
            End If

            Return Nothing
        End Function

    End Class
End Namespace
