Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Offline
    Public Class DocumentFlowAction
        Inherits Providers.DocumentFlowAction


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

        Public Overrides Function Save(DocumentFlowAction As Model.DocumentFlowAction) As Integer
            ' A missing online provider is an error here, not a silent no-op, so an offline Save
            ' never returns an id.
            If SharedOnlineProvider Is Nothing Then
                Throw New NotImplementedException("Offline provider shouldn't call Save method for this object type")
            End If

            Return SharedOnlineProvider.DocumentFlowAction.Save(DocumentFlowAction)
        End Function

        Public Overrides Function LoadByDocumentFlowIdUserId(documentFlowId As Integer, userId As Integer) As Model.DocumentFlowAction
            ' Returns Nothing both when no online provider is set and when the online lookup finds
            ' nothing; the result alone does not tell the two apart.
            Return SharedOnlineProvider?.DocumentFlowAction.LoadByDocumentFlowIdUserId(documentFlowId, userId)
        End Function

        Public Overrides Function LoadActiveByDocumentFlowId(documentFlowId As Integer, biggerThanDocumentFlowActionId As Integer) As Model.DocumentFlowAction
            Return SharedOnlineProvider?.DocumentFlowAction.LoadActiveByDocumentFlowId(documentFlowId, biggerThanDocumentFlowActionId)
        End Function

        Public Overrides Function LoadActivesListByDocumentId(documentId As Integer, filterByCurrentUserId As Boolean) As GartaNiaObjectList(Of Model.DocumentFlowAction)
            ' filterByCurrentUserId is handed on unchanged; no filtering happens at this layer.
            Return SharedOnlineProvider?.DocumentFlowAction.LoadActivesListByDocumentId(documentId, filterByCurrentUserId)
        End Function

        Public Overrides Function LoadActivesListByDocumentVersionId(documentVersionId As Integer) As GartaNiaObjectList(Of Model.DocumentFlowAction)
            Return SharedOnlineProvider?.DocumentFlowAction.LoadActivesListByDocumentVersionId(documentVersionId)
        End Function

        Public Overrides Function LoadByDocumentFlowId(documentFlowId As Integer, recordsForMainDocumentOnly As Boolean) As GartaNiaObjectList(Of Model.DocumentFlowAction)
            Return SharedOnlineProvider?.DocumentFlowAction.LoadByDocumentFlowId(documentFlowId, recordsForMainDocumentOnly)
        End Function

        Public Overrides Function SaveResponse(documentFlowId As Integer, responseText As String, responseIcon As Byte(), responseInterpretation As Enums.DocumentFlowResponseType, comment As String, signMethod As DocumentFlowSignMethod) As Boolean
            ' Offline, the response is reported as not saved by returning False, so callers that
            ' check the Boolean see a failure instead of catching an exception.
            If SharedOnlineProvider Is Nothing Then
                Return False
            End If

            Return SharedOnlineProvider.DocumentFlowAction.SaveResponse(documentFlowId, responseText, responseIcon, responseInterpretation, comment, signMethod)
        End Function

        Public Overrides Function IsActiveExist(documentFlowId As Integer) As Boolean
            ' With no online provider, False comes back without any lookup, so no active action is
            ' reported.
            If SharedOnlineProvider Is Nothing Then
                Return False
            End If

            Return SharedOnlineProvider.DocumentFlowAction.IsActiveExist(documentFlowId)
        End Function

        Public Overrides Sub SetTaskIdForActions(documentFlowId As Integer, userId As Integer, taskId As Integer)
            ' Forward and return when online; falling through means no online provider, which
            ' throws.
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.DocumentFlowAction.SetTaskIdForActions(documentFlowId, userId, taskId)
                Return
            End If

            Throw New NotImplementedException("Offline provider shouldn't call SetTaskIdForActions method for this object type")
        End Sub

        Public Overrides Sub Withdraw(documentFlowActionId As Integer)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.DocumentFlowAction.Withdraw(documentFlowActionId)
                Return
            End If

            Throw New NotImplementedException("Offline provider shouldn't call Withdraw method for this object type")
        End Sub

        Public Overrides Sub ResendEmailNotification(documentFlowActionId As Integer)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.DocumentFlowAction.ResendEmailNotification(documentFlowActionId)
                Return
            End If

            Throw New NotImplementedException("Offline provider shouldn't call ResendEmailNotification method for this object type")
        End Sub

        Public Overrides Sub SaveBumpedDocumentVersionId(documentFlowId As Integer, documentId As Integer, bumpedDocumentVersionId As Integer)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.DocumentFlowAction.SaveBumpedDocumentVersionId(documentFlowId, documentId, bumpedDocumentVersionId)
                Return
            End If

            Throw New NotImplementedException("Offline provider shouldn't call SaveBumpedDocumentVersionId method for this object type")
        End Sub

        Public Overrides Function LoadByListDocumentFlowIds(documentFlowIds As String) As GartaNiaObjectList(Of Model.DocumentFlowAction)
            ' documentFlowIds arrives as a single string and is handed on as is, in whatever form
            ' the online provider accepts.
            Return SharedOnlineProvider?.DocumentFlowAction.LoadByListDocumentFlowIds(documentFlowIds)
        End Function

        Public Overrides Function GetDocumentVersionPathList(documentFlowId As Integer) As GartaNiaDictionary(Of Integer, String)
            ' Throws in every case; no online forwarding is attempted.
            Throw New NotImplementedException("not implemented")
        End Function

        Public Overrides Sub SaveMD5(documentVersionId As Integer, md5Hash As String)
            ' Throws in every case, so no hash is stored through the offline provider.
            Throw New NotImplementedException("not implemented")
        End Sub

    End Class
End Namespace
