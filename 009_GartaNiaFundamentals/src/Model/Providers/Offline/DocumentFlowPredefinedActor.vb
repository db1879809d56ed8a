Namespace Model.Providers.Offline
    Public Class DocumentFlowPredefinedActor
        Inherits Providers.DocumentFlowPredefinedActor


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

        Public Overrides Sub Delete(predefinedActorId As Integer)
            If SharedOnlineProvider Is Nothing Then
                Throw New NotImplementedException("Offline provider shouldn't call Delete method for this object type")
            End If

            SharedOnlineProvider.DocumentFlowPredefinedActor.Delete(predefinedActorId)
        End Sub

        Public Overrides Function Save(documentFlowPredefinedActor As Model.DocumentFlowPredefinedActor) As Integer
            If SharedOnlineProvider Is Nothing Then
                Throw New NotImplementedException("Offline provider shouldn't call Save method for this object type")
            End If

            Return SharedOnlineProvider.DocumentFlowPredefinedActor.Save(documentFlowPredefinedActor)
        End Function

        Public Overrides Function LoadByDocumentFlowTypeId(documentFlowTypeId As Integer) As GartaNiaObjectList(Of Model.DocumentFlowPredefinedActor)
            ' Throws even when an online provider is set, unlike Save and Delete.
            Throw New NotImplementedException("Offline provider shouldn't call LoadByDocumentFlowTypeId method for this object type")
        End Function
    End Class
End Namespace
