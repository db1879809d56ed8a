' Implements the explorer-view data operations by forwarding each call to a remote service through
' the web-service Provider. Each method builds a Provider.Request, adds its arguments as named
' parameters, and runs it with Execute under a Job value that picks the server operation. It then
' turns the Provider.Response back into a result. A single view is rebuilt with
' ExplorerView.FromXml from the response XML, lists with GartaNiaObjectList.FromXmlString from the
' response text, and Boolean or Integer results by implicit conversion of the response text. Every
' method that reads a response checks ServerReturnedNull first and returns Nothing in that case,
' which becomes False or 0 for Boolean and Integer returns.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Model.Providers.Explorers

Namespace Model.Providers.WebService.Explorers
    ''' <summary>
    ''' Holds no fields of its own; every call goes through the provider passed to the base
    ''' constructor.
    ''' </summary>
    Public Class ExplorerView
        Inherits Model.Providers.Explorers.ExplorerView

        Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Recasts the provider held by the base class to the web-service Provider type so Execute
        ''' can be called; CType throws InvalidCastException if the base holds a provider of another
        ''' type.
        ''' </summary>
        Private ReadOnly Property WebServiceProvider() As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property

        ''' <summary>
        ''' Asks the server to check a name against the given view id. The response text becomes a
        ''' Boolean by VB's implicit conversion, so "True" gives True and "0" gives False, while
        ''' text that is neither a Boolean nor a number throws InvalidCastException.
        ''' </summary>
        Public Overrides Function CheckName(explorerViewId As Integer, name As String) As Boolean
            Dim request As New Provider.Request
            request.Parameters.Add("explorerViewId", explorerViewId)
            request.Parameters.Add("name", name)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ExplorerView_CheckName, request)
            ' A null server result returns Nothing, which a Boolean function turns into False, so
            ' callers get the same value as a negative answer.
            If response.ServerReturnedNull Then Return Nothing
            Return response.ToString
        End Function

        Public Overrides Sub Delete(explorerViewId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("explorerViewId", explorerViewId)
            WebServiceProvider.Execute(Job.ExplorerView_Delete, request)
        End Sub

        ''' <summary>
        ''' loadColumnData is forwarded as is, so the server decides whether column data is part of
        ''' the returned XML.
        ''' </summary>
        Public Overrides Function LoadById(explorerViewId As Integer, loadColumnData As Boolean) As GartaNia.Fundamentals.Model.Explorers.ExplorerView
            Dim request As New Provider.Request
            request.Parameters.Add("explorerViewId", explorerViewId)
            request.Parameters.Add("loadColumnData", loadColumnData)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ExplorerView_LoadById, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If
            ' The view is rebuilt from the response XML element with the provider attached.
            Return GartaNia.Fundamentals.Model.Explorers.ExplorerView.FromXml(Provider, response.ToXmlElement)
        End Function

        Public Overrides Function LoadByNodeType(type As GartaNia.Fundamentals.Model.Explorers.ExplorerView.ExplorerViewType, nodeType As NodeType, checkPermissions As Boolean,
                                                 loadColumnData as Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerView)
            Dim request As New Provider.Request
            ' The view type is sent as its integer value, while nodeType below is added as the
            ' enum itself.
            request.Parameters.Add("type", CInt(type))
            request.Parameters.Add("nodeType", nodeType)
            request.Parameters.Add("checkPermissions", checkPermissions)
            request.Parameters.Add("loadColumnData", loadColumnData)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ExplorerView_LoadByNodeType, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If
            Dim result As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerView)
            ' The list is built from the raw response text, and the provider's ExplorerView member
            ' is handed to the factory with it.
            Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerView).FromXmlString(Provider.ExplorerView, response.ToString)
        End Function

        ''' <summary>
        ''' Same request shape as LoadByNodeType, but filtered by view type alone, with loadShared
        ''' forwarded to the server.
        ''' </summary>
        Public Overrides Function LoadByType(type As GartaNia.Fundamentals.Model.Explorers.ExplorerView.ExplorerViewType, checkPermissions As Boolean, loadShared As Boolean,
                                             loadColumnData As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerView)
            Dim request As New Provider.Request
            request.Parameters.Add("type", CInt(type))
            request.Parameters.Add("checkPermissions", checkPermissions)
            request.Parameters.Add("loadShared", loadShared)
            request.Parameters.Add("loadColumnData", loadColumnData)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ExplorerView_LoadByType, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If
            Dim result As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerView)
            Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerView).FromXmlString(Provider.ExplorerView, response.ToString)
        End Function

        ''' <summary>
        ''' loadColumnData defaults to True, so callers that omit it send True.
        ''' </summary>
        Public Overrides Function LoadAll(Optional loadColumnData As Boolean = True) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerView)
            Dim request As New Provider.Request
            request.Parameters.Add("loadColumnData", loadColumnData)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ExplorerView_LoadAll, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If
            Dim result As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerView)
            Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerView).FromXmlString(Provider.ExplorerView, response.ToString)
        End Function

        ''' <summary>
        ''' Sends the view serialized with ToXmlString and returns the response text converted to
        ''' Integer. For example, a response of "42" returns 42, and a null result returns 0.
        ''' </summary>
        Public Overrides Function Save(explorerView As GartaNia.Fundamentals.Model.Explorers.ExplorerView, logAsCopy As Boolean) As Integer
            Dim request As New Provider.Request
            request.Parameters.Add("explorerView", explorerView.ToXmlString)
            request.Parameters.Add("logAsCopy", logAsCopy)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ExplorerView_Save, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If
            Return response.ToString
        End Function

        ''' <summary>
        ''' The server's answer is converted from response text to Boolean; a null result gives
        ''' False.
        ''' </summary>
        Public Overrides Function IsInUse(explorerViewId As Integer) As Boolean
            Dim request As New Provider.Request
            request.Parameters.Add("explorerViewId", explorerViewId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ExplorerView_IsInUse, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If
            Return response.ToString
        End Function

        ''' <summary>
        ''' Works like IsInUse but is scoped to one node type id, with the same conversion and null
        ''' handling.
        ''' </summary>
        Public Overrides Function IsUsedByNodes(explorerViewId As Integer, nodeTypeId As Integer) As Boolean
            Dim request As New Provider.Request
            request.Parameters.Add("explorerViewId", explorerViewId)
            request.Parameters.Add("nodeTypeId", nodeTypeId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ExplorerView_IsUsedByNodes, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If
            Return response.ToString
        End Function

        ''' <summary>
        ''' Runs its own job and sends no loadColumnData parameter, unlike LoadByNodeType.
        ''' </summary>
        Public Overrides Function LoadByNodeTypeWithoutColumnData(type As GartaNia.Fundamentals.Model.Explorers.ExplorerView.ExplorerViewType, nodeType As Enums.NodeType,
                                                   checkPermissions As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerView)
            Dim request As New Provider.Request
            request.Parameters.Add("type", CInt(type))
            request.Parameters.Add("nodeType", nodeType)
            request.Parameters.Add("checkPermissions", checkPermissions)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.ExplorerView_LoadByNodeTypeWithoutColumnData, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If
            Dim result As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerView)
            Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerView).FromXmlString(Provider.ExplorerView, response.ToString)
        End Function
    End Class

End Namespace
