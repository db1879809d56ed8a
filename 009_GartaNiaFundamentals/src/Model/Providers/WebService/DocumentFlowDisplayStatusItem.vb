' Binds document flow display status items to the web service Provider, exposing it through a cast
' of the inherited provider and adding no overrides.
Namespace Model.Providers.WebService
    Public Class DocumentFlowDisplayStatusItem
        Inherits Fundamentals.Model.Providers.DocumentFlowDisplayStatusItem

#Region " Constructor "

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

        Public ReadOnly Property WebServiceProvider() As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property

    End Class

End Namespace
