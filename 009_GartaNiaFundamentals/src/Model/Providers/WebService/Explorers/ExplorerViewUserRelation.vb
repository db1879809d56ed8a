' Forwards explorer-view-to-user relation operations to the server through the web-service
' Provider. Save sends the relation as XML and returns the response text as an Integer.
' GetRelationForUserAndNode looks up one relation by user, record and node type and rebuilds it
' from the response XML.
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Model.Providers.Explorers

Namespace Model.Providers.WebService.Explorers
    Public Class ExplorerViewUserRelation
        Inherits Model.Providers.Explorers.ExplorerViewUserRelation

        Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Recasts the base Provider to the web-service Provider so Execute is reachable; CType
        ''' throws InvalidCastException for any other provider type.
        ''' </summary>
        Private ReadOnly Property WebServiceProvider() As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property

        Public Overrides Function Save(explorerViewUserRelation As GartaNia.Fundamentals.Model.Explorers.ExplorerViewUserRelation) As Integer
            Dim request As New Provider.Request
            request.Parameters.Add("explorerViewUserRelation", explorerViewUserRelation.ToXmlString)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ExplorerViewUserRelation_Save, request)
            ' A null server result returns Nothing, which an Integer function turns into 0.
            If response.ServerReturnedNull Then
                Return Nothing
            End If
            Return response.ToString
        End Function

        Public Overrides Function GetRelationForUserAndNode(userId As Integer, recordId As Integer, nodeTypeId As Integer) As GartaNia.Fundamentals.Model.Explorers.ExplorerViewUserRelation
            Dim request As New Provider.Request
            request.Parameters.Add("userId", userId)
            request.Parameters.Add("recordId", recordId)
            request.Parameters.Add("nodeTypeId", nodeTypeId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ExplorerViewUserRelation_GetRelationForUserAndNode, request)
            ' The relation is parsed only when the server returned something; otherwise control
            ' falls through to return Nothing.
            If Not response.ServerReturnedNull Then
                Return GartaNia.Fundamentals.Model.Explorers.ExplorerViewUserRelation.FromXml(Provider, response.ToXmlElement)
            End If
            Return Nothing
        End Function
    End Class
End Namespace
