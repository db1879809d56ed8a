' Loads and saves document directions by sending Jobs through the web service Provider. LoadAll
' sends an empty request and parses the reply text as a list; Save serializes one direction and
' discards the reply.
Imports GartaNia.Fundamentals.Model.Providers.WebService.Provider

Namespace Model.Providers.WebService
    Public Class DocumentDirection
        Inherits Fundamentals.Model.Providers.DocumentDirection

#Region " Constructor "

        Public Sub New(ByVal provider As Fundamentals.Model.Provider)
            MyBase.New(provider)
        End Sub

#End Region


        Public ReadOnly Property WebServiceProvider() As Provider
            Get
                ' Raises InvalidCastException if the inherited provider is not the web service
                ' Provider.
                Return CType(Provider, Provider)
            End Get
        End Property

        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Fundamentals.Model.DocumentDirection)
            Dim request As New Provider.Request

            Dim response As Provider.Response = WebServiceProvider.Execute(Enums.Job.GetDocumentDirectionList, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim result As New GartaNiaObjectList(Of Fundamentals.Model.DocumentDirection)
                ' Parses the reply's plain string form with FromXmlString, passing the provider's
                ' DocumentDirection member; a null server reply yields Nothing rather than an
                ' empty list.
                Return GartaNiaObjectList(Of Fundamentals.Model.DocumentDirection).FromXmlString(Me.Provider.DocumentDirection, response.ToString())
            End If
        End Function

        Public Overrides Sub Save(ByVal documentDirection As Fundamentals.Model.DocumentDirection)
            Dim request As New Provider.Request
            request.Parameters.Add("documentDirection", documentDirection.ToXmlString())
            WebServiceProvider.Execute(Enums.Job.SaveDocumentDirection, request)
        End Sub

    End Class

End Namespace
