' Abstract provider for archive documents that defines one query, which loads the documents for a
' period into a dictionary keyed by Integer.
Imports GartaNia.Fundamentals.Model.Archiving

Namespace Model.Providers.Archiving

    ''' <summary>
    ''' Typed over Document, the same type that LoadByPeriod stores as dictionary values.
    ''' </summary>
    Public MustInherit Class StateArchiveDocument
        Inherits ProviderBase(Of Document)

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' state is a plain Integer, not an enum.
        ''' </summary>
        Public MustOverride Function LoadByPeriod(periodId As Integer, state As Integer, startID As Integer, getContextDocumentation As Boolean) As GartaNiaDictionary(Of Integer, Model.Archiving.Document)

    End Class

End Namespace
