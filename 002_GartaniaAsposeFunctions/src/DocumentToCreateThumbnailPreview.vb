' Carries one document through preview and thumbnail extraction. It holds the document's identity
' and storage paths, plus the state of the page currently being processed, which DBHelper reads
' when saving. The string getters turn Nothing into "" so that database parameters always receive
' text. Setting IsTemplate to True also forces extraction of page 1 with no page-count limit.
Imports System.IO

Public Class DocumentToCreateThumbnailPreview

#Region "Constructors"

    Public Sub New(documentId As Integer, documentStorePath As String, documentPath As String, isTemplate As Boolean, documentVersionId As Integer)
        Me.DocumentId = documentId
        Me.DocumentStorePath = documentStorePath
        Me.DocumentPath = documentPath
        ' IsTemplate is assigned through its property, so a template gets PageNumberToExtract = 1
        ' and UsePageCountLimitation = False at construction. Later assignments to those two
        ' properties override this.
        Me.IsTemplate = isTemplate
        Me.DocumentVersionId = documentVersionId
    End Sub

#End Region

#Region "Properties"

    Public Property ItemCounter() As Integer

    Public Property DocumentId() As Integer

    Public Property DocumentPath() As String

    Public Property DocumentStorePath() As String

    Public ReadOnly Property PreviewThumbnailStorePath() As String
        Get
            ' Points to the "Related documents" subfolder inside the store path, joined with
            ' Path.Combine.
            Return Path.Combine(DocumentStorePath, "Related documents")
        End Get
    End Property

    Public ReadOnly Property FullDocumentPath() As String
        Get
            ' Uses plain string concatenation with no separator added, so the store path must end
            ' in a separator or the document path must start with one: "Store\" & "a.pdf" gives
            ' "Store\a.pdf".
            Return DocumentStorePath & DocumentPath
        End Get
    End Property

    Private _CurrentExtractedPagePathToPreview As String
    Public Property CurrentExtractedPagePathToPreview() As String
        Get
            If _CurrentExtractedPagePathToPreview Is Nothing Then Return ""
            Return _CurrentExtractedPagePathToPreview
        End Get
        Set(value As String)
            _CurrentExtractedPagePathToPreview = value
        End Set
    End Property

    Private _CurrentExtractedPagePathToThumbnail As String
    Public Property CurrentExtractedPagePathToThumbnail() As String
        Get
            If _CurrentExtractedPagePathToThumbnail Is Nothing Then Return ""
            Return _CurrentExtractedPagePathToThumbnail
        End Get
        Set(value As String)
            _CurrentExtractedPagePathToThumbnail = value
        End Set
    End Property

    Public Property CurrentExtractedPageNumber() As Integer

    Private _CurrentExtractedPageErrorMessage As String
    Public Property CurrentExtractedPageErrorMessage() As String
        Get
            ' An empty message is treated the same as Nothing; both read back as "".
            If String.IsNullOrEmpty(_CurrentExtractedPageErrorMessage) Then Return ""
            Return _CurrentExtractedPageErrorMessage
        End Get
        Set(value As String)
            _CurrentExtractedPageErrorMessage = value
        End Set
    End Property

    Public Property NeedToContinueImageExtraction() As Boolean

    Public Property CancelImageExtraction() As Boolean = False

    Private _IsTemplate As Boolean
    Public Property IsTemplate() As Boolean
        Get
            Return _IsTemplate
        End Get
        Set(value As Boolean)
            _IsTemplate = value
            ' Setting False leaves PageNumberToExtract and UsePageCountLimitation as they were.
            If _IsTemplate Then
                Me.PageNumberToExtract = 1
                Me.UsePageCountLimitation = False
            End If
        End Set
    End Property

    Public Property DocumentVersionId As Integer

    Public Property IsLandscape() As Boolean

    Public Property UsePageCountLimitation() As Boolean

    Public Property PageNumberToExtract() As Integer

    Public Property ErrorCounter() As Integer

#End Region

End Class
