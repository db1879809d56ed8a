Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Indexing
Imports GartaNia.Fundamentals.Model.Providers
Imports System.Xml

Namespace Model.Providers.Indexing
    ''' <summary>
    ''' Abstract source of indexing work, with separate loads for text and images and a second phase
    ''' for each. There is no Save here.
    ''' </summary>
    Public MustInherit Class DocumentIndexing
        Inherits ProviderBase(Of Fundamentals.Model.Indexing.DocumentIndexing)

#Region "Properties"

        ''' <summary>
        ''' This public constructor only forwards the provider.
        ''' </summary>
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region "Abstract functions"

        ''' <summary>
        ''' Loads all data for sysdoc
        ''' </summary>
        Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Fundamentals.Model.Indexing.DocumentIndexing)
        ''' <summary>
        ''' Loads data for sysdoc phase 2
        ''' </summary>
        Public MustOverride Function LoadAllPhase2() As GartaNiaObjectList(Of Fundamentals.Model.Indexing.DocumentIndexing)
        ''' <summary>
        ''' Loads all data for images
        ''' </summary>
        Public MustOverride Function LoadAllImages() As GartaNiaObjectList(Of Fundamentals.Model.Indexing.DocumentIndexing)

        ''' <summary>
        ''' Get all images with indexingphase 2
        ''' </summary>
        Public MustOverride Function LoadAllImagesPhase2() As GartaNiaObjectList(Of Fundamentals.Model.Indexing.DocumentIndexing)

#End Region

#Region "Abstract functions - Fulltext indexing"

        ''' <summary>
        '''Updates the dictionary and language of the document(s).
        ''' </summary>
        Public MustOverride Sub UpdateDictionaryAndLanguage(optimizeIndexes As Boolean)

#End Region

#Region "Constructor and methodes"

        ''' <summary>
        ''' Rebuilding is left to the model's shared FromXml, which receives the Provider property.
        ''' </summary>
        Public Overrides Function FromXml(currentElement As XmlElement) As Fundamentals.Model.Indexing.DocumentIndexing
            Return Fundamentals.Model.Indexing.DocumentIndexing.FromXml(Provider, currentElement)
        End Function

#End Region

    End Class
End Namespace
