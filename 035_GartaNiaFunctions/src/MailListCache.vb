' Holds one shared list of document types set by callers. Nothing here fills it, so it stays
' Nothing until assigned and again after it is cleared.
Imports GartaNia.Fundamentals.Model


Public Class MailListCache

  Private Shared _CasheDocumentTypeListWithMailList As GartaNiaObjectList(Of DocumentType)

  Public Shared Property CasheDocumentTypeListWithMailList As GartaNiaObjectList(Of DocumentType)
    Get
      Return _CasheDocumentTypeListWithMailList

    End Get
    Set(value As GartaNiaObjectList(Of DocumentType))
      _CasheDocumentTypeListWithMailList = value
    End Set
  End Property


  Public Shared Sub ClearCasheDocumentTypeListWithMailList()
    _CasheDocumentTypeListWithMailList = Nothing
  End Sub

End Class
