' Builds navigation-tree nodes for the template tree and the user-defined ribbon menus, and
' defines typed wrappers over stored-procedure result sets. Template methods turn a path or a tree
' level into concrete node objects. Each ribbon-menu loader pairs a _DR method, which opens a
' connection and runs a stored procedure, with a wrapper that reads the rows and a FillProperties
' helper that copies each row onto a node. UserDefinedMenuNode_LoadTreeLevel sends a virtual
' parent id to the matching loader. The private wrapper classes resolve column ordinals by name,
' and their properties read the current row by those ordinals.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Nodes
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database

    Partial Public Class NodeBase
        Inherits Nodes.NodeBase

#Region " Private methods "

#Region " Templates "

        ''' <summary>
        ''' Returns the chain of template-tree nodes that PathElement.GetTreePath reports for the
        ''' given id, one node per path element, in the order that call yields them. The requested
        ''' nodeType is used in two ways: a normalised form goes to the query, and the original
        ''' value decides which folder class each folder element becomes.
        ''' </summary>
        Private Function Template_GetTreePath(ByVal id As Integer, ByVal nodeType As NodeType) As GartaNiaObjectList(Of Fundamentals.Model.Nodes.NodeBase)
            Dim result As New GartaNiaObjectList(Of Fundamentals.Model.Nodes.NodeBase)
            Dim _nodeType As NodeType
            ' Mail, report and phrase-library folders are queried as plain TemplateFolder, so
            ' GetTreePath gets the generic folder type. Example: a ReportFolder request queries
            ' with TemplateFolder, while nodeType keeps ReportFolder for the class choice below.
            If nodeType = NodeType.MailFolder OrElse nodeType = NodeType.ReportFolder OrElse nodeType = NodeType.PhraseLibraryFolder Then
                _nodeType = NodeType.TemplateFolder
            Else
                _nodeType = nodeType
            End If
            ' Only Template and TemplateFolder path elements are handled. Any other element type
            ' ends the whole call with an exception, and no partial list is returned.
            For Each pathItem As GartaNia.Fundamentals.Model.PathElement In Global.GartaNia.Fundamentals.Model.PathElement.GetTreePath(DatabaseProvider, id, _nodeType, TreeType.Template)
                Dim node As Fundamentals.Model.Nodes.NodeBase
                Select Case pathItem.Type
                    Case NodeType.Template
                        node = New Fundamentals.Model.Nodes.Document(DatabaseProvider)
                    Case NodeType.TemplateFolder
                        ' The folder class is chosen from the caller's original nodeType, not from
                        ' the path element. Every folder in one path therefore gets the same
                        ' class. Example: for a ReportFolder request, each TemplateFolder element
                        ' becomes a TemplateReportFolder if TemplateBase.IsReportFolderType
                        ' accepts that type.
                        If Fundamentals.Model.Nodes.TemplateBase.IsMailFolderType(nodeType) Then
                            node = New TemplateMailFolder(DatabaseProvider)
                        ElseIf Fundamentals.Model.Nodes.TemplateBase.IsReportFolderType(nodeType) Then
                            node = New TemplateReportFolder(DatabaseProvider)
                        ElseIf Fundamentals.Model.Nodes.TemplateBase.IsPhraseLibraryFolderType(nodeType) Then
                            node = New TemplatePhraseLibraryFolder(DatabaseProvider)
                        Else
                            node = New Model.Nodes.TemplateFolder(DatabaseProvider)
                        End If
                    ' Reached for any path element whose Type is neither Template nor
                    ' TemplateFolder.
                    Case Else
                        Throw New Exception("Not implemented type for Templates")
                End Select
                ' Only identity, name and parent links are copied from the path element. The node
                ' is not loaded any further, so other properties keep whatever the constructor
                ' set.
                node.Id = pathItem.Id
                node.Name = pathItem.Name
                node.Parent = pathItem.ParentId
                node.ParentNodeType = pathItem.ParentType
                node.ToolTip = ""
                ' Every node on the path is flagged as having children, the leaf Document
                ' included, so the tree shows an expander without querying for children.
                node.HasChildren = True
                result.Add(node)
            Next
            Return result
        End Function

        ''' <summary>
        ''' Picks how one level of the template location tree is loaded. The virtual Template root
        ''' gets the virtual level; every other parent is loaded as a template level with the given
        ''' permissions flag and tree type.
        ''' </summary>
        Private Function Template_CreateLocationTree(ByVal parentId As Integer, ByVal parentType As NodeType, ByVal loadType As LoadType, ByVal treeType As TreeType, ByVal skipPermissions As Boolean) As GartaNiaObjectList(Of Fundamentals.Model.Nodes.NodeBase)
            Dim result As New GartaNiaObjectList(Of Fundamentals.Model.Nodes.NodeBase)
            ' Both conditions must hold. A virtual parent whose id is not VirtualNodeType.Template
            ' falls through to Template_LoadTemplateLevel, as does a real node whose id happens to
            ' equal that value.
            If parentType = NodeType.Virtual AndAlso parentId = VirtualNodeType.Template Then
                result = Template_LoadVirtualLevel(loadType)
            Else
                ' treeType and skipPermissions reach only this branch; Template_LoadVirtualLevel
                ' gets loadType alone.
                result = Template_LoadTemplateLevel(parentId, parentType, loadType, skipPermissions, treeType)
            End If
            Return result
        End Function

#End Region

#Region " UserDefinedMenuNode "

#Region " ContactMenuNode "

        ''' <summary>
        ''' Loads the contact ribbon-menu roots as ContactMenuNode objects, each linked back to the
        ''' virtual parent. Returns Nothing when the parent is not the virtual ContactRibbonMenu
        ''' node. Returns an empty list when the stored procedure yields no rows.
        ''' </summary>
        Private Function ContactMenuNode_LoadTreeLevel(ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of Fundamentals.Model.Nodes.NodeBase)
            Dim dr As ContactMenuNodeTreeLevel = Nothing
            ' This guard duplicates the dispatch in UserDefinedMenuNode_LoadTreeLevel. A direct
            ' caller with any other parent gets Nothing, not an empty list, so callers must check
            ' for Nothing.
            If parentType = Enums.NodeType.Virtual AndAlso parentId = VirtualNodeType.ContactRibbonMenu Then
                Dim result As New GartaNiaObjectList(Of Fundamentals.Model.Nodes.NodeBase)
                Try
                    ' The raw reader from ContactMenuNodeTreeLevel_DR is wrapped so rows can be
                    ' read through named properties. If the _DR call throws, dr stays Nothing and
                    ' the Finally skips the close.
                    dr = New ContactMenuNodeTreeLevel(ContactMenuNodeTreeLevel_DR(parentId, parentType))
                    Do While dr.Read
                        Dim ObjectData As New ContactMenuNode(DatabaseProvider)
                        ContactMenuNode_FillProperties(ObjectData, dr)
                        ' The parent id and type are taken from the arguments, not from the row.
                        ' Every returned node therefore hangs directly under the virtual
                        ' contact-menu node.
                        ObjectData.Parent = parentId
                        ObjectData.ParentNodeType = parentType
                        result.Add(ObjectData)
                    Loop
                Finally
                    ' The Finally also runs when filling a node throws part way through the rows.
                    ' Without it the reader and its connection would stay open until collected.
                    If dr IsNot Nothing Then
                        dr.Close()
                    End If
                End Try
                Return result
            End If
            ' Reached only when the guard above fails; no database call has been made by then.
            Return Nothing
        End Function

        ''' <summary>
        ''' Copies one reader row onto a contact-menu node. Name is the resolved label text, not the
        ''' raw Title value.
        ''' </summary>
        Private Sub ContactMenuNode_FillProperties(ObjectData As Fundamentals.Model.Nodes.ContactMenuNode, dr As ContactMenuNodeTreeLevel)
            ' Title is passed through Label.GetLabel with the provider, so the node name comes
            ' from the label lookup, not from the column text itself.
            ObjectData.Name = Label.GetLabel(dr.Title, DatabaseProvider)
            ObjectData.Id = dr.MenuId
        End Sub

        ''' <summary>
        ''' Opens a new connection and runs Menu_GetContactMenuRoots with no parameters. The caller
        ''' owns the returned reader and must close it to release the connection.
        ''' </summary>
        Private Function ContactMenuNodeTreeLevel_DR(ByVal parentId As Integer, ByVal parentType As NodeType) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlComm As New SqlCommand("Menu_GetContactMenuRoots", cn)
            sqlComm.CommandType = CommandType.StoredProcedure
            ' The connection must be open before ExecuteReader; it is closed here only if
            ' ExecuteReader fails, because otherwise the returned reader still needs it.
            cn.Open()
            Try
                ' CommandBehavior.CloseConnection ties the connection to the reader, so the
                ' dr.Close in ContactMenuNode_LoadTreeLevel also closes this connection.
                Return sqlComm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                Throw
            End Try
        End Function

