' Saves, loads and deletes explorer cell formatting rules through the provider's Execute. Rules
' can be loaded by the column descriptor they belong to, or by a parent node given as an id plus a
' NodeType. Both loads return a list parsed from the reply text, or Nothing for a null reply. Save
' returns the Integer read from the reply, or 0 when it is null, and Delete does not read the
' reply.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Model.Providers

Namespace Model.Providers.WebService.Explorers
Public Class ExplorerCellFormattingRule
    Inherits GartaNia.Fundamentals.Model.Providers.Explorers.ExplorerCellFormattingRule

    Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    Private ReadOnly Property WebServiceProvider As Provider
        Get
            Return Provider
        End Get
    End Property

    Public Overrides Function Save(explorerCellFormattingRule As Model.Explorers.ExplorerCellFormattingRule) As Integer
        Dim request As New Provider.Request
        ' The rule is serialized whole with ToXmlString and sent as a single parameter.
        request.Parameters.Add("explorerCellFormattingRule", explorerCellFormattingRule.ToXmlString)

        Dim response As Provider.Response = WebServiceProvider.Execute(Job.SaveExplorerCellFormattingRule, request)
        ' A null reply yields 0; otherwise CInt reads the reply text and throws
        ' InvalidCastException if it is not numeric.
        If response.ServerReturnedNull Then
            Return 0
        Else
            Return CInt(response.ToString)
        End If
    End Function

    Public Overrides Function LoadByExplorerColumnDescriptorId(explorerColumnDescriptorId As Integer) As GartaNiaObjectList(Of Model.Explorers.ExplorerCellFormattingRule)
        Dim request As New Provider.Request
        request.Parameters.Add("explorerColumnDescriptorId", explorerColumnDescriptorId)

        Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadExplorerCellFormattingRuleByExplorerColumnDescriptorId, request)
        If response.ServerReturnedNull Then
            Return Nothing
        Else
            Dim list As New GartaNiaObjectList(Of Model.Explorers.ExplorerCellFormattingRule)
            ' The list is parsed from the whole reply text, with this provider's
            ' ExplorerCellFormattingRule member passed to FromXmlString.
            list = GartaNiaObjectList(Of Model.Explorers.ExplorerCellFormattingRule).FromXmlString(Provider.ExplorerCellFormattingRule, response.ToString)
            Return list
        End If
    End Function

    Public Overrides Function LoadByParent(parentId As Integer, parentType As NodeType) As GartaNiaObjectList(Of Model.Explorers.ExplorerCellFormattingRule)
        Dim request As New Provider.Request
        request.Parameters.Add("parentId", parentId)
        ' parentType is sent as its Integer value; parentId and parentType together name the
        ' parent node.
        request.Parameters.Add("parentType", CInt(parentType))

        Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadExplorerCellFormattingRuleByParent, request)
        If response.ServerReturnedNull Then
            Return Nothing
        Else
            Dim list As New GartaNiaObjectList(Of Model.Explorers.ExplorerCellFormattingRule)
            list = GartaNiaObjectList(Of Model.Explorers.ExplorerCellFormattingRule).FromXmlString(Provider.ExplorerCellFormattingRule, response.ToString)
            Return list
        End If
    End Function

    Public Overrides Sub Delete(explorerCellFormattingRuleId As Integer)
        Dim request As New Provider.Request
        request.Parameters.Add("explorerCellFormattingRuleId", explorerCellFormattingRuleId)

        ' Only the id is sent, and the reply is not read.
        WebServiceProvider.Execute(Job.DeleteExplorerCellFormattingRule, request)
    End Sub
End Class
End Namespace
