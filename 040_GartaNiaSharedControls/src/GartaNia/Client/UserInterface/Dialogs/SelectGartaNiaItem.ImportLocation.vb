' The location prompt of the client's performance tests (008): where the temporary documents of
' the tests are created.

Namespace Global.GartaNia.Client.UserInterface.Dialogs
    Partial Public NotInheritable Class SelectGartaNiaItem

        ''' <summary>What a location is chosen for.</summary>
        Public Enum LocationDialogMode
            ''' <summary>A location for documents: a file (case) or a file folder.</summary>
            Document
        End Enum

        ''' <summary>
        ''' Prompts for a location to import into (for Document: a file or a file folder), starting
        ''' at startNode; caption names the prompt (empty: "select location"). Nothing when
        ''' cancelled. This prompt's tree lists no documents and makes no new folders, so
        ''' showDocuments and allowNew change nothing; foldersOnly limits a Document location to
        ''' file folders.
        ''' </summary>
        Public Shared Function PromptForImportLocation(startNode As Fundamentals.Model.Nodes.NodeBase, mode As LocationDialogMode, caption As String,
                                                       showDocuments As Boolean, allowNew As Boolean, foldersOnly As Boolean) As Fundamentals.Model.Nodes.NodeBase
            Dim captionText As String = If(String.IsNullOrEmpty(caption), Fundamentals.Label.GetLabel("@General_SelectLocation"), caption)
            Select Case mode
                Case LocationDialogMode.Document
                    If foldersOnly Then
                        Return Global.GartaNia.Client.Forms.TreeOrganization.NodeSelectForm.Prompt(captionText, startNode, Fundamentals.Enums.NodeType.FileFolder)
                    End If
                    Return Global.GartaNia.Client.Forms.TreeOrganization.NodeSelectForm.Prompt(captionText, startNode, Fundamentals.Enums.NodeType.File, Fundamentals.Enums.NodeType.FileFolder)
            End Select
            Return Nothing
        End Function
    End Class
End Namespace
