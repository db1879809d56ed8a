' Holds one shared list of document flow response types that callers fill through the property.
' Nothing here loads it, so it stays Nothing until it is set and again after it is cleared.
Imports GartaNia.Fundamentals.Model


Public Class DocumentFlowResponseTypeCache

  Private Shared _CacheDocumentFlowResponseTypeList As GartaNiaObjectList(Of DocumentFlowResponseType)

  Public Shared Property CacheDocumentFlowResponseTypeList As GartaNiaObjectList(Of DocumentFlowResponseType)
    Get
      Return _CacheDocumentFlowResponseTypeList

    End Get
    Set(value As GartaNiaObjectList(Of DocumentFlowResponseType))
      _CacheDocumentFlowResponseTypeList = value
    End Set
  End Property


  Public Shared Sub ClearCacheDocumentFlowResponseTypeList()
    _CacheDocumentFlowResponseTypeList = Nothing
  End Sub

End Class