#End Region

#Region " DocumentMenuNode "

        ''' <summary>
        ''' Same flow as the contact loader, for the document ribbon menu. Returns Nothing unless
        ''' the parent is the virtual DocumentRibbonMenu node, and otherwise returns one
        ''' DocumentMenuNode per row, possibly none.
        ''' </summary>
        Private Function DocumentMenuNode_LoadTreeLevel(ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of Fundamentals.Model.Nodes.NodeBase)
            Dim dr As DocumentMenuNodeTreeLevel = Nothing
            ' Any other parent returns Nothing, not an empty list.
            If parentType = Enums.NodeType.Virtual AndAlso parentId = VirtualNodeType.DocumentRibbonMenu Then
                Dim result As New GartaNiaObjectList(Of Fundamentals.Model.Nodes.NodeBase)
                Try
                    dr = New DocumentMenuNodeTreeLevel(DocumentMenuNodeTreeLevel_DR(parentId, parentType))
                    Do While dr.Read
                        Dim ObjectData As New DocumentMenuNode(DatabaseProvider)
                        DocumentMenuNode_FillProperties(ObjectData, dr)
                        ' Every node is linked to the virtual document-menu parent passed in, not
                        ' to a parent read from the row.
                        ObjectData.Parent = parentId
                        ObjectData.ParentNodeType = parentType
                        result.Add(ObjectData)
                    Loop
                Finally
                    ' Closing the wrapper here releases the connection opened in
                    ' DocumentMenuNodeTreeLevel_DR.
                    If dr IsNot Nothing Then
                        dr.Close()
                    End If
                End Try
                Return result
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Copies one row onto a document-menu node. The name is resolved from Title through
        ''' Label.GetLabel.
        ''' </summary>
        Private Sub DocumentMenuNode_FillProperties(ObjectData As Fundamentals.Model.Nodes.DocumentMenuNode, dr As DocumentMenuNodeTreeLevel)
            ObjectData.Name = Label.GetLabel(dr.Title, DatabaseProvider)
            ObjectData.Id = dr.MenuId
        End Sub

        ''' <summary>
        ''' Runs Menu_GetDocumentMenuRoots on a new connection with no command parameters. The
        ''' reader is returned open and must be closed by the caller.
        ''' </summary>
        Private Function DocumentMenuNodeTreeLevel_DR(ByVal parentId As Integer, ByVal parentType As NodeType) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlComm As New SqlCommand("Menu_GetDocumentMenuRoots", cn)
            sqlComm.CommandType = CommandType.StoredProcedure
            cn.Open()
            Try
                ' Because of CloseConnection, closing the returned reader also closes cn, which no
                ' other code holds.
                Return sqlComm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                ' If ExecuteReader throws, no reader exists to close the connection, so it is
                ' closed here and the original exception is rethrown unchanged.
                cn.Close()
                Throw
            End Try
        End Function

#End Region

#Region " FileMenuNode "

        ''' <summary>
        ''' Same flow as the other ribbon loaders, for the file menu. Returns Nothing unless the
        ''' parent is the virtual FileRibbonMenu node, and otherwise returns one FileMenuNode per
        ''' row from Menu_GetFileMenuRoots.
        ''' </summary>
        Private Function FileMenuNode_LoadTreeLevel(ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of Fundamentals.Model.Nodes.NodeBase)
            Dim dr As FileMenuNodeTreeLevel = Nothing
            If parentType = Enums.NodeType.Virtual AndAlso parentId = VirtualNodeType.FileRibbonMenu Then
                Dim result As New GartaNiaObjectList(Of Fundamentals.Model.Nodes.NodeBase)
                Try
                    dr = New FileMenuNodeTreeLevel(FileMenuNodeTreeLevel_DR(parentId, parentType))
                    Do While dr.Read
                        Dim ObjectData As New FileMenuNode(DatabaseProvider)
                        FileMenuNode_FillProperties(ObjectData, dr)
                        ' Parent links come from the arguments, so every file-menu root sits
                        ' directly under the virtual file-menu node.
                        ObjectData.Parent = parentId
                        ObjectData.ParentNodeType = parentType
                        result.Add(ObjectData)
                    Loop
                Finally
                    ' Closing the wrapper here releases the connection opened in
                    ' FileMenuNodeTreeLevel_DR.
                    If dr IsNot Nothing Then
                        dr.Close()
                    End If
                End Try
                Return result
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Copies one row onto a file-menu node: a label-resolved name and the MenuId as the node
        ''' id.
        ''' </summary>
        Private Sub FileMenuNode_FillProperties(ObjectData As Fundamentals.Model.Nodes.FileMenuNode, dr As FileMenuNodeTreeLevel)
            ObjectData.Name = Label.GetLabel(dr.Title, DatabaseProvider)
            ObjectData.Id = dr.MenuId
        End Sub

        ''' <summary>
        ''' Opens a dedicated connection for Menu_GetFileMenuRoots. That connection lives until the
        ''' caller closes the returned reader.
        ''' </summary>
        Private Function FileMenuNodeTreeLevel_DR(ByVal parentId As Integer, ByVal parentType As NodeType) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlComm As New SqlCommand("Menu_GetFileMenuRoots", cn)
            sqlComm.CommandType = CommandType.StoredProcedure
            cn.Open()
            Try
                Return sqlComm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                ' Closes the connection only when ExecuteReader fails; on success it stays open
                ' for the reader.
                cn.Close()
                Throw
            End Try
        End Function

