Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.HierachyItems

Namespace Model.SearchFilter

    ''' <summary>
    ''' Abstract class for all SearchFilters with normal text value
    ''' </summary>
    Public MustInherit Class SearchFilterText
        Inherits SearchFilterItem

#Region "Constructors"

        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region "Base Members"

        Private _Text As String
        ''' <summary>Gets or Sets the normal text value</summary>
        Public Property Text As String
            Get
                Return _Text
            End Get
            Set(ByVal value As String)
                _Text = value
            End Set
        End Property

        ''' <summary>
        ''' The raw filter is the text exactly as it was set, with no query syntax added.
        ''' </summary>
        Public Overrides ReadOnly Property RawFilter As String
            Get
                Return Text
            End Get
        End Property

        ''' <summary>
        ''' Adds nothing to the query unless a derived class overrides it.
        ''' </summary>
        Default Public Overrides ReadOnly Property ToFilter(ByVal skipXFilter As Boolean, ByVal noiseWords As List(Of String)) As String
            Get
                'standard return value
                Return String.Empty
            End Get
        End Property

        ''' <summary>Resets all internal variables to their default value.</summary>
        Public Overrides Sub Clear()
            ' Sets an empty string rather than Nothing. IsEmpty treats both as empty.
            _Text = String.Empty
        End Sub

#End Region

        ''' <summary>Gets a value that indicates if all properties are set with their default values.</summary>
        Protected Function IsEmpty() As Boolean
            Return String.IsNullOrEmpty(_Text)
        End Function

    End Class

End Namespace
