Namespace Model.HierachyItems.Organization
    ''' <summary>
    ''' The full document behind a document item of the organisation tree, loaded by the item's id
    ''' on first read. Written from its callers (the database provider's field readers).
    ''' </summary>
    Partial Public Class Document
        Private _Details As Model.Document

        Public ReadOnly Property Details As Model.Document
            Get
                If _Details Is Nothing AndAlso Id > 0 AndAlso Provider IsNot Nothing Then
                    _Details = Model.Document.LoadById(Provider, Id)
                End If
                Return _Details
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The full file behind a file item of the organisation tree, loaded by the item's id on first
    ''' read.
    ''' </summary>
    Partial Public Class File
        Private _Details As Model.File

        Public ReadOnly Property Details As Model.File
            Get
                If _Details Is Nothing AndAlso Id > 0 AndAlso Provider IsNot Nothing Then
                    _Details = Model.File.LoadById(Provider, Id)
                End If
                Return _Details
            End Get
        End Property
    End Class
End Namespace
