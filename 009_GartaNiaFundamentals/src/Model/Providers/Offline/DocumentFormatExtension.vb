' Offline provider for document format extension links. The three write methods always throw
' NotImplementedException, and LoadByFormat hands the format straight to the shared online
' provider's DocumentFormatExtension.
Namespace Model.Providers.Offline
    Public Class DocumentFormatExtension
        Inherits Providers.DocumentFormatExtension

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Sub Save(documentFormatId As Integer, documentExtensionId As Integer)
            Throw New NotImplementedException
        End Sub

        Public Overrides Sub SaveListByFormat(documentFormatId As Integer, documentFormatExtensionList As GartaNiaObjectList(Of Model.DocumentFormatExtension))
            Throw New NotImplementedException
        End Sub

        Public Overrides Sub Delete(documentFormatId As Integer, documentExtensionId As Integer)
            Throw New NotImplementedException
        End Sub

        Public Overrides Function LoadByFormat(format As Model.DocumentFormat) As GartaNiaObjectList(Of Model.DocumentFormatExtension)
            ' Nothing here reads a cache file; the lookup always goes to the online provider.
            Return SharedOnlineProvider.DocumentFormatExtension.LoadByFormat(format)
        End Function
    End Class
End Namespace
