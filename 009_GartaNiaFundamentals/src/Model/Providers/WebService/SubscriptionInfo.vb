' Queries subscription and contact data through the web-service provider. Both methods send
' systemId plus the given strings as request parameters and run one Enums.Job via
' WebServiceProvider.Execute. They then either parse the XML reply into SubscriptionInfo objects
' or return the reply text unchanged.
Imports GartaNia.Fundamentals.Model.DigitalPost

Namespace Model.Providers.WebService

    Public Class SubscriptionInfo
        Inherits Providers.SubscriptionInfo

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider As Provider
            Get
                ' DirectCast throws InvalidCastException when the inherited Provider is not the
                ' web-service Provider.
                Return DirectCast(Provider, Provider)
            End Get
        End Property

        Public Overrides Function CheckNGDPSubscription(systemId As Integer, cprListString As String, cvrListString As String) As GartaNiaObjectList(Of Model.DigitalPost.SubscriptionInfo)
            Dim listContacts As GartaNiaObjectList(Of Model.DigitalPost.SubscriptionInfo) = New GartaNiaObjectList(Of Model.DigitalPost.SubscriptionInfo)()
            Dim request As New Provider.Request
            request.Parameters.Add("systemId", systemId)
            request.Parameters.Add("cprListString", cprListString)
            request.Parameters.Add("cvrListString", cvrListString)
            Dim response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.DigitalPost_CheckNGDPSubscription, request)
            ' A null reply yields Nothing rather than an empty list, so callers must check for
            ' Nothing before iterating.
            If response.ServerReturnedNull Then Return Nothing
            Return GartaNiaObjectList(Of Model.DigitalPost.SubscriptionInfo).FromXmlString(Provider.SubscriptionInfo, response.ToString())

        End Function

        ''' <summary>
        ''' Returns the reply text unparsed. A null reply gives an empty string, which callers
        ''' cannot distinguish from an empty answer.
        ''' </summary>
        Public Overrides Function GetContactData(systemId As Integer, cpr As String, cvr As String) As String
            Dim request As New Provider.Request
            request.Parameters.Add("systemId", systemId)
            request.Parameters.Add("cpr", cpr)
            request.Parameters.Add("cvr", cvr)
            Dim response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.GetContactData, request)
            If response.ServerReturnedNull Then Return ""
            Return response.ToString()
        End Function
    End Class

End Namespace
