' Web-service variant of the archive document provider; it adds only WebServiceProvider, which
' returns the base Provider cast to the web-service Provider type.
Namespace Model.Providers.WebService.Archiving

    Public Class ArchiveDocument
        Inherits Providers.Archiving.ArchiveDocument

#Region "Constructor(s)..."

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region


#Region "Properties..."

        Public ReadOnly Property WebServiceProvider As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property

#End Region

    End Class

End Namespace
