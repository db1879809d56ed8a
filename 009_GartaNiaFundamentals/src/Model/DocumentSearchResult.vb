' Represents a search hit that points at a document record. The constructor tags the result type
' as Document. The Document property loads the full document with its search data by the inherited
' RecordId through the provider on first read, and caches it. Preview and thumbnail paths are
' carried as plain strings, and ToString gives a tab-separated dump of the inherited fields.
Namespace Model
Public Class DocumentSearchResult : Inherits SearchResult
    Private _Document As Document
    Private _PathToPreviewList As String
    Private _PathToThumbnailList As String
    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
        Me.Type = GartaNia.Fundamentals.Model.SearchResultType.Document
    End Sub
    Public Property Document(Optional ByVal loadIfNotLoadedYet As Boolean = True) As Document
        Get
            ' Nothing is loaded when loadIfNotLoadedYet is False and nothing is cached yet; the
            ' getter then returns Nothing. If a load yields Nothing, the next read with loading
            ' allowed tries again.
            If _Document Is Nothing Then
                If loadIfNotLoadedYet Then
                    _Document = Me.Provider.Document.LoadByIdWithSearchData(Me.RecordId)
                End If

            End If

            Return _Document
        End Get
        Set(ByVal value As Document)
            _Document = value
        End Set
    End Property
    Public Property PathToPreviewList As String
        Get
            Return _PathToPreviewList
        End Get
        Set(ByVal value As String)
            _PathToPreviewList = value
        End Set
    End Property
    Public Property PathToThumbnailList As String
        Get
            Return _PathToThumbnailList
        End Get
        Set(ByVal value As String)
            _PathToThumbnailList = value
        End Set
    End Property
    Public Overrides Function ToString() As String
        Dim builder As New System.Text.StringBuilder
        ' Each field gets one "Name<tab>value" line, and the final Relevance line has no trailing
        ' newline.
        builder.Append("RecordId:" & vbTab & Me.RecordId.ToString & vbNewLine)
        builder.Append("DisplayName:" & vbTab & Me.DisplayName & vbNewLine)
        builder.Append("LastEdited:" & vbTab & Me.LastEdited & vbNewLine)
        builder.Append("LastEditedById:" & vbTab & Me.LastEditedById & vbNewLine)
        ' Prints the user's id when a LastEditedBy object exists, and otherwise the literal text
        ' Nothing.
        If Me.LastEditedBy IsNot Nothing Then
            builder.Append("LastEditedBy:" & vbTab & Me.LastEditedBy.UserId.ToString & vbNewLine)
        Else
            builder.Append("LastEditedBy:" & vbTab & "Nothing" & vbNewLine)
        End If
        builder.Append("Summary:" & vbTab & Me.Summary & vbNewLine)
        builder.Append("Words:" & vbTab & Me.Words & vbNewLine)
        builder.Append("PageCount:" & vbTab & Me.PageCount.ToString & vbNewLine)
        builder.Append("Relevance:" & vbTab & Me.Relevance.ToString)

        Return builder.ToString
    End Function
    ''' <summary>
    ''' Shadows the base Create so that callers get a result already typed as a document hit.
    ''' </summary>
    Public Shared Shadows Function Create(ByVal provider As Provider) As DocumentSearchResult
        If provider Is Nothing Then Throw New ArgumentNullException("provider")
        Return New DocumentSearchResult(provider)
    End Function
End Class
End Namespace
