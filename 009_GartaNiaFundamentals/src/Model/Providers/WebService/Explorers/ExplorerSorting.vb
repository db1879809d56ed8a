' Saves, deletes and loads the sorting setting of an explorer record through the provider's
' Execute. Save sends the sorting as XML and reads back an Integer, or 0 for a null reply. Load
' looks a sorting up by record id and NodeType and returns Nothing for a null reply. Delete
' removes one sorting by its id without reading the reply.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.WebService.Explorers
Public Class ExplorerSorting
    Inherits GartaNia.Fundamentals.Model.Providers.Explorers.ExplorerSorting

    Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    Private ReadOnly Property WebServiceProvider As Provider
        Get
            Return Provider
        End Get
    End Property

    Public Overrides Function Save(explorerSorting As Model.Explorers.ExplorerSorting) As Integer

        Dim request As New Provider.Request
        request.Parameters.Add("explorerSorting", explorerSorting.ToXmlString)

        Dim response As Provider.Response = WebServiceProvider.Execute(Job.SaveExplorerSorting, request)
        If response.ServerReturnedNull Then
            Return 0
        Else
            ' CInt reads the reply text and throws InvalidCastException if it is not numeric.
            Return CInt(response.ToString)
        End If
    End Function

    Public Overrides Sub Delete(id As Integer)
        Dim request As New Provider.Request
        request.Parameters.Add("id", id)

        ' Delete takes the sorting's own id, whereas Load takes a record id and a node type.
        WebServiceProvider.Execute(Job.DeleteExplorerSortingById, request)
    End Sub

    Public Overrides Function Load(recordId As Integer, nodeType As NodeType) As Model.Explorers.ExplorerSorting
        Dim request As New Provider.Request
        request.Parameters.Add("recordId", recordId)
        ' nodeType is sent as its Integer value.
        request.Parameters.Add("nodeType", CInt(nodeType))

        Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadExplorerSorting, request)
        If response.ServerReturnedNull Then
            Return Nothing
        Else
            Return Model.Explorers.ExplorerSorting.FromXml(Provider, response.ToXmlElement)
        End If
    End Function
End Class
End Namespace
