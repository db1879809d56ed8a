' Represents a search hit for a file record. The constructor tags the result type as File, and the
' File property loads the file by RecordId through the provider on first read and caches it.
Namespace Model
Public Class FileSearchResult : Inherits SearchResult
    Private _File As File
    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
        Me.Type = GartaNia.Fundamentals.Model.SearchResultType.File
    End Sub
    Public Property File() As File
        Get
            If _File Is Nothing Then
                _File = Me.Provider.File.LoadById(RecordId, False, False, True, True, False, False)
            End If

            Return _File
        End Get
        Set(ByVal value As File)
            _File = value
        End Set
    End Property
End Class
End Namespace
