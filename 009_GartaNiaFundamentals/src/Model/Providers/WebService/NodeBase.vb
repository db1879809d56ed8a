' Implements the node-tree operations of the base node provider by sending each call to the web
' service as a job. Each public method follows the same path: it copies its arguments into a named
' Provider.Request, runs the request through WebServiceProvider.Execute with a Job value, and then
' turns the Response into a result. List results are parsed with GartaNiaObjectList.FromXmlString,
' single nodes with NodeBase.FromXml, and flags with CBool or Boolean.TryParse. A reply flagged
' ServerReturnedNull yields Nothing, which a Boolean method returns as False. MixedObjectsMove is
' the only method that sends several requests: it splits some documents out of the batch and moves
' them one by one.
Namespace Model.Providers.WebService
    Public Class NodeBase
        Inherits Providers.Nodes.NodeBase


        ''' <summary>
        ''' Casts the inherited Provider back to the web-service provider so every call below can
        ''' reach Execute; CType raises InvalidCastException if Provider holds any other type.
        ''' </summary>
        Private ReadOnly Property WebServiceProvider As WebService.Provider
            Get
                Return CType(Provider, WebService.Provider)
            End Get
        End Property

        ''' <summary>
        ''' Accepts only a WebService.Provider, which is the type the WebServiceProvider cast
        ''' expects to find in Provider.
        ''' </summary>
        Public Sub New(ByVal provider As WebService.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Sends all ten arguments, each under its own parameter name, as the GetTreeToNode job and
        ''' parses the reply as a node list; the enum arguments are added as enum values, not
        ''' converted with CInt.
        ''' </summary>
        Public Overrides Function GetTreeToNode(ByVal id As Integer, ByVal nodeType As Enums.NodeType, ByVal isShortcut As Boolean, ByVal fileViewId As Integer, ByVal nextNodeId As Integer, ByVal nextNodeType As Enums.NodeType, isOfflineNode As Boolean, ByVal showFormFolders As Boolean, ByVal showShortCuts As Boolean, ByVal showDocuments As Boolean) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Dim nodes As New GartaNiaObjectList(Of Model.Nodes.NodeBase)

            Dim TransmitObject As New Provider.Request
            TransmitObject.Parameters.Add("id", id)
            TransmitObject.Parameters.Add("nodeType", nodeType)
            TransmitObject.Parameters.Add("isShortcut", isShortcut)
            TransmitObject.Parameters.Add("fileViewId", fileViewId)
            TransmitObject.Parameters.Add("nextNodeId", nextNodeId)
            TransmitObject.Parameters.Add("nextNodeType", nextNodeType)
            TransmitObject.Parameters.Add("isOfflineNode", isOfflineNode)
            TransmitObject.Parameters.Add("showFormFolders", showFormFolders)
            TransmitObject.Parameters.Add("showShortCuts", showShortCuts)
            TransmitObject.Parameters.Add("showDocuments", showDocuments)
            Dim ReceivedObject As Provider.Response = WebServiceProvider.Execute(Enums.Job.NodeBase_GetTreeToNode, TransmitObject)
            If ReceivedObject.ServerReturnedNull = True Then
                Return Nothing
            Else
                If ReceivedObject.ServerReturnedNull Then
                    Return Nothing
                Else
                    Return Model.GartaNiaObjectList(Of Model.Nodes.NodeBase).FromXmlString(Provider.NodeBase, ReceivedObject.ToString)
                End If
            End If
        End Function

        ''' <summary>
        ''' Sends its arguments as the LoadTreeLevel job with defaults included, so a caller that
        ''' passes only parentId, parentType and nodeType still sends the rest, for instance
        ''' treeType Browse, partId -2 and an empty searchText.
        ''' </summary>
        Public Overrides Function LoadTreeLevel(ByVal parentId As Integer, ByVal parentType As Enums.NodeType, ByVal nodeType As Enums.NodeType, Optional treeType As Enums.TreeType = Enums.TreeType.Browse, Optional ByVal fileViewId As Integer = 0, Optional ByVal nextNodeId As Integer = 0, Optional ByVal nextNodeType As Enums.NodeType = Nothing, Optional isOfflineNode As Boolean = False, Optional ByVal searchText As String = "", Optional ByVal partId As Integer = -2, Optional ByVal destinationFolderId As Integer = 0, Optional ByVal destinationFolderType As Enums.NodeType = Nothing, Optional numberOfMru As Integer = 0, Optional showFormFolders As Boolean = True, Optional showShortCuts As Boolean = True, Optional showFavouriteContentInTree As Boolean = False, Optional showDocuments As Boolean = False, Optional recordIdString As String = "", Optional skipRootNode As Boolean = False, Optional loadAll As Boolean = False, Optional skipPermissions As Boolean = False) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Dim nodes As New GartaNiaObjectList(Of Model.Nodes.NodeBase)

            Dim TransmitObject As New Provider.Request
            TransmitObject.Parameters.Add("parentId", parentId)
            TransmitObject.Parameters.Add("parentType", parentType)
            TransmitObject.Parameters.Add("nodeType", nodeType)
            ' treeType is converted with CInt so it travels as an integer, while parentType,
            ' nodeType and nextNodeType are added as enum values.
            TransmitObject.Parameters.Add("treeType", CInt(treeType))
            TransmitObject.Parameters.Add("fileViewId", fileViewId)
            TransmitObject.Parameters.Add("nextNodeId", nextNodeId)
            TransmitObject.Parameters.Add("nextNodeType", nextNodeType)
            TransmitObject.Parameters.Add("isOfflineNode", isOfflineNode)
            TransmitObject.Parameters.Add("searchText", searchText)
            TransmitObject.Parameters.Add("partId", partId)
            TransmitObject.Parameters.Add("destinationFolderId", destinationFolderId)
            ' destinationFolderType defaults to Nothing, which for an enum is its zero value, so
            ' an omitted folder type is sent as 0.
            TransmitObject.Parameters.Add("destinationFolderType", CInt(destinationFolderType))
            TransmitObject.Parameters.Add("numberOfMru", numberOfMru)
            TransmitObject.Parameters.Add("showFormFolders", showFormFolders)
            TransmitObject.Parameters.Add("showShortCuts", showShortCuts)
            TransmitObject.Parameters.Add("showFavouriteContentInTree", showFavouriteContentInTree)
            TransmitObject.Parameters.Add("showDocuments", showDocuments)
            TransmitObject.Parameters.Add("skipRootNode", skipRootNode)
            TransmitObject.Parameters.Add("loadAll", loadAll)
            TransmitObject.Parameters.Add("skipPermissions", skipPermissions)
            Dim ReceivedObject As Provider.Response = WebServiceProvider.Execute(Enums.Job.NodeBase_LoadTreeLevel, TransmitObject)
            ' A null reply gives Nothing rather than an empty list, so a caller must test for
            ' Nothing before iterating the result.
            If ReceivedObject.ServerReturnedNull = True Then
                Return Nothing
            Else
                Return Model.GartaNiaObjectList(Of Model.Nodes.NodeBase).FromXmlString(Provider.NodeBase, ReceivedObject.ToString)
            End If
        End Function


        ''' <summary>
        ''' Sends parentId, parentType and nodeType as the GetTreePath job and parses the reply XML
        ''' into a node list, or returns Nothing on a null reply.
        ''' </summary>
        Public Overrides Function GetTreePath(ByVal parentId As Integer, ByVal parentType As Enums.NodeType, ByVal nodeType As Enums.NodeType) As Model.GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Dim nodes As New GartaNiaObjectList(Of Model.Nodes.NodeBase)

            Dim TransmitObject As New Provider.Request
            TransmitObject.Parameters.Add("parentId", parentId)
            TransmitObject.Parameters.Add("parentType", parentType)
            TransmitObject.Parameters.Add("nodeType", nodeType)

            Dim ReceivedObject As Provider.Response = WebServiceProvider.Execute(Enums.Job.NodeBase_GetTreePath, TransmitObject)
            If ReceivedObject.ServerReturnedNull = True Then
                Return Nothing
            Else
                Return Model.GartaNiaObjectList(Of Model.Nodes.NodeBase).FromXmlString(Provider.NodeBase, ReceivedObject.ToString)
            End If
        End Function

        ''' <summary>
        ''' Sends the seven arguments as the LoadTreeLevelPart job; treeType goes as an integer
        ''' through CInt, while nodeType, parentType and ContactTableId stay enum values.
        ''' </summary>
        Public Overrides Function LoadTreeLevelPart(nodeType As Enums.NodeType, ByVal emailAddress As String, ByVal treeType As Enums.TreeType, ByVal parentId As Integer, ByVal parentType As Enums.NodeType, ByVal ContactTableId As Enums.TableId, ByVal ContactRecordId As Integer) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Dim nodes As New GartaNiaObjectList(Of Model.Nodes.NodeBase)

            Dim TransmitObject As New Provider.Request
            TransmitObject.Parameters.Add("nodeType", nodeType)
            TransmitObject.Parameters.Add("emailAddress", emailAddress)
            TransmitObject.Parameters.Add("treeType", CInt(treeType))
            TransmitObject.Parameters.Add("parentId", parentId)
            TransmitObject.Parameters.Add("parentType", parentType)
            TransmitObject.Parameters.Add("ContactTableId", ContactTableId)
            TransmitObject.Parameters.Add("ContactRecordId", ContactRecordId)
            Dim ReceivedObject As Provider.Response = WebServiceProvider.Execute(Enums.Job.NodeBase_LoadTreeLevelPart, TransmitObject)
            If ReceivedObject.ServerReturnedNull = True Then
                Return Nothing
            Else
                Return Model.GartaNiaObjectList(Of Model.Nodes.NodeBase).FromXmlString(Provider.NodeBase, ReceivedObject.ToString)
            End If
        End Function

        ''' <summary>
        ''' Unlike the list methods, this parses the reply as one XML element and builds a single
        ''' node from it through NodeBase.FromXml.
        ''' </summary>
        Public Overrides Function OutlookSearchByNumber(ByVal searchText As String, ByVal freeTextSearch As Boolean, Optional recordIdString As String = "") As Model.Nodes.NodeBase
            Dim results As New Model.GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Dim TransmitObject As New Provider.Request
            TransmitObject.Parameters.Add("searchText", searchText)
            TransmitObject.Parameters.Add("freeTextSearch", freeTextSearch)

            Dim ReceivedObject As Provider.Response = WebServiceProvider.Execute(Enums.Job.NodeBase_OutlookSearchByNumber, TransmitObject)
            If ReceivedObject.ServerReturnedNull = True Then
                Return Nothing
            Else
                Return Model.Nodes.NodeBase.FromXml(Provider, ReceivedObject.ToXmlElement)
            End If
        End Function

        ''' <summary>
        ''' Sends searchText, partId and skipFuzzinessSearch as the OutlookSearchByContact job and
        ''' builds a single node from the reply's XML element, or returns Nothing when the server
        ''' returned null.
        ''' </summary>
        Public Overrides Function OutlookSearchByContact(ByVal searchText As String, ByVal partId As Integer, Optional recordIdString As String = "", Optional skipFuzzinessSearch As Boolean = False) As Model.Nodes.NodeBase
            Dim results As New Model.GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Dim TransmitObject As New Provider.Request
            TransmitObject.Parameters.Add("searchText", searchText)
            TransmitObject.Parameters.Add("partId", partId)
            TransmitObject.Parameters.Add("skipFuzzinessSearch", skipFuzzinessSearch)

            Dim ReceivedObject As Provider.Response = WebServiceProvider.Execute(Enums.Job.NodeBase_OutlookSearchByContact, TransmitObject)
            If ReceivedObject.ServerReturnedNull = True Then
                Return Nothing
            Else
                Return Model.Nodes.NodeBase.FromXml(Provider, ReceivedObject.ToXmlElement)
            End If
        End Function

        ''' <summary>
        ''' Sends MRUType as an integer under the key mruType, together with the record count and
        ''' both load flags, and parses the reply as a node list.
        ''' </summary>
        Public Overrides Function LoadMixedObjectsMoveRootLevel(ByVal MRUType As Enums.MostRecentlyUsedId, ByVal numberOfRecords As Integer, ByVal loadMRUFiles As Boolean, ByVal loadDocuments As Boolean) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Dim nodes As New GartaNiaObjectList(Of Model.Nodes.NodeBase)

            Dim TransmitObject As New Provider.Request
            TransmitObject.Parameters.Add("mruType", CInt(MRUType))
            TransmitObject.Parameters.Add("numberOfRecords", numberOfRecords)
            TransmitObject.Parameters.Add("loadMRUFiles", loadMRUFiles)
            TransmitObject.Parameters.Add("loadDocuments", loadDocuments)
            Dim ReceivedObject As Provider.Response = WebServiceProvider.Execute(Enums.Job.NodeBase_LoadMixedObjectsMoveRootLevel, TransmitObject)
            If ReceivedObject.ServerReturnedNull = True Then
                Return Nothing
            Else
                Return Model.GartaNiaObjectList(Of Model.Nodes.NodeBase).FromXmlString(Provider.NodeBase, ReceivedObject.ToString)
            End If
        End Function

        ''' <summary>
        ''' Sends only numberOfRecords as the LoadMixedObjectsKeywordAttachRootLevel job and parses
        ''' the reply as a node list.
        ''' </summary>
        Public Overrides Function LoadMixedObjectsKeywordAttachRootLevel(ByVal numberOfRecords As Integer) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Dim nodes As New GartaNiaObjectList(Of Model.Nodes.NodeBase)

            Dim TransmitObject As New Provider.Request
            TransmitObject.Parameters.Add("numberOfRecords", numberOfRecords)
            Dim ReceivedObject As Provider.Response = WebServiceProvider.Execute(Enums.Job.NodeBase_LoadMixedObjectsKeywordAttachRootLevel, TransmitObject)
            If ReceivedObject.ServerReturnedNull = True Then
                Return Nothing
            Else
                Return Model.GartaNiaObjectList(Of Model.Nodes.NodeBase).FromXmlString(Provider.NodeBase, ReceivedObject.ToString)
            End If
        End Function

        ''' <summary>
        ''' Reads search.SearchText before building the request, so a Nothing search raises
        ''' NullReferenceException; the text is sent under the key searchString and the reply is
        ''' parsed as a node list.
        ''' </summary>
        Public Overrides Function SearchFileFolders(ByVal search As Model.Search, ByVal recordIdString As String) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Dim folders As New GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Dim TransmitObject As New Provider.Request
            TransmitObject.Parameters.Add("searchString", search.SearchText)

            Dim ReceivedObject As Provider.Response = WebServiceProvider.Execute(Enums.Job.NodeBase_SearchFileFolders, TransmitObject)
            If ReceivedObject.ServerReturnedNull = True Then
                Return Nothing
            Else
                Return Model.GartaNiaObjectList(Of Model.Nodes.NodeBase).FromXmlString(Provider.NodeBase, ReceivedObject.ToString)
            End If
        End Function

        ''' <summary>
        ''' Builds the same request as SearchFileFolders, with searchString taken from
        ''' search.SearchText, but runs it as the SearchOuFolders job, so the two differ only in the
        ''' job the server executes.
        ''' </summary>
        Public Overrides Function SearchOuFolders(ByVal search As Model.Search, ByVal recordIdString As String) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Dim folders As New GartaNiaObjectList(Of Model.Nodes.NodeBase)
            Dim TransmitObject As New Provider.Request
            TransmitObject.Parameters.Add("searchString", search.SearchText)

            Dim ReceivedObject As Provider.Response = WebServiceProvider.Execute(Enums.Job.NodeBase_SearchOuFolders, TransmitObject)
            If ReceivedObject.ServerReturnedNull = True Then
                Return Nothing
            Else
                Return Model.GartaNiaObjectList(Of Model.Nodes.NodeBase).FromXmlString(Provider.NodeBase, ReceivedObject.ToString)
            End If
        End Function

        ''' <summary>
        ''' Serialises the nodes to move and the target to XML strings and converts the reply with
        ''' CBool, which accepts True or False text as well as numbers and throws
        ''' InvalidCastException on anything else; a null reply returns Nothing, which the caller
        ''' sees as False.
        ''' </summary>
        Public Overrides Function CheckMixedObjectsMoveAllowed(ByVal moveNodeList As GartaNiaObjectList(Of Model.Nodes.NodeBase), ByVal targetNode As Model.Nodes.NodeBase) As Boolean
            Dim TransmitObject As New Provider.Request
            TransmitObject.Parameters.Add("moveNodeList", moveNodeList.ToXmlString)
            TransmitObject.Parameters.Add("targetNode", targetNode.ToXmlString)

            Dim ReceivedObject As Provider.Response = WebServiceProvider.Execute(Enums.Job.NodeBase_CheckMixedObjectsMoveAllowed, TransmitObject)
            If ReceivedObject.ServerReturnedNull = True Then
                Return Nothing
            Else
                Return CBool(ReceivedObject.ToString)
            End If
        End Function

        ''' <summary>
        ''' Moves nodes to targetNode in two phases: documents whose MergeActionType is InsertOnly
        ''' or None are pulled out of moveNodeList, the remaining nodes go as one batch, and then
        ''' each pulled document is sent in its own request. For example, with [folder F, document
        ''' D1 (None), document D2 (InsertOnly)] the loop leaves moveNodeList as [F] and builds
        ''' mergeMoveList as [D2, D1], so three requests go out: F, then D2, then D1. True comes
        ''' back only when every checked reply parses as True.
        ''' </summary>
        Public Overrides Function MixedObjectsMove(ByVal moveNodeList As GartaNiaObjectList(Of Model.Nodes.NodeBase), ByVal targetNode As Model.Nodes.NodeBase, ByVal cultureName As String, ByVal emailGroupType As Enums.EmailGroupType) As Boolean
            Dim mergeMoveList As New GartaNiaObjectList(Of Model.Nodes.NodeBase)
            ' Walks from the end so that RemoveAt only shifts items already visited; walking
            ' forward would skip the node after each removed document.
            For i As Integer = moveNodeList.Count - 1 To 0 Step -1
                ' The CType to Document depends on this NodeType test, so a node of any other type
                ' is never cast.
                If moveNodeList(i).NodeType = Enums.NodeType.Document Then
                    Dim doc As Model.Nodes.Document = CType(moveNodeList(i), Model.Nodes.Document)
                    If doc.MergeActionType = Enums.ActionType.InsertOnly OrElse doc.MergeActionType = Enums.ActionType.None Then
                        mergeMoveList.Add(moveNodeList(i))
                        moveNodeList.RemoveAt(i)
                    End If
                End If
            Next

            ' The batch request goes out even when every node was set aside and moveNodeList is
            ' empty; in that case the Count test below ignores its reply.
            Dim TransmitObject As New Provider.Request
            TransmitObject.Parameters.Add("moveNodeList", moveNodeList.ToXmlString)
            TransmitObject.Parameters.Add("targetNode", targetNode.ToXmlString)
            TransmitObject.Parameters.Add("cultureName", cultureName)
            TransmitObject.Parameters.Add("emailGroupType", CInt(emailGroupType))

            Dim ReceivedObject As Provider.Response = WebServiceProvider.Execute(Enums.Job.NodeBase_MixedObjectsMove, TransmitObject)
            If moveNodeList.Count > 0 AndAlso Not ReplySucceeded(ReceivedObject) Then Return False

            'The web service add back the files which could not be moved on the Server back in.
            'but for outlook the operation should be "all or none"
            'therefour add all file which could be moved and remove file whioch could not be moved individually
            Dim templist As New GartaNiaObjectList(Of Model.Nodes.NodeBase)
            ' Sends each set-aside document alone: templist holds one node, is serialised, and is
            ' cleared after a good reply. The first failed reply returns False at once, so
            ' documents later in mergeMoveList are not sent, while the earlier moves have already
            ' been requested.
            For Each nodebase As Model.Nodes.NodeBase In mergeMoveList
                templist.Add(nodebase)
                TransmitObject = New Provider.Request
                TransmitObject.Parameters.Add("moveNodeList", templist.ToXmlString)
                TransmitObject.Parameters.Add("targetNode", targetNode.ToXmlString)
                TransmitObject.Parameters.Add("cultureName", cultureName)
                TransmitObject.Parameters.Add("emailGroupType", CInt(emailGroupType))
                ReceivedObject = WebServiceProvider.Execute(Enums.Job.NodeBase_MixedObjectsMove, TransmitObject)
                If Not ReplySucceeded(ReceivedObject) Then Return False
                templist.Clear()
            Next

            ' ReceivedObject holds the reply to the last request sent. That is the last
            ' single-document move when any documents were set aside, and the batch move
            ' otherwise. Earlier replies were checked as they came in.
            If ReceivedObject.ServerReturnedNull = True Then
                ' Return Nothing in a Boolean function yields False.
                Return Nothing
            Else
                ' An empty reply, or one beginning with <exception>, counts as failure before any
                ' parsing.
                If String.IsNullOrEmpty(ReceivedObject.ToString) OrElse ReceivedObject.ToString.StartsWith("<exception>") = True Then
                    Return False
                End If
                Dim ret As Boolean = False
                ' Boolean.TryParse accepts only the words True and False, ignoring case, so a
                ' reply of true returns True, False returns False, and text such as 1 returns
                ' False.
                If [Boolean].TryParse(ReceivedObject.ToString, ret) Then
                    Return ret
                Else
                    Return False
                End If
            End If
        End Function

        ''' <summary>
        ''' Judges one Execute reply: a null flag, empty text or text beginning with
        ''' &lt;exception&gt; fails, and otherwise the text must parse as a Boolean that is True.
        ''' For example, True gives True, FALSE gives False, and OK fails the parse and gives False.
        ''' </summary>
        Private Function ReplySucceeded(ByVal reply As Provider.Response) As Boolean
            If reply.ServerReturnedNull = True Then Return False
            Dim text As String = reply.ToString
            If String.IsNullOrEmpty(text) OrElse text.StartsWith("<exception>") = True Then Return False
            Dim ret As Boolean = False
            Return [Boolean].TryParse(text, ret) AndAlso ret
        End Function

        ''' <summary>
        ''' Sends id, nodeType and isShortcut as the LoadByIdAndType job and builds one node from
        ''' the reply's XML element; a null reply gives Nothing.
        ''' </summary>
        Public Overrides Function LoadByIdAndType(ByVal id As Integer, ByVal nodeType As Enums.NodeType, ByVal isShortcut As Boolean) As Model.Nodes.NodeBase
            Dim nodes As New GartaNiaObjectList(Of Model.Nodes.NodeBase)

            Dim TransmitObject As New Provider.Request
            TransmitObject.Parameters.Add("id", id)
            TransmitObject.Parameters.Add("nodeType", nodeType)
            TransmitObject.Parameters.Add("isShortcut", isShortcut)
            Dim ReceivedObject As Provider.Response = WebServiceProvider.Execute(Enums.Job.NodeBase_LoadByIdAndType, TransmitObject)
            If ReceivedObject.ServerReturnedNull = True Then
                Return Nothing
            Else
                Return Model.Nodes.NodeBase.FromXml(Provider, ReceivedObject.ToXmlElement)
            End If
        End Function

    End Class
End Namespace
