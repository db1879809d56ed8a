' Loads, deletes and saves the predefined actors of a document flow type by sending Jobs through
' the web service Provider. Loading returns a list parsed from the response string, or Nothing on
' a null reply. Save returns the saved id or 0, and Delete discards the reply.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers.WebService.Provider

Namespace Model.Providers.WebService
    Public Class DocumentFlowPredefinedActor
        Inherits Fundamentals.Model.Providers.DocumentFlowPredefinedActor

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider() As Provider
            Get
                ' Throws InvalidCastException when the inherited provider is of another type.
                Return CType(Provider, Provider)
            End Get
        End Property

        Public Overrides Function LoadByDocumentFlowTypeId(ByVal documentFlowTypeId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.DocumentFlowPredefinedActor)
            Dim request As New Provider.Request
            request.Parameters.Add("documentFlowTypeId", documentFlowTypeId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetDocumentFlowPredefinedActor, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim result As New GartaNiaObjectList(Of Fundamentals.Model.DocumentFlowPredefinedActor)
                ' Parses the reply string with FromXmlString, passing the provider's
                ' DocumentFlowPredefinedActor member. The actors for the given flow type come back
                ' as one list.
                Return GartaNiaObjectList(Of Fundamentals.Model.DocumentFlowPredefinedActor).FromXmlString(Me.Provider.DocumentFlowPredefinedActor, response.ToString())
            End If
        End Function

        Public Overrides Sub Delete(ByVal predefinedActorId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("predefinedActorId", predefinedActorId)
            WebServiceProvider.Execute(Job.DeleteDocumentFlowPredefinedActor, request)
        End Sub

        Public Overrides Function Save(ByVal documentFlowPredefinedActor As Fundamentals.Model.DocumentFlowPredefinedActor) As Integer
            Dim request As New Provider.Request
            request.Parameters.Add("documentFlowPredefinedActor", documentFlowPredefinedActor.ToXmlString())
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.SaveDocumentFlowPredefinedActor, request)
            If response.ServerReturnedNull Then
                ' A null reply is reported as 0; otherwise the text is parsed as the id, for
                ' example 5 returns 5.
                Return 0
            Else
                Return CType(response.ToString(), Integer)
            End If
        End Function
    End Class

End Namespace
