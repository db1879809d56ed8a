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

        ''' <summary>The id of the e-mail group the mail belongs to; 0 when it is in none.</summary>
        Public Property InEmailGroup As Integer

        ''' <summary>The subject of the mail (EmailSubject).</summary>
        Public ReadOnly Property Subject As String
            Get
                Return EmailSubject
            End Get
        End Property

        ''' <summary>The document's latest version, from the full document.</summary>
        Public ReadOnly Property CurrentVersion As Model.DocumentVersion
            Get
                If Details Is Nothing Then Return Nothing
                Return Details.LatestVersion
            End Get
        End Property

        ''' <summary>
        ''' A new document record with the item's fields, as File.ConvertToFile makes one for a file:
        ''' id, custom data, description, extension, file, type, dates and offline flag.
        ''' </summary>
        Public Function ConvertToDocument() As Model.Document
            Dim doc As Model.Document = Model.Document.Create(Me.Provider)
            doc.Id = Me.Id
            doc.CustomData = Me.CustomData
            doc.Description = Me.Description
            doc.Extension = Me.Extension
            doc.FileId = Me.FileId
            doc.DocumentTypeId = Me.DocumentTypeId
            doc.Created = Me.Created
            doc.LastEdited = Me.LastEdited
            doc.IsOffline = Me.IsOffline
            Return doc
        End Function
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
