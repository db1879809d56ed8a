' Declares the abstract provider for activities. Its one data operation, loading activities for an
' id with per-category filters, is left to subclasses, and XML parsing is shared and delegates to
' the model type.
Imports System.Xml

Namespace Model.Providers.Activity
Public MustInherit Class Activity
    Inherits ProviderBase(Of Model.Activity)

    ''' <summary>
    ''' Every select flag defaults to True and maxRecordsToGet defaults to 50. A call that passes
    ''' only the id therefore asks for every category and hands 50 to the implementation as the
    ''' record limit.
    ''' </summary>
    Public MustOverride Function LoadActivitiesByFiletId(documentId As Integer, Optional selectDocuments As Boolean = True, Optional selectNotes As Boolean = True, Optional selectConversations As Boolean = True, Optional selectDocumentShortcut As Boolean = True, Optional selectDocumentIngoings As Boolean = True, Optional selectDocumentOutgoings As Boolean = True, Optional selectDocumentInternals As Boolean = True, Optional selectDocumentWorkingDocument As Boolean = True, Optional selectDocumentNone As Boolean = True, Optional maxRecordsToGet As Integer = 50) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Activity)

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub
    ''' <summary>
    ''' Parsing is delegated to the model's shared FromXml with this provider's Provider, the same
    ''' pattern every provider in this area follows.
    ''' </summary>
    Public Overrides Overloads Function FromXml(currentElement As XmlElement) As GartaNia.Fundamentals.Model.Activity
        Return Model.Activity.FromXml(Provider, currentElement)
    End Function
End Class

End Namespace
