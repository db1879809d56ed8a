Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService


    ''' <summary>
    ''' In de custom db staat web service hotkey logica
    ''' </summary>
    ''' <remarks></remarks>
    Public Class HotKey
        Inherits GartaNia.Fundamentals.Model.Providers.HotKey

        Public Sub New(ByVal provider As WebService.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Only exposes the base Provider cast to WebService.Provider. The cast throws if the
        ''' provider is of another type.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider() As WebService.Provider
            Get
                Return CType(Provider, WebService.Provider)
            End Get
        End Property

    End Class

End Namespace
