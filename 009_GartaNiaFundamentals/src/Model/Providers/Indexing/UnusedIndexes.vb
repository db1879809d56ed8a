' Abstract provider for analysing unused indexes. Subclasses run the analyzer and return its
' findings, flag indexes as sent from a JSON string, and save which indexes an installation uses.
' XML parsing goes through the model type.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Indexing
Imports GartaNia.Fundamentals.Model.Providers
Imports System.Xml

Namespace Model.Providers.Indexing
    Public MustInherit Class UnusedIndexes
        Inherits ProviderBase(Of Fundamentals.Model.Indexing.UnusedIndexes)

#Region "Constructor and methodes"

        Public Overrides Function FromXml(currentElement As XmlElement) As Fundamentals.Model.Indexing.UnusedIndexes
            Return Fundamentals.Model.Indexing.UnusedIndexes.FromXml(Provider, currentElement)
        End Function

#End Region

#Region "Public methodes"

        ''' <summary>
        ''' selectOnly defaults to False, so a plain call runs the analyzer without the select-only
        ''' option.
        ''' </summary>
        Public MustOverride Function RunAnalyzer(Optional selectOnly As Boolean = False) As GartaNiaObjectList(Of Fundamentals.Model.Indexing.UnusedIndexes)
        ''' <summary>
        ''' sent defaults to True, so passing False sets the flag the other way for the indexes
        ''' listed in indexesJSON.
        ''' </summary>
        Public MustOverride Sub SetUnusedSent(indexesJSON As String, Optional sent As Boolean = True)

        Public MustOverride Sub SaveUsedIndexes(indexName As String, installationId As Integer)

#End Region

#Region "Constructor and methods"

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

    End Class
End Namespace
