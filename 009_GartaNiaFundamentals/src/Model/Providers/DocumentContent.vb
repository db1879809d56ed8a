' Abstract provider for Model.DocumentContent. Both package operations take a content object and
' return one, and the constructor only forwards the Provider to ProviderBase.
Imports GartaNia.Fundamentals.Model.Providers
Namespace Model.Providers


    Public MustInherit Class DocumentContent
        Inherits ProviderBase(Of Model.DocumentContent)
        Public MustOverride Function GetPackageContent(ByVal documentContent As Model.DocumentContent) As Model.DocumentContent
        Public MustOverride Function UploadPackageContent(ByVal documentContent As Model.DocumentContent) As Model.DocumentContent

        Public Sub New(provider As Provider)
            MyBase.New(provider)

        End Sub

    End Class
End Namespace
