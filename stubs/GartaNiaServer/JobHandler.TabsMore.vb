' Stands in for further jobs of the GartaNia application server behind the client's tabs: the workflows
' the share menu offers for publishing a selected document on an external site (those related to a
' site: WorkflowExternalSiteRelation records, each workflow with the kind of its relation), a desktop
' alert marked as shown (it is no longer among the user's desktop alerts), and whether a journal item is
' in use (records are filed under it: TaxonomySelection records), and the SID of a user's Windows account kept or
' cleared (the client's log-out clears it).
Partial Public Class JobHandler

    ''' <summary>
    ''' The jobs of RunJob's Select named in the header.
    ''' </summary>
    Private Function RunTabsMoreJob(ByVal name As String, ByVal p As Dictionary(Of String, String), ByVal caller As CallContext) As String
        Select Case name
            Case "Workflow_LoadForExternalPublish"
                Return ListAnswer(From relation In _Data.Records("WorkflowExternalSiteRelation")
                                  Join workflow In Workflows() On Attr(relation, "workflowId") Equals Attr(workflow, "workflowId")
                                  Select WithRelationType(workflow, Attr(relation, "type")))
            Case "AlertMarkDesktopAsViewed"
                Dim alert As XElement = _Data.FindRecord("AlertNotification", "alertId", Argument(p, "alertId"))
                If alert IsNot Nothing Then
                    alert.SetAttributeValue("desktopViewed", DateTime.UtcNow.ToString("u"))
                    _Data.Save()
                End If
                Return String.Empty
            Case "Taxonomy_InUse"
                Return _Data.Records("TaxonomySelection").Any(Function(s) Attr(s, "journalItemId") = Argument(p, "itemId")).ToString()
            Case "User_SaveSID"
                ' The client's log-out clears the Windows account's SID kept for the user.
                Dim user As XElement = _Data.FindUser("userId", Argument(p, "userId"))
                If user IsNot Nothing Then
                    user.SetAttributeValue("sid", Argument(p, "sid"))
                    _Data.Save()
                End If
                Return String.Empty
        End Select
        Return Nothing
    End Function

    Private Shared Function WithRelationType(ByVal workflow As XElement, ByVal relationType As String) As XElement
        Dim result As New XElement(workflow)
        result.SetAttributeValue("externalSiteRelationType", relationType)
        Return result
    End Function

End Class
