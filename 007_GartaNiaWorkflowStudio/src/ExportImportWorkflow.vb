' Exports a workflow and one of its versions to an XML file the user picks, and imports such files
' back as new workflow records. Export builds a WorkflowExportImport root with a
' WorkflowDescription child that holds the workflow, the version with its publish data cleared,
' and any version properties. Import handles every WorkflowDescription element in the file. For
' each one it rebuilds the workflow and version from XML, resets ids and the GUID, and may ask for
' a new name. It then saves the workflow, the version and the properties in that order, because
' each later step reads ids after the earlier save. ImportWorkflow keeps the element being
' imported in private fields, so ProcessWorkflow must run before the save methods for that
' element.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.StringHelperFunctions
Imports GartaNia.Client.Common.MyApplication
Imports GartaNia.Fundamentals.Label

Public Class SystemEventsSelectionAttributes
    Public Property Cancel As Boolean = False
End Class

''' <summary>
''' Wraps a WorkflowSystemEvent with editing flags. IsEnabled starts equal to isLoadedFromStorage,
''' so events read from storage start enabled and new ones start disabled. IsModified starts False.
''' </summary>
Public Class WseContainer
    Public ReadOnly Property Item As Fundamentals.Model.Workflow.WorkflowSystemEvent
    Public Property IsEnabled As Boolean
    Public Property IsModified As Boolean
    Public Property IsLoadedFromStorage As Boolean

    Public Sub New(wse As Fundamentals.Model.Workflow.WorkflowSystemEvent, isLoadedFromStorage As Boolean)
        Item = wse
        Me.IsLoadedFromStorage = isLoadedFromStorage
        IsEnabled = isLoadedFromStorage
    End Sub
End Class

Public Class ExportWorkflow
    Public Property ParentForm() As Form
    Private _Workflow As GartaNia.Fundamentals.Model.Workflow.Workflow
    Private _CurrentWorkflowVersion As Fundamentals.Model.Workflow.WorkflowVersion
    Sub New(parentForm As Form, workflow As GartaNia.Fundamentals.Model.Workflow.Workflow)
        Me.ParentForm = parentForm
        _Workflow = workflow
    End Sub

    ''' <summary>
    ''' Does nothing when no workflow was given. The whole XML document is built before the save
    ''' dialog opens, so cancelling the dialog writes no file.
    ''' </summary>
    Sub StartExport()

        If _Workflow Is Nothing Then
            Exit Sub
        End If

        ' Must run before the version is used below, because it fills _CurrentWorkflowVersion.
        LoadCurrentWorkflowVersion()

        Dim exportXmlDocument As New Xml.XmlDocument
        Dim workflowExportImportElement As Xml.XmlElement
        workflowExportImportElement = exportXmlDocument.CreateElement("WorkflowExportImport")
        exportXmlDocument.AppendChild(workflowExportImportElement)
        Dim workflowDescriptionElement As Xml.XmlElement
        workflowDescriptionElement = exportXmlDocument.CreateElement("WorkflowDescription")
        workflowExportImportElement.AppendChild(workflowDescriptionElement)

        _Workflow.ToXml(workflowDescriptionElement)

        ' Publish data is cleared on the loaded object before serializing, so the export carries
        ' no published file. The object is not saved here.
        _CurrentWorkflowVersion.Published = False
        _CurrentWorkflowVersion.PublishedFile = Nothing
        _CurrentWorkflowVersion.PublishedFileName = Nothing
        _CurrentWorkflowVersion.ToXml(workflowDescriptionElement)
        ' Properties are written only when there are some, under the "WorkflowProperties" tag that
        ' SaveCurrentWorkflowProperties reads on import.
        If _CurrentWorkflowVersion.WorkflowVersionProperties IsNot Nothing AndAlso _CurrentWorkflowVersion.WorkflowVersionProperties.Count > 0 Then
            _CurrentWorkflowVersion.WorkflowVersionProperties.ToXml(workflowDescriptionElement, "WorkflowProperties")
        End If

        Dim dialog As New SaveFileDialog
        dialog.Title = GetLabel("@Workflow_ExportWorkflow", My.MyApplication.Provider)
        With dialog
            ' The suggested name comes from the workflow name passed through FixFileName, plus
            ' ".xml".
            .FileName = _Workflow.Name.FixFileName() + ".xml"
            .DefaultExt = ".xml"
            .AddExtension = True
            .Filter = "(*.xml)|*.xml"
            .OverwritePrompt = True
            .SupportMultiDottedExtensions = True
            If dialog.ShowDialog() = DialogResult.OK Then
                Try
                    ' A failed save is reported with the exception message, parented to
                    ' ParentForm.
                    exportXmlDocument.Save(dialog.FileName)
                Catch ex As Exception
                    MsgBox(GetLabel("@Workflow_ExportFailed", My.MyApplication.Provider) + ex.Message, MsgBoxStyle.Exclamation, GetLabel("@Workflow_ExportWorkflow", My.MyApplication.Provider), ParentForm)
                End Try
            End If
        End With

    End Sub
    ''' <summary>
    ''' Uses the latest published version when one exists and otherwise falls back to the latest
    ''' version in any state.
    ''' </summary>
    Private Sub LoadCurrentWorkflowVersion()

        _CurrentWorkflowVersion = Fundamentals.Model.Workflow.WorkflowVersion.LoadLatestPublishedVersion(My.MyApplication.Provider, _Workflow.WorkflowId)
        If _CurrentWorkflowVersion Is Nothing Then
            _CurrentWorkflowVersion = Fundamentals.Model.Workflow.WorkflowVersion.LoadLatestVersion(My.MyApplication.Provider, _Workflow.WorkflowId)
        End If

    End Sub
