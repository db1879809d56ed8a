' Members of OutlookDocument its callers use in the indexed form (x(False), x.Item(False)) and
' through the e-mail's document (LatestVersion), which no piece of the class holds.

Partial Public MustInherit Class OutlookDocument

    ''' <summary>The document of this item (see Document), as the callers index it.</summary>
    Default Public ReadOnly Property Item(ByVal fillCustomData As Boolean) As Fundamentals.Model.Document
        Get
            Return Document(fillCustomData)
        End Get
    End Property

    ''' <summary>The latest version of this item's document; Nothing without a document.</summary>
    Public ReadOnly Property LatestVersion As Fundamentals.Model.DocumentVersion
        Get
            Dim itemDocument As Fundamentals.Model.Document = Document(False)
            Return If(itemDocument Is Nothing, Nothing, itemDocument.LatestVersion)
        End Get
    End Property

End Class
