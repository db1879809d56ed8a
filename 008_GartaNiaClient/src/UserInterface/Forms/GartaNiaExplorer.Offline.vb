' The main window's take-offline, synchronise, update-offline and both-ways buttons (their ribbon
' group, GartaNiaExplorer.InitializeComponentPart9.Designer.vb), which no code handled: each runs its job on the file
' selected in the tree through the action GartaNiaExplorer.MailList.vb's GetActionBaseForSynchronize gives
' for it, filled by SetActionBaseProperties, as the global synchronisation button does.
Namespace UserInterface.Forms
    Partial Public Class GartaNiaExplorer

        ''' <summary>The four buttons run the actions of SyncronizeAction in their order (Syncrhonize = 0 ... TakeOffline = 3).</summary>
        Private Sub SynchronizeButtonItems_Click(sender As Object, e As EventArgs) Handles SynchronizeButtonItem.Click, UpdateOfflineButtonItem.Click, BothSidedButtonItem.Click, TakeOfflineButtonItem.Click
            Dim buttons As Object() = {SynchronizeButtonItem, UpdateOfflineButtonItem, BothSidedButtonItem, TakeOfflineButtonItem}
            SynchronizeSelectedNode(CType(Array.IndexOf(buttons, sender), CommonEnums.SyncronizeAction))
        End Sub

        ''' <summary>
        ''' Runs the job of syncAction on the file (case) selected in the tree (the helper reads it as
        ''' FileDirectory), then refreshes the view; other nodes have none here.
        ''' </summary>
        Private Sub SynchronizeSelectedNode(syncAction As CommonEnums.SyncronizeAction)
            Dim node As Fundamentals.Model.Nodes.NodeBase = If(OUTree.SelectedNode Is Nothing, Nothing, TryCast(OUTree.SelectedNode.Tag, Fundamentals.Model.Nodes.NodeBase))
            If node Is Nothing OrElse node.NodeType <> CommonEnums.NodeType.File Then Exit Sub
            ' The file's jobs in the same order.
            Dim jobs As CommonEnums.Job() = {CommonEnums.Job.File_Synchronize, CommonEnums.Job.File_UpdateOffline, CommonEnums.Job.File_SyncBoth, CommonEnums.Job.File_TakeOffline}
            Dim actionBase As ActionModel.ActionBase = GetActionBaseForSynchronize(CommonEnums.NodeType.FileDirectory, syncAction)
            SetActionBaseProperties(actionBase, node)
            actionBase.Tree = OUTree
            actionBase.Explorer = OUTreeExplorer
            actionBase.OpenerType = ActionModel.Action.OpenerType.Tree
            actionBase.Job = jobs(syncAction)
            Dim action = New ActionModel.Action(actionBase)
            action.Execute()
            RefreshButtonItem_Click(Nothing, Nothing)
        End Sub

    End Class
End Namespace
