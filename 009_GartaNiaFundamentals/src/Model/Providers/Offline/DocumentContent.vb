' Gives the offline provider a document-content handler whose constructor hands its provider to
' the base class, while both package operations fail at once, so any caller holding this handler
' must avoid package download or upload.
Namespace Model.Providers.Offline
    ''' <summary>
    ''' Document content has no offline form. Package download and upload always throw
    ''' NotImplementedException.
    ''' </summary>
    Public Class DocumentContent
        Inherits Providers.DocumentContent

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Private Overloads ReadOnly Property OfflineProvider As Model.Providers.Offline.Provider
            Get
                ' DirectCast throws InvalidCastException if the base Provider is not an offline
                ' Provider.
                Return DirectCast(Provider, Model.Providers.Offline.Provider)
            End Get
        End Property

        Public Overrides Function GetPackageContent(documentContent As Model.DocumentContent) As Model.DocumentContent
            Throw New NotImplementedException
        End Function

        Public Overrides Function UploadPackageContent(documentContent As Model.DocumentContent) As Model.DocumentContent
            Throw New NotImplementedException
        End Function
    End Class
End Namespace
