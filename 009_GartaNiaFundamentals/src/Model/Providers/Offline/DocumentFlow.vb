Namespace Model.Providers.Offline
    Public Class DocumentFlow
        Inherits Providers.DocumentFlow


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

        Public Overrides Sub Delete(documentFlowId As Integer)
            If SharedOnlineProvider Is Nothing Then
                Throw New NotImplementedException("Offline provider shouldn't call Delete method for this object type")
            End If

            SharedOnlineProvider.DocumentFlow.Delete(documentFlowId)
        End Sub

        Public Overrides Function IsRunningOnDocumentOrAttachment(documentId As Integer) As Boolean
            If SharedOnlineProvider Is Nothing Then
                Throw New NotImplementedException("Offline provider shouldn't call IsRunningOnDocumentOrAttachment method for this object type")
            End If

            Return SharedOnlineProvider.DocumentFlow.IsRunningOnDocumentOrAttachment(documentId)
        End Function

        Public Overrides Function Save(documentFlow As Model.DocumentFlow) As Integer
            If SharedOnlineProvider Is Nothing Then
                Throw New NotImplementedException("Offline provider shouldn't call Save method for this object type")
            End If

            Return SharedOnlineProvider.DocumentFlow.Save(documentFlow)
        End Function

        Public Overrides Sub MarkDocumentVersionsAsApproved(documentFlowId As Integer)
            ' Same outcome as the guard-first methods, with the check turned round: forward and
            ' return when online, otherwise fall through to the throw.
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.DocumentFlow.MarkDocumentVersionsAsApproved(documentFlowId)
                Return
            End If

            Throw New NotImplementedException("Offline provider shouldn't call MarkDocumentVersionsAsApproved method for this object type")
        End Sub

        Public Overrides Function Cancel(documentFlowId As Integer) As Boolean
            If SharedOnlineProvider Is Nothing Then
                Throw New NotImplementedException("Offline provider shouldn't call Cancel method for this object type")
            End If

            Return SharedOnlineProvider.DocumentFlow.Cancel(documentFlowId)
        End Function

        Public Overrides Function LoadById(documentFlowTypeId As Integer) As Model.DocumentFlow
            ' Always throws, even when an online provider is available.
            Throw New NotImplementedException("Offline provider shouldn't call LoadById method for this object type")
        End Function

        Public Overrides Function LoadByNotificationId(notificationId As Integer) As Model.DocumentFlow
            ' The null-conditional operator makes this return Nothing, not throw, when there is no
            ' online provider, so callers must handle Nothing.
            Return SharedOnlineProvider?.DocumentFlow.LoadByNotificationId(notificationId)
        End Function

        Public Overrides Function LoadAll(filterType As Model.DocumentFlow.FilterType, userId As Integer) As GartaNiaObjectList(Of Model.DocumentFlow)
            ' filterType and userId are passed through unchanged; no filtering happens at this
            ' layer.
            Return SharedOnlineProvider?.DocumentFlow.LoadAll(filterType, userId)
        End Function

        Public Overrides Function LoadUnsendedNotificationList() As GartaNiaObjectList(Of Model.DocumentFlow)
            ' Always throws, whether or not an online provider is set.
            Throw New NotImplementedException("Offline provider shouldn't call CheckCode method for this object type")
        End Function

    End Class
End Namespace