#End Region

#Region " GlobalMenuNode "

        ''' <summary>
        ''' Global ribbon-menu version of the loader pattern. Returns Nothing unless the parent is
        ''' the virtual GlobalRibbonMenu node, and otherwise returns one GlobalMenuNode per row from
        ''' Menu_GetGlobalMenuRoots.
        ''' </summary>
        Private Function GlobalMenuNode_LoadTreeLevel(ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of Fundamentals.Model.Nodes.NodeBase)
            Dim dr As GlobalMenuNodeTreeLevel = Nothing
            If parentType = Enums.NodeType.Virtual AndAlso parentId = VirtualNodeType.GlobalRibbonMenu Then
                Dim result As New GartaNiaObjectList(Of Fundamentals.Model.Nodes.NodeBase)
                Try
                    dr = New GlobalMenuNodeTreeLevel(GlobalMenuNodeTreeLevel_DR(parentId, parentType))
                    Do While dr.Read
                        Dim ObjectData As New GlobalMenuNode(DatabaseProvider)
                        GlobalMenuNode_FillProperties(ObjectData, dr)
                        ' Every global-menu root is attached to the virtual parent from the
                        ' arguments.
                        ObjectData.Parent = parentId
                        ObjectData.ParentNodeType = parentType
                        result.Add(ObjectData)
                    Loop
                Finally
                    ' Closing the wrapper here releases the connection opened in
                    ' GlobalMenuNodeTreeLevel_DR.
                    If dr IsNot Nothing Then
                        dr.Close()
                    End If
                End Try
                Return result
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Copies one row onto a global-menu node. Title goes through Label.GetLabel, and MenuId
        ''' becomes the node id.
        ''' </summary>
        Private Sub GlobalMenuNode_FillProperties(ObjectData As Fundamentals.Model.Nodes.GlobalMenuNode, dr As GlobalMenuNodeTreeLevel)
            ObjectData.Name = Label.GetLabel(dr.Title, DatabaseProvider)
            ObjectData.Id = dr.MenuId
        End Sub

        ''' <summary>
        ''' Runs Menu_GetGlobalMenuRoots on a new connection with no parameters. The returned reader
        ''' owns the connection through CloseConnection.
        ''' </summary>
        Private Function GlobalMenuNodeTreeLevel_DR(ByVal parentId As Integer, ByVal parentType As NodeType) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlComm As New SqlCommand("Menu_GetGlobalMenuRoots", cn)
            sqlComm.CommandType = CommandType.StoredProcedure
            cn.Open()
            Try
                Return sqlComm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                ' On failure to execute, the just-opened connection is closed so it does not leak,
                ' and the exception propagates.
                cn.Close()
                Throw
            End Try
        End Function

#End Region

        ''' <summary>
        ''' Entry point for one level of the user-defined menu tree. A virtual parent id selects
        ''' either one ribbon menu's roots from the database or the four virtual ribbon-menu roots.
        ''' A non-virtual parent yields an empty list.
        ''' </summary>
        Private Function UserDefinedMenuNode_LoadTreeLevel(ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of Fundamentals.Model.Nodes.NodeBase)
            Dim result As New GartaNiaObjectList(Of Fundamentals.Model.Nodes.NodeBase)
            ' For any non-virtual parentType the Select is skipped and the empty list created
            ' above is returned, not Nothing.
            If parentType = Enums.NodeType.Virtual Then
                ' The integer parent id is cast to VirtualNodeType to pick the branch. An id with
                ' no matching case reaches Case Else and throws.
                Select Case CType(parentId, VirtualNodeType)
                    Case VirtualNodeType.DocumentRibbonMenu
                        ' The four ribbon cases pass ids that already satisfy the guard in each
                        ' loader, so these calls return a list rather than Nothing.
                        result = DocumentMenuNode_LoadTreeLevel(parentId, parentType)
                    Case VirtualNodeType.FileRibbonMenu
                        result = FileMenuNode_LoadTreeLevel(parentId, parentType)
                    Case VirtualNodeType.ContactRibbonMenu
                        result = ContactMenuNode_LoadTreeLevel(parentId, parentType)
                    Case VirtualNodeType.GlobalRibbonMenu
                        result = GlobalMenuNode_LoadTreeLevel(parentId, parentType)
                    ' The top of the user-defined menu tree is built in code, with no stored
                    ' procedure. It holds exactly four virtual roots in the order global,
                    ' document, file, contact, and that order is the order the tree receives them.
                    Case VirtualNodeType.UserDefinedMenu
                        Dim globalRoot As VirtualNode = GlobalMenuNode.LoadTreeRoot(DatabaseProvider)
                        result.Add(globalRoot)
                        Dim documentRoot As VirtualNode = DocumentMenuNode.LoadTreeRoot(DatabaseProvider)
                        result.Add(documentRoot)
                        Dim fileRoot As VirtualNode = FileMenuNode.LoadTreeRoot(DatabaseProvider)
                        result.Add(fileRoot)
                        Dim contactRoot As VirtualNode = ContactMenuNode.LoadTreeRoot(DatabaseProvider)
                        result.Add(contactRoot)
                    ' The message shows the raw numeric parentId, since this id did not match any
                    ' handled VirtualNodeType member.
                    Case Else
                        Throw New Exception(String.Format("Unknown type of VirtualNodeType - {0}", parentId))
                End Select
            End If
            Return result
        End Function

