' Looks up a workflow version by its published file name and, when one exists, writes its stored
' assembly bytes into the user-setting data folder under that name.
Imports System.IO
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Workflow
Public Class LoadWorkflow

    'this function loads a workflowversion and puts it on the local disk for loading
    Public Shared Sub LoadWorkflowAssemblyByPublishedFileName(ByVal name As String)
        Dim version As WorkflowVersion = WorkflowVersion.LoadByPublishedFileName(
            My.Application.Provider, name)

        If Not version Is Nothing Then
            RefreshWorkflowAssembly(version)
        End If
    End Sub

    <CLSCompliant(False)>
    Private Shared Sub RefreshWorkflowAssembly(ByVal version As WorkflowVersion)
        Trace.WriteLine(String.Format("Starting to load workflow '{0}'", version.PublishedFileName))
        ' An empty published name skips the write, yet both trace lines are still written.
        If Not String.IsNullOrEmpty(version.PublishedFileName) Then
            Dim targetFileName As String = Path.Combine(
                GartaNiaEnvironments.GetInstance().GetGartaNiaInstanceDataPath(GartaNiaDataFolder.UserSetting),
                version.PublishedFileName)

            ' An existing file is kept as it is, so a changed assembly under the same published
            ' name is not rewritten.
            If Not IO.File.Exists(targetFileName) Then
                My.Computer.FileSystem.WriteAllBytes(targetFileName, version.PublishedFile, False)
            End If
        End If
        Trace.WriteLine(String.Format("Workflow '{0}' loaded", version.PublishedFileName))

    End Sub
End Class
