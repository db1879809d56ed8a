' Holds one shared list of document flow types set by callers. It is Nothing until assigned and
' after ClearCacheDocumentFlowTypeList.
Imports GartaNia.Fundamentals.Model


Public Class DocumentFlowTypeCache

  Private Shared _CacheDocumentFlowTypeList As GartaNiaObjectList(Of DocumentFlowType)

  Public Shared Property CacheDocumentFlowTypeList As GartaNiaObjectList(Of DocumentFlowType)
    Get
      Return _CacheDocumentFlowTypeList

    End Get
    Set(value As GartaNiaObjectList(Of DocumentFlowType))
      _CacheDocumentFlowTypeList = value
    End Set
  End Property


  Public Shared Sub ClearCacheDocumentFlowTypeList()
    _CacheDocumentFlowTypeList = Nothing
  End Sub

End Class
