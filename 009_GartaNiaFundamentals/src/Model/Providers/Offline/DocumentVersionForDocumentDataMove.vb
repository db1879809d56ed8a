' Offline provider for document version data moves that only passes its provider to the base
' class.
Namespace Model.Providers.Offline
    Public Class DocumentVersionForDocumentDataMove
        Inherits Providers.DocumentVersionForDocumentDataMove

#Region "Constructor"

        Public Sub New(ByVal provider As Offline.Provider)
            MyBase.New(provider)
        End Sub

#End Region

    End Class
End Namespace
