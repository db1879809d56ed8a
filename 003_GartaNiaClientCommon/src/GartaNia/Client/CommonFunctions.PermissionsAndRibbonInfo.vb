' Helpers of the client's (008) main window on the permission caches and the ribbon, written
' from their callers there (GartaNiaExplorer.PdfAndFormChecks/.EnabledChangedAndShowVersion/.LocateAndLoad/.ExternalPublish/.ExternalPublishWorkflow.vb, GartaNiaExplorer.QuickSearchLocate.vb).

Namespace Global.GartaNia.Client
    Partial Public NotInheritable Class CommonFunctions
        Private Shared ReadOnly _ExternalPublishSitePermissions As New Dictionary(Of Integer, ClientObjects.Permission)

        ''' <summary>What the debug trace of the ribbon lists below an item.</summary>
        Public Enum Debug_GetMainRibbonInfoContents
            RibbonButtons
            RibbonBars
        End Enum

        ''' <summary>The functions the current user may use on the external publish site siteId (loaded once per site).</summary>
        Public Shared Function ExternalPublishSitePermission(siteId As Integer) As ClientObjects.Permission
            Return GetPermission(_ExternalPublishSitePermissions, Global.GartaNia.Fundamentals.Enums.TableId.Node, siteId)
        End Function

        ''' <summary>
        ''' True when the current user may view every node of the path (OU, OU folder, file, file
        ''' folder, form folder, document); nodes of other types need no view permission.
        ''' </summary>
        Public Shared Function CheckPermissionsToViewNodeList(nodes As IEnumerable(Of Global.GartaNia.Fundamentals.Model.Nodes.NodeBase)) As Boolean
            If nodes Is Nothing Then Return False
            For Each node As Global.GartaNia.Fundamentals.Model.Nodes.NodeBase In nodes
                If node Is Nothing Then Continue For
                Dim allowed As Boolean = True
                Select Case node.NodeType
                    Case Global.GartaNia.Fundamentals.Enums.NodeType.OU
                        allowed = OuPermission(node.Id).HasPermission(Global.GartaNia.Fundamentals.Enums.Function.OU_View)
                    Case Global.GartaNia.Fundamentals.Enums.NodeType.OUFolder
                        allowed = OuFolderPermission(node.Id).HasPermission(Global.GartaNia.Fundamentals.Enums.Function.OUFolder_View)
                    Case Global.GartaNia.Fundamentals.Enums.NodeType.File
                        allowed = FilePermission(node.Id).HasPermission(Global.GartaNia.Fundamentals.Enums.Function.File_View)
                    Case Global.GartaNia.Fundamentals.Enums.NodeType.FileFolder
                        allowed = FileFolderPermission(node.Id).HasPermission(Global.GartaNia.Fundamentals.Enums.Function.File_ViewFolder)
                    Case Global.GartaNia.Fundamentals.Enums.NodeType.FormFolder
                        allowed = FormFolderPermission(node.Id).HasPermission(Global.GartaNia.Fundamentals.Enums.Function.FormFolder_View)
                    Case Global.GartaNia.Fundamentals.Enums.NodeType.Document
                        allowed = DocumentPermission(node.Id).HasPermission(Global.GartaNia.Fundamentals.Enums.Function.Document_View)
                End Select
                If Not allowed Then Return False
            Next
            Return True
        End Function

        ''' <summary>
        ''' Appends to sb one line per ribbon item (name, text, enabled/visible), indented by level,
        ''' then the items below it: the sub items of a button, or the items of a ribbon bar.
        ''' </summary>
        Public Shared Sub Debug_GetRibbonInfo(item As Object, level As Integer, sb As System.Text.StringBuilder, contents As Debug_GetMainRibbonInfoContents, parentItem As Object)
            If item Is Nothing OrElse sb Is Nothing Then Exit Sub
            Dim indent As New String(" "c, level * 2)
            Dim children As IEnumerable = Nothing
            If TypeOf item Is DevComponents.DotNetBar.BaseItem Then
                Dim baseItem As DevComponents.DotNetBar.BaseItem = DirectCast(item, DevComponents.DotNetBar.BaseItem)
                sb.AppendLine(String.Format("{0}{1} '{2}' e{3} v{4}{5}", indent, baseItem.Name, baseItem.Text, If(baseItem.Enabled, "+", "-"), If(baseItem.Visible, "+", "-"),
                                            If(parentItem Is Nothing, "", " in " & CStr(CallByName(parentItem, "Name", CallType.Get)))))
                If contents = Debug_GetMainRibbonInfoContents.RibbonButtons Then children = baseItem.SubItems
            ElseIf TypeOf item Is DevComponents.DotNetBar.RibbonBar Then
                Dim bar As DevComponents.DotNetBar.RibbonBar = DirectCast(item, DevComponents.DotNetBar.RibbonBar)
                sb.AppendLine(String.Format("{0}{1} '{2}' e{3} v{4}", indent, bar.Name, bar.Text, If(bar.Enabled, "+", "-"), If(bar.Visible, "+", "-")))
                children = bar.Items
            End If
            If children Is Nothing Then Exit Sub
            For Each child As Object In children
                Debug_GetRibbonInfo(child, level + 1, sb, Debug_GetMainRibbonInfoContents.RibbonButtons, item)
            Next
        End Sub
    End Class
End Namespace

Namespace Global.GartaNia.Client.Common
    Partial Public NotInheritable Class PermissionCashe
        ''' <summary>Whether the user has the function on every item of the list (tree or grid items).</summary>
        Public Shared Function HasPermission(items As IEnumerable, func As Global.GartaNia.Fundamentals.Enums.Function) As Boolean
            Return HasPermissionByOuItemList(items, func)
        End Function
    End Class
End Namespace