End Class
Public Class ImportWorkflow
    Public Property ParentForm() As Form

    Private _OpenImportFileDialog As OpenFileDialog
    ''' <summary>
    ''' Created once and then reused, so ImportFileName always returns the file from the most recent
    ''' selection.
    ''' </summary>
    Private ReadOnly Property OpenImportFileDialog() As OpenFileDialog
        Get
            If _OpenImportFileDialog Is Nothing Then
                _OpenImportFileDialog = New OpenFileDialog
                With _OpenImportFileDialog
                    .CheckFileExists = True
                    .CheckPathExists = True
                    .Multiselect = False
                    .Filter = "Xml files (*.xml)|*.xml"
                    .Title = GetLabel("@Workflow_ImportWorkflow", My.MyApplication.Provider)
                End With
            End If
            Return _OpenImportFileDialog
        End Get
    End Property
    Public ReadOnly Property ImportFileName As String
        Get
            Return OpenImportFileDialog.FileName
        End Get
    End Property

    Private _ImportXmlDocument As Xml.XmlDocument
    ''' <summary>
    ''' Reset to Nothing only once a loaded file has WorkflowDescription elements, then set after
    ''' each successful save. It ends as the last workflow imported, or keeps the previous run's
    ''' value if the file fails to load.
    ''' </summary>
    Private _LastImportedWorkflow As GartaNia.Fundamentals.Model.Workflow.Workflow = Nothing

    Public ReadOnly Property LastImportedWorkflow As GartaNia.Fundamentals.Model.Workflow.Workflow
        Get
            Return _LastImportedWorkflow
        End Get
    End Property

    ''' <summary>
    ''' Class name taken from the imported version, which SaveCurrentWorkflowVersion replaces inside
    ''' the XOML text.
    ''' </summary>
    Private _CurrentOldClassName As String
    Private _CurrentWorkflowVersion As Fundamentals.Model.Workflow.WorkflowVersion
    Private _CurrentWorkflow As GartaNia.Fundamentals.Model.Workflow.Workflow

    Sub New(parentForm As Form)
        Me.ParentForm = parentForm
    End Sub

    Sub StartImport()


        If OpenImportFileDialog.ShowDialog() = DialogResult.OK Then
            Try
                _ImportXmlDocument = New Xml.XmlDocument
                _ImportXmlDocument.Load(ImportFileName)

                Dim workflowDescriptions As Xml.XmlNodeList = _ImportXmlDocument.GetElementsByTagName("WorkflowDescription")

                If workflowDescriptions IsNot Nothing AndAlso workflowDescriptions.Count > 0 Then
                    _LastImportedWorkflow = Nothing
                    ' Each element has its own Try. A failure shows the element's OuterXml and the
                    ' error, then moves on to the next element. GetElementsByTagName matches
                    ' descendants at any depth.
                    For Each workflowElement As Xml.XmlElement In workflowDescriptions
                        Try
                            ProcessWorkflow(workflowElement)

                            ' OK applies the typed name. Cancel skips only this element, so
                            ' nothing of it is saved. Any other result ends the whole import, and
                            ' elements saved earlier stay saved.
                            If _CurrentWorkflow.CheckName Then

                                Dim importWorkflowNewName As New ImportWorkflowNewName()
                                importWorkflowNewName.NewName = _CurrentWorkflow.Name
                                Select Case importWorkflowNewName.ShowDialog()
                                    Case DialogResult.OK
                                        _CurrentWorkflow.Name = importWorkflowNewName.NewName
                                    Case DialogResult.Cancel
                                        Continue For
                                    Case Else
                                        Exit Sub
                                End Select
                            End If

                            ' The workflow is saved first, because SaveCurrentWorkflowVersion
                            ' copies its WorkflowId onto the version.
                            _CurrentWorkflow.Save()

                            SaveCurrentWorkflowVersion(_CurrentWorkflow.IsNewWorkflow)

                            SaveCurrentWorkflowProperties(workflowElement)

                            _LastImportedWorkflow = _CurrentWorkflow
                        Catch ex As Exception
                            MsgBox(GetLabel("@Workflow_FailedImportWorkflow", My.MyApplication.Provider, workflowElement.OuterXml, ex.Message), MsgBoxStyle.Exclamation, GetLabel("@Workflow_ImportWorkflow", My.MyApplication.Provider))
                        End Try
                    Next
                Else
                    MsgBox(GetLabel("@Workflow_NotValidExportFileOrEmpty", My.MyApplication.Provider, OpenImportFileDialog.FileName), MsgBoxStyle.Exclamation, GetLabel("@Workflow_ImportWorkflow", My.MyApplication.Provider))
                End If
            Catch ex As Exception
                ' Reached when the file cannot be loaded as XML, among other failures outside the
                ' per-element handler.
                MsgBox(GetLabel("@Workflow_NotValidExportFile", My.MyApplication.Provider, OpenImportFileDialog.FileName), MsgBoxStyle.Exclamation, GetLabel("@Workflow_ImportWorkflow", My.MyApplication.Provider))
            End Try
        End If

    End Sub

    Private Sub ProcessWorkflow(workflowDescription As Xml.XmlElement)
        ' Only the first Workflow and the first WorkflowVersion descendant of this description are
        ' used.
        Dim workflowElement As Xml.XmlElement = CType(workflowDescription.GetElementsByTagName("Workflow")(0), Xml.XmlElement)
        Dim workflowVersionElement As Xml.XmlElement = CType(workflowDescription.GetElementsByTagName("WorkflowVersion")(0), Xml.XmlElement)

        _CurrentWorkflowVersion = Fundamentals.Model.Workflow.WorkflowVersion.FromXml(My.MyApplication.Provider, workflowVersionElement)
        _CurrentWorkflow = GartaNia.Fundamentals.Model.Workflow.Workflow.FromXml(My.MyApplication.Provider, workflowElement)
        _CurrentWorkflowVersion.Workflow = _CurrentWorkflow
        ' Captured straight after FromXml so it can later be swapped for whatever ClassName the
        ' version reports at save time.
        _CurrentOldClassName = _CurrentWorkflowVersion.ClassName
        ' Drops the id carried in the file and assigns a fresh GUID with its dashes replaced by
        ' underscores.
        _CurrentWorkflowVersion.Workflow.WorkflowId = 0
        _CurrentWorkflowVersion.Workflow.GUID = Guid.NewGuid().ToString().Replace("-", "_")

    End Sub
    Private Sub SaveCurrentWorkflowVersion(isNewWorkflow As Boolean)
        ' The version gets id 0 and version 0 and is unpublished. A new workflow also gets a
        ' generated published file name, for example "Workflow_" + a GUID with dashes + ".xaml".
        ' Otherwise the imported value is kept.
        _CurrentWorkflowVersion.WorkflowVersionId = 0
        _CurrentWorkflowVersion.WorkflowId = _CurrentWorkflowVersion.Workflow.WorkflowId
        _CurrentWorkflowVersion.Published = False
        _CurrentWorkflowVersion.PublishedFile = Nothing
        If isNewWorkflow Then
            _CurrentWorkflowVersion.PublishedFileName = "Workflow_" + Guid.NewGuid.ToString + ".xaml"
        End If
        _CurrentWorkflowVersion.Version = 0

        Dim s As New IO.MemoryStream(_CurrentWorkflowVersion.XomlFile)
        Dim xoml = New IO.StreamReader(s).ReadToEnd

        ' The XOML bytes go through a temporary file. They are written, read back as text, every
        ' occurrence of the old class name is replaced by the current one, and the result is read
        ' back as bytes. Finally deletes the temp file even when a step throws.
        Dim tmpfile As String = My.Computer.FileSystem.GetTempFileName()
        Try
            My.Computer.FileSystem.WriteAllBytes(tmpfile, _CurrentWorkflowVersion.XomlFile.ToArray(), False)
            Dim xomlText As String = My.Computer.FileSystem.ReadAllText(tmpfile)
            My.Computer.FileSystem.WriteAllText(tmpfile, xomlText.Replace(_CurrentOldClassName, _CurrentWorkflowVersion.ClassName), False)
            _CurrentWorkflowVersion.XomlFile = My.Computer.FileSystem.ReadAllBytes(tmpfile)
        Finally
            IO.File.Delete(tmpfile)
        End Try
        ' Saved after the XOML rewrite, so the stored file carries the updated class name.
        ' SaveCurrentWorkflowProperties then reads this version's WorkflowVersionId.
        _CurrentWorkflowVersion.Save()

    End Sub
    Private Sub SaveCurrentWorkflowProperties(workflowDescription As Xml.XmlElement)

        ' Reads the list from the same "WorkflowProperties" tag written on export. A missing or
        ' empty list saves nothing. Each property is attached to the new version id, and its own
        ' id is reset to 0 before saving.
        Dim workflowVersionPropertyCollection As GartaNiaObjectList(Of Fundamentals.Model.Workflow.WorkflowVersionProperty) = GartaNiaObjectList(Of Fundamentals.Model.Workflow.WorkflowVersionProperty).FromXml(My.MyApplication.Provider.WorkflowVersionProperty, workflowDescription, "WorkflowProperties")
        If workflowVersionPropertyCollection IsNot Nothing AndAlso workflowVersionPropertyCollection.Count > 0 Then
            For Each workflowVersionProperty As Fundamentals.Model.Workflow.WorkflowVersionProperty In workflowVersionPropertyCollection
                workflowVersionProperty.WorkflowVersionId = _CurrentWorkflowVersion.WorkflowVersionId
                workflowVersionProperty.WorkflowVersionPropertyId = 0
                workflowVersionProperty.Save()
            Next
        End If

    End Sub
    ''' <summary>
    ''' Inside ImportWorkflow, unqualified MsgBox calls resolve to this member, so every import
    ''' message is parented to ParentForm.
    ''' </summary>
    Protected Function MsgBox(prompt As Object, Optional buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional title As Object = Nothing) As MsgBoxResult
        Return GartaNia.Client.Common.MyApplication.MsgBox(prompt, buttons, title, ParentForm)
    End Function
End Class
