' Checks column descriptor names and loads the column descriptors of an explorer view through the
' provider's Execute. Each method builds a request with named parameters and runs one Job. It
' reads either a Boolean or an XML list from the reply, falling back to False or Nothing when the
' reply is null.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.WebService.Explorers
Public Class ExplorerColumnDescriptor
    Inherits GartaNia.Fundamentals.Model.Providers.Explorers.ExplorerColumnDescriptor

    Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    Private ReadOnly Property WebServiceProvider As Provider
        Get
            Return Provider
        End Get
    End Property

    Public Overrides Function CheckName(explorerColumnDescriptorId As Integer, name As String) As Boolean
        Dim request As New Provider.Request
        request.Parameters.Add("explorerColumnDescriptorId", explorerColumnDescriptorId)
        request.Parameters.Add("name", name)

        Dim response As Provider.Response = WebServiceProvider.Execute(Job.CheckExplorerColumnDescriptorName, request)
        ' A null reply is taken as False; otherwise the reply text goes through CBool, which
        ' throws InvalidCastException on text it cannot read.
        If response.ServerReturnedNull Then
            Return False
        Else
            Return CBool(response.ToString)
        End If
    End Function

    Public Overrides Function LoadByExplorerViewId(viewId As Integer) As GartaNiaObjectList(Of Model.Explorers.ExplorerColumnDescriptor)
        Dim request As New Provider.Request
        ' The request key is explorerViewId although the argument is viewId; the key string is
        ' what is sent.
        request.Parameters.Add("explorerViewId", viewId)

        Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadExplorerColumnDescriptorByExplorerViewId, request)
        If response.ServerReturnedNull Then
            Return Nothing
        Else
            Dim list As New GartaNiaObjectList(Of Model.Explorers.ExplorerColumnDescriptor)
            ' The list is parsed from the whole reply text with the provider's
            ' ExplorerColumnDescriptor member.
            list = GartaNiaObjectList(Of Model.Explorers.ExplorerColumnDescriptor).FromXmlString(Provider.ExplorerColumnDescriptor, response.ToString)
            Return list
        End If
    End Function
End Class
End Namespace
