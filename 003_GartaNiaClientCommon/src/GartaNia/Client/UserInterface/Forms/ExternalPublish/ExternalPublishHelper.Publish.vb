' Publishing, republishing and unpublishing on external sites as the client's (008) main window
' calls them (GartaNiaExplorer.ExternalPublish/.ExternalPublishWorkflow.vb): failures are logged and shown to the user.

Namespace Global.GartaNia.Client.UserInterface.Forms.ExternalPublish
    Partial Public NotInheritable Class ExternalPublishHelper

        ''' <summary>
        ''' Publishes every item (explorer rows: Id and Type, the node type) on site into the folder
        ''' node: an ExternalPublishNode, or a folder path typed in the folder dialog.
        ''' </summary>
        Public Shared Sub Publish(items As IEnumerable, site As Global.GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishSite, node As Object)
            Dim provider As Global.GartaNia.Fundamentals.Model.Provider = Global.GartaNia.Client.Common.MyApplication.Provider
            If items Is Nothing OrElse site Is Nothing OrElse node Is Nothing OrElse provider Is Nothing Then Return
            Dim targetNode As Global.GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishNode = TryCast(node, Global.GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishNode)
            If targetNode Is Nothing Then
                Dim path As String = CStr(node)
                targetNode = Global.GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishNode.Create(provider)
                targetNode.Name = path
                targetNode.Path = path
            End If
            For Each item As Object In items
                Try
                    Dim tableId As Global.GartaNia.Fundamentals.Enums.TableId = Global.GartaNia.Fundamentals.Enums.Convert.NodeTypeToTableId(CType(item.Type, Global.GartaNia.Fundamentals.Enums.NodeType), True)
                    Global.GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishedElement.Publish(provider, CInt(item.Id), tableId, site.ExternalPublishSiteId, targetNode, String.Empty)
                Catch ex As Exception
                    ShowFailure(provider, ex)
                End Try
            Next
        End Sub

        ''' <summary>Publishes the element's record again (its current version) where it is published.</summary>
        Public Shared Sub Republish(element As Global.GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishedElement)
            If element Is Nothing Then Return
            Try
                element.Republish(String.Empty)
            Catch ex As Exception
                ShowFailure(Global.GartaNia.Client.Common.MyApplication.Provider, ex)
            End Try
        End Sub

        ''' <summary>Removes the element from its external site.</summary>
        Public Shared Sub Unpublish(element As Global.GartaNia.Fundamentals.Model.ExternalPublish.ExternalPublishedElement)
            If element Is Nothing Then Return
            Try
                element.Unpublish()
            Catch ex As Exception
                ShowFailure(Global.GartaNia.Client.Common.MyApplication.Provider, ex)
            End Try
        End Sub

        Private Shared Sub ShowFailure(provider As Global.GartaNia.Fundamentals.Model.Provider, ex As Exception)
            If provider IsNot Nothing Then Global.GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(provider, ex, True)
            Global.GartaNia.Client.Common.MyApplication.MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Sub
    End Class
End Namespace
