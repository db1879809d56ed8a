' Fetches context menus and toolstrips from the remote service. LoadContextMenu forwards every
' argument that describes the node, its tree, the selection and the explorer state as a named
' request parameter, then parses the reply as a list of menu entries. GetToolStrip sends a context
' and a record id and builds a ToolStrip from the reply's XML element. Both methods return Nothing
' when the server sends a null reply.
Option Explicit On
Option Strict On

Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers.WebService.Menu

    Public Class ContextMenu
        Inherits Model.Providers.Menu.ContextMenu

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider As Provider
            Get
                ' DirectCast throws InvalidCastException if the base Provider is not the
                ' web-service Provider type.
                WebServiceProvider = DirectCast(Provider, Provider)
            End Get
        End Property

        Public Overrides Function LoadContextMenu(nodeType As Enums.NodeType, recordId As Integer, treeType As Enums.TreeType, parentId As Integer, multipleSelectionIdList As String,
                                                  isSelectionPublished As Boolean, explorerIsFavouriteFolder As Boolean, explorerIsAttachment As Boolean, isHierarchyItemExplorer As Boolean, isOfflineNode As Boolean,
                                                  isSearchModeBarVisible As Boolean, tag As String, parentNodeType As NodeType) As GartaNiaObjectList(Of Model.Menu.ContextMenu)

            ' Each parameter goes under a key that matches its argument name; nodeType, treeType
            ' and parentNodeType are added as enum values and the flags as Booleans.
            Dim request As New Provider.Request()
            request.Parameters.Add("nodeType", nodeType)
            request.Parameters.Add("recordId", recordId)
            request.Parameters.Add("treeType", treeType)
            request.Parameters.Add("parentId", parentId)
            ' The multiple selection travels as one string, not as a collection of ids.
            request.Parameters.Add("multipleSelectionIdList", multipleSelectionIdList)
            request.Parameters.Add("isSelectionPublished", isSelectionPublished)
            request.Parameters.Add("explorerIsFavouriteFolder", explorerIsFavouriteFolder)
            request.Parameters.Add("explorerIsAttachment", explorerIsAttachment)
            request.Parameters.Add("isHierarchyItemExplorer", isHierarchyItemExplorer)
            request.Parameters.Add("isOfflineNode", isOfflineNode)
            request.Parameters.Add("isSearchModeBarVisible", isSearchModeBarVisible)
            request.Parameters.Add("tag", tag)
            request.Parameters.Add("parentNodeType", parentNodeType)
            Dim response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.ContextMenuLoadContextMenu, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim returnList As New GartaNiaObjectList(Of Model.Menu.ContextMenu)
            ' Provider.ContextMenu is passed to the list parser together with the XML text of the
            ' reply.
            Return GartaNiaObjectList(Of Model.Menu.ContextMenu).FromXmlString(Provider.ContextMenu, response.ToString())
        End Function

        Public Overrides Function GetToolStrip(context As GartaNia.Fundamentals.Enums.Menu.ToolStrip.ToolStripContext, recordId As Integer) As GartaNia.Fundamentals.Objects.Menu.ToolStrip

            Dim request As New Provider.Request()

            request.Parameters.Add("context", context)
            request.Parameters.Add("recordId", recordId)

            Dim response = WebServiceProvider.Execute(GartaNia.Fundamentals.Enums.Job.ContextMenuGetToolStrip, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            ' Unlike the list load, the toolstrip is built by the ToolStrip constructor from the
            ' reply read as an XML element.
            Return New Objects.Menu.ToolStrip(response.ToXmlElement())
        End Function
    End Class


End Namespace
