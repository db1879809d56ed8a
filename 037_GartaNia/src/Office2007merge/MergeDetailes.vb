Namespace Office2007merge

    ''' <summary>The kind of field a field instruction holds.</summary>
    Public Enum SimpleFieldType
        Unknown
        DocProperty
        MergeField
    End Enum

    ''' <summary>
    ''' Which part of the Word package a merge pass works on: the main document, a footer or a
    ''' header. For a footer or header pass the part itself is kept, so content that needs a part of
    ''' its own (an inserted document) is added to that part.
    ''' </summary>
    Public Class MergeDetailes
        Public Property IsMergingMainPart As Boolean
        Public Property IsMergingFooterPart As Boolean
        Public Property IsMergingHeaderPart As Boolean
        Public Property FooterPart As DocumentFormat.OpenXml.Packaging.FooterPart
        Public Property HeaderPart As DocumentFormat.OpenXml.Packaging.HeaderPart
    End Class

End Namespace
