' Builds modification-log entries on the fly from the cache providers instead of reading a stored
' log. Each entry pairs a provider's NodeType with its GetLastModifiedDate. LoadAll covers every
' provider that has offline data, and LoadByNodeType looks up one provider.
Namespace Model.Providers.Offline.Log
    Public Class ModificationLog
        Inherits GartaNia.Fundamentals.Model.Providers.Log.ModificationLog

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Private ReadOnly Property OfflineProvider As Provider
            Get
                Return DirectCast(Me.Provider, Provider)
            End Get
        End Property

        Public Overrides Function LoadAll() As GartaNiaDictionary(Of Enums.NodeType, Model.Log.ModificationLog)
            'Loads every offline provider with a node type.
            Dim result = New GartaNiaDictionary(Of Enums.NodeType, Model.Log.ModificationLog)
            Dim modificationLog As Model.Log.ModificationLog
            For Each provider As Providers.ProviderBaseClass In Model.Provider.GetCacheProvidersWhereOfflineExists
                ' Only the first provider for each NodeType is used; later providers of the same
                ' type are skipped, so their dates never appear.
                If Not result.ContainsKey(provider.NodeType) Then
                    modificationLog = New Model.Log.ModificationLog(Me.OfflineProvider)
                    modificationLog.NodeType = provider.NodeType
                    modificationLog.LastModified = provider.GetLastModifiedDate
                    result.Add(modificationLog.NodeType, modificationLog)
                End If
            Next
            Return result
        End Function

        Public Overrides Function LoadByNodeType(nodeType As Enums.NodeType) As Model.Log.ModificationLog
            Dim provider = Model.Provider.GetCacheProviderByNodeType(nodeType)
            Dim result As Model.Log.ModificationLog
            If provider IsNot Nothing Then
                result = New Model.Log.ModificationLog(Me.OfflineProvider)
                result.NodeType = provider.NodeType
                result.LastModified = provider.GetLastModifiedDate
            End If
            ' If GetCacheProviderByNodeType returns Nothing, result is never assigned and Nothing
            ' is returned.
            Return result
        End Function

    End Class
End Namespace