#End Region

#End Region

#Region " Private classes "

        ''' <summary>
        ''' Typed reader over a result set with the columns TypeId, Name, OutlookType,
        ''' ShowOnCompany, ShowOnPerson, ShowOnUser and Locked. The property values come from the
        ''' current row of the wrapped reader.
        ''' </summary>
        Private Class AddressTypeNodeLoadTreeLevel
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' These fields hold column ordinals, not column values, so they are Integer even where
            ''' the matching property returns String or Boolean.
            ''' </summary>
            Private _TypeId As Integer
            Private _Name As Integer
            Private _OutlookType As Integer
            Private _ShowOnCompany As Integer
            Private _ShowOnPerson As Integer
            Private _ShowOnUser As Integer
            Private _Locked As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Looks up each column's position by name and stores it for the properties. The result
            ''' set must contain every named column, or the lookup fails.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _TypeId = GartaNiaDB.SQLDataReader.GetOrdinal("TypeId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _OutlookType = GartaNiaDB.SQLDataReader.GetOrdinal("OutlookType")
                _ShowOnCompany = GartaNiaDB.SQLDataReader.GetOrdinal("ShowOnCompany")
                _ShowOnPerson = GartaNiaDB.SQLDataReader.GetOrdinal("ShowOnPerson")
                _ShowOnUser = GartaNiaDB.SQLDataReader.GetOrdinal("ShowOnUser")
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
            End Sub

            ''' <summary>
            ''' Reads the current row's TypeId through GartaNiaDB.GetInteger at the cached ordinal.
            ''' It is valid only while the reader is on a row.
            ''' </summary>
            Public ReadOnly Property TypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TypeId)
                End Get
            End Property

            ''' <summary>
            ''' _Name is an ordinal; the string value is read from the current row at that position
            ''' through GartaNiaDB.GetString.
            ''' </summary>
            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property OutlookType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OutlookType)
                End Get
            End Property

            ''' <summary>
            ''' The three ShowOn flags and Locked are converted through GartaNiaDB.GetBoolean, not
            ''' read as integers.
            ''' </summary>
            Public ReadOnly Property ShowOnCompany() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ShowOnCompany)
                End Get
            End Property

            Public ReadOnly Property ShowOnPerson() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ShowOnPerson)
                End Get
            End Property

            Public ReadOnly Property ShowOnUser() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ShowOnUser)
                End Get
            End Property

            Public ReadOnly Property Locked() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Locked)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Typed reader over a result set with a Count and a FolderType column. Both values are
        ''' read from the current row as integers.
        ''' </summary>
        Private Class ArchiveFolderNodeLoadTreeLevel
            Inherits Provider.StoredProcedureWrapperBase

            Private _Count As Integer
            Private _FolderType As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves the two column ordinals by name. Missing either column makes this fail,
            ''' since nothing here falls back.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _Count = GartaNiaDB.SQLDataReader.GetOrdinal("Count")
                _FolderType = GartaNiaDB.SQLDataReader.GetOrdinal("FolderType")
            End Sub

            Public ReadOnly Property Count() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Count)
                End Get
            End Property

            ''' <summary>
            ''' FolderType is returned as a raw Integer; nothing here converts it to an enum.
            ''' </summary>
            Public ReadOnly Property FolderType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FolderType)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Typed reader over rows carrying separate DocumentCount and FileCount columns plus a
        ''' FolderType, each read as an integer from the current row.
        ''' </summary>
        Private Class AutomaticDiscardingArchiveFolderNodeLoadTreeLevel
            Inherits Provider.StoredProcedureWrapperBase

            Private _DocumentCount As Integer
            Private _FileCount As Integer
            Private _FolderType As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' All three ordinals are resolved by column name, so the columns may come in any order
            ''' in the result set.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _DocumentCount = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentCount")
                _FileCount = GartaNiaDB.SQLDataReader.GetOrdinal("FileCount")
                _FolderType = GartaNiaDB.SQLDataReader.GetOrdinal("FolderType")
            End Sub

            Public ReadOnly Property DocumentCount() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentCount)
                End Get
            End Property

            Public ReadOnly Property FileCount() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileCount)
                End Get
            End Property

            Public ReadOnly Property FolderType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FolderType)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Typed reader over rows describing single-level nodes by Id, Name, NodeType and
        ''' ParentOUId, read from the current row.
        ''' </summary>
        Private Class AutomaticFileCreationRootFolderSingleLevel
            Inherits Provider.StoredProcedureWrapperBase

            Private _Id As Integer
            Private _Name As Integer
            Private _NodeType As Integer
            Private _ParentOUId As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _Id = GartaNiaDB.SQLDataReader.GetOrdinal("Id")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _ParentOUId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentOUId")
            End Sub

            Public ReadOnly Property Id() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Id)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            ''' <summary>
            ''' NodeType is returned as a plain Integer. A caller that needs the NodeType enum has
            ''' to convert it.
            ''' </summary>
            Public ReadOnly Property NodeType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property

            Public ReadOnly Property ParentOUId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentOUId)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Typed reader over contact-type rows: description, design and profile ids, three menu
        ''' ids, icon ids, column-view ids and an ExportList flag. Each value comes from the current
        ''' row.
        ''' </summary>
        Private Class ContactTypeItemNodeTreeLevel
            Inherits Provider.StoredProcedureWrapperBase

            Private _ContactTypeId As Integer
            Private _Description As Integer
            Private _DesignId As Integer
            Private _ProfileId As Integer
            Private _PersonDesignId As Integer
            Private _ContextMenuId As Integer
            Private _PropertiesMenuId As Integer
            Private _RibbonMenuId As Integer
            Private _ExportList As Integer
            Private _ListIconId As Integer
            Private _CompanyIconId As Integer
            Private _PrimaryPersonIconId As Integer
            Private _PersonIconId As Integer
            Private _ColumnViewId As Integer
            Private _UserColumnViewId As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Fifteen ordinals are resolved by name. The result set must carry all fifteen columns
            ''' even if a caller reads only a few.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _ContactTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactTypeId")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _DesignId = GartaNiaDB.SQLDataReader.GetOrdinal("DesignId")
                _ProfileId = GartaNiaDB.SQLDataReader.GetOrdinal("ProfileId")
                _PersonDesignId = GartaNiaDB.SQLDataReader.GetOrdinal("PersonDesignId")
                _ContextMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("ContextMenuId")
                _PropertiesMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("PropertiesMenuId")
                _RibbonMenuId = GartaNiaDB.SQLDataReader.GetOrdinal("RibbonMenuId")
                _ExportList = GartaNiaDB.SQLDataReader.GetOrdinal("ExportList")
                _ListIconId = GartaNiaDB.SQLDataReader.GetOrdinal("ListIconId")
                _CompanyIconId = GartaNiaDB.SQLDataReader.GetOrdinal("CompanyIconId")
                _PrimaryPersonIconId = GartaNiaDB.SQLDataReader.GetOrdinal("PrimaryPersonIconId")
                _PersonIconId = GartaNiaDB.SQLDataReader.GetOrdinal("PersonIconId")
                _ColumnViewId = GartaNiaDB.SQLDataReader.GetOrdinal("ColumnViewId")
                _UserColumnViewId = GartaNiaDB.SQLDataReader.GetOrdinal("UserColumnViewId")
            End Sub

            Public ReadOnly Property ContactTypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContactTypeId)
                End Get
            End Property

            Public ReadOnly Property Description() As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property DesignId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DesignId)
                End Get
            End Property

            Public ReadOnly Property ProfileId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ProfileId)
                End Get
            End Property

            Public ReadOnly Property PersonDesignId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PersonDesignId)
                End Get
            End Property

            Public ReadOnly Property ContextMenuId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContextMenuId)
                End Get
            End Property

            Public ReadOnly Property PropertiesMenuId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PropertiesMenuId)
                End Get
            End Property

            Public ReadOnly Property RibbonMenuId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RibbonMenuId)
                End Get
            End Property

            ''' <summary>
            ''' ExportList is the only Boolean in this wrapper and is converted through
            ''' GartaNiaDB.GetBoolean; every other column here is read as Integer or String.
            ''' </summary>
            Public ReadOnly Property ExportList() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_ExportList)
                End Get
            End Property

            Public ReadOnly Property ListIconId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ListIconId)
                End Get
            End Property

            Public ReadOnly Property CompanyIconId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CompanyIconId)
                End Get
            End Property

            Public ReadOnly Property PrimaryPersonIconId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PrimaryPersonIconId)
                End Get
            End Property

            Public ReadOnly Property PersonIconId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PersonIconId)
                End Get
            End Property

            Public ReadOnly Property ColumnViewId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ColumnViewId)
                End Get
            End Property

            Public ReadOnly Property UserColumnViewId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_UserColumnViewId)
                End Get
            End Property

        End Class

        Partial Private Class LoadByContactTypeId
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Thirty-four column ordinals for a joined contact row. It covers contact identity and
            ''' names, one phone, one e-mail and one address with their type ids, company data,
            ''' audit columns, sync fields, the primary flag and a contact-person count.
            ''' </summary>
            Private _ContactId As Integer
            Private _TableId As Integer
            Private _DisplayName As Integer
            Private _FirstName As Integer
            Private _LastName As Integer
            Private _ParentContactId As Integer
            Private _PhoneId As Integer
            Private _PhoneNumber As Integer
            Private _PhoneTypeId As Integer
            Private _EmailAddressId As Integer
            Private _Email As Integer
            Private _EmailTypeId As Integer
            Private _AddressId As Integer
            Private _Street As Integer
            Private _ZipCode As Integer
            Private _City As Integer
            Private _Region As Integer
            Private _Country As Integer
            Private _AddressTypeId As Integer
            Private _CompanyName As Integer
            Private _UrlAddress As Integer
            Private _ContactTypeId As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _CreatedBy_Name As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _LastEditedBy_Name As Integer
            Private _CustomData As Integer
            Private _Account As Integer
            Private _SynchronizeSource As Integer
            Private _SynchronizeIdentifier As Integer
            Private _IsPrimary As Integer
            Private _ContactPersonsCount As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Every listed column must be present in the result set, because each ordinal is
            ''' resolved by name here whether or not a property reads it.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _ContactId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactId")
                _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
                _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
                _FirstName = GartaNiaDB.SQLDataReader.GetOrdinal("FirstName")
                _LastName = GartaNiaDB.SQLDataReader.GetOrdinal("LastName")
                _ParentContactId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentContactId")
                _PhoneId = GartaNiaDB.SQLDataReader.GetOrdinal("PhoneId")
                _PhoneNumber = GartaNiaDB.SQLDataReader.GetOrdinal("PhoneNumber")
                _PhoneTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("PhoneTypeId")
                _EmailAddressId = GartaNiaDB.SQLDataReader.GetOrdinal("EmailAddressId")
                _Email = GartaNiaDB.SQLDataReader.GetOrdinal("Email")
                _EmailTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("EmailTypeId")
                _AddressId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressId")
                _Street = GartaNiaDB.SQLDataReader.GetOrdinal("Street")
                _ZipCode = GartaNiaDB.SQLDataReader.GetOrdinal("ZipCode")
                _City = GartaNiaDB.SQLDataReader.GetOrdinal("City")
                _Region = GartaNiaDB.SQLDataReader.GetOrdinal("Region")
                _Country = GartaNiaDB.SQLDataReader.GetOrdinal("Country")
                _AddressTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("AddressTypeId")
                _CompanyName = GartaNiaDB.SQLDataReader.GetOrdinal("CompanyName")
                _UrlAddress = GartaNiaDB.SQLDataReader.GetOrdinal("UrlAddress")
                _ContactTypeId = GartaNiaDB.SQLDataReader.GetOrdinal("ContactTypeId")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _CustomData = GartaNiaDB.SQLDataReader.GetOrdinal("CustomData")
                _Account = GartaNiaDB.SQLDataReader.GetOrdinal("Account")
                _SynchronizeSource = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeSource")
                _SynchronizeIdentifier = GartaNiaDB.SQLDataReader.GetOrdinal("SynchronizeIdentifier")
                _IsPrimary = GartaNiaDB.SQLDataReader.GetOrdinal("IsPrimary")
                _ContactPersonsCount = GartaNiaDB.SQLDataReader.GetOrdinal("ContactPersonsCount")
            End Sub

            ''' <summary>
            ''' Reads the current row's ContactId. Because phone, e-mail and address columns share
            ''' the same row, one contact can come back on several rows.
            ''' </summary>
            Public ReadOnly Property ContactId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ContactId)
                End Get
            End Property

            Public ReadOnly Property TableId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_TableId)
                End Get
            End Property

            ''' <summary>
            ''' DisplayName, FirstName and LastName are read separately from the current row;
            ''' nothing here derives one from the others.
            ''' </summary>
            Public ReadOnly Property DisplayName() As String
                Get
                    Return GartaNiaDB.GetString(_DisplayName)
                End Get
            End Property

            Public ReadOnly Property FirstName() As String
                Get
                    Return GartaNiaDB.GetString(_FirstName)
                End Get
            End Property

            Public ReadOnly Property LastName() As String
                Get
                    Return GartaNiaDB.GetString(_LastName)
                End Get
            End Property

            Public ReadOnly Property ParentContactId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentContactId)
                End Get
            End Property

            Public ReadOnly Property PhoneId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PhoneId)
                End Get
            End Property

            Public ReadOnly Property PhoneNumber() As String
                Get
                    Return GartaNiaDB.GetString(_PhoneNumber)
                End Get
            End Property

            Public ReadOnly Property PhoneTypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PhoneTypeId)
                End Get
            End Property

            Public ReadOnly Property EmailAddressId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_EmailAddressId)
                End Get
            End Property

            Public ReadOnly Property Email() As String
                Get
                    Return GartaNiaDB.GetString(_Email)
                End Get
            End Property

            Public ReadOnly Property EmailTypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_EmailTypeId)
                End Get
            End Property

            Public ReadOnly Property AddressId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AddressId)
                End Get
            End Property

            ''' <summary>
            ''' Street, ZipCode, City, Region and Country are each read as strings from the same row
            ''' as the AddressId and AddressTypeId above.
            ''' </summary>
            Public ReadOnly Property Street() As String
                Get
                    Return GartaNiaDB.GetString(_Street)
                End Get
            End Property

            Public ReadOnly Property ZipCode() As String
                Get
                    Return GartaNiaDB.GetString(_ZipCode)
                End Get
            End Property

            Public ReadOnly Property City() As String
                Get
                    Return GartaNiaDB.GetString(_City)
                End Get
            End Property

            Public ReadOnly Property Region() As String
                Get
                    Return GartaNiaDB.GetString(_Region)
                End Get
            End Property

            Public ReadOnly Property Country() As String
                Get
                    Return GartaNiaDB.GetString(_Country)
                End Get
            End Property

            Public ReadOnly Property AddressTypeId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_AddressTypeId)
                End Get
            End Property

            ''' <summary>
            ''' CompanyName is read from the current row as a string through GartaNiaDB.GetString,
            ''' like the other text columns.
            ''' </summary>
            Public ReadOnly Property CompanyName() As String
                Get
                    Return GartaNiaDB.GetString(_CompanyName)
                End Get
            End Property

        End Class

#End Region

    End Class

End Namespace
