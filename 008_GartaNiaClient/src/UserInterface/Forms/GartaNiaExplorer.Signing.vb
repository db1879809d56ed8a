' Ties the signing explorer's ribbon buttons (abort, activities, reactivate or extend deadline) to
' the envelope selected in the signing grid, and runs an automatic file creation flow driven by
' command-line arguments. On the signing side, the lazily built filter view raises a search that
' refreshes the explorer list. SigningExplorer_CheckButtons then reads the selection through
' SigningGetSelectedEnvelope and recomputes which buttons are enabled, and each button handler
' calls it again when the list may be stale. On the file creation side, the Friend entry parses
' arguments and a private overload runs a chain of checks, where each failure appends a line to
' errorMsg and returns False. The last step runs a FileAction whose UserDefinedTag XML carries
' arguments in and results back out.
Imports System.Threading
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.SuperGrid
Imports GartaNia.Client.ActionModel
Imports GartaNia.Client.AUTHENTICATIONServices
Imports GartaNia.Client.Common
Imports GartaNia.Client.CommonFunctions
Imports GartaNia.Client.CONFIGSERVICESServices
Imports GartaNia.Client.Forms
Imports GartaNia.Client.IMPORTEXPORTServices
Imports GartaNia.Client.Label
Imports GartaNia.Client.UI.GartaniaTreeView
Imports GartaNia.Client.UserInterface
Imports GartaNia.Client.UserInterface.BaseClasses
Imports GartaNia.Client.UserInterface.Signing
Imports GartaNia.Client.WEBSERVICESServices
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Exceptions
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Logging
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Cache
Imports GartaNia.Fundamentals.Model.Configuration
Imports GartaNia.Fundamentals.Model.Domain
Imports GartaNia.Fundamentals.Model.File
Imports GartaNia.Fundamentals.Model.General
Imports GartaNia.Fundamentals.Model.Integration
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Nodes
Imports GartaNia.Fundamentals.Model.Search
Imports GartaNia.Fundamentals.Model.Signing
Imports GartaNia.Fundamentals.Model.Permissioning
Imports SigningEnums
Imports ErrorLevel = GartaNia.Fundamentals.Enums.ErrorLevel
Imports ActionDefinitionEntryPoint = GartaNia.Fundamentals.Model.Permission.ActionDefinitionEntryPoint
Imports BarcodeSearchDialog = GartaNia.Client.UserInterface.Signing.BarcodeSearchDialog

Namespace UserInterface.Forms
Partial Public Class GartaNiaExplorer
    Inherits FormBase
    Implements IMessageFilter
    Implements IHiddableForm
    Implements IHotKeysDefinable


#Region " Public Properties / Method "


#Region "Signing"

    ''' <summary>
    ''' Built on first Get: layout is set and the view is added to SigningPanel once. The setter
    ''' only swaps the backing field. Because that field is the source of the Handles clause below,
    ''' assigning a new view moves the SearchClicked subscription to it.
    ''' </summary>
    Public Property SigningFilterView() As FilterView
        Get
            If _SigningFilterView Is Nothing Then
                _SigningFilterView = New FilterView
                With _SigningFilterView
                    .AutoScroll = True
                    .AutoScrollMargin = New Size(10, 10)
                    .AutoSizeMode = Windows.Forms.AutoSizeMode.GrowAndShrink
                    .BackColor = System.Drawing.Color.Transparent
                    .Dock = System.Windows.Forms.DockStyle.Fill
                    .Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                    .Location = New System.Drawing.Point(3, 3)
                    .Name = "SigningFilterView"
                    .Size = New System.Drawing.Size(304, 398)
                    .TabIndex = 2
                    ' Removing before adding keeps SigningPanel from holding the same view twice.
                    If SigningPanel.Controls.Contains(_SigningFilterView) Then
                        SigningPanel.Controls.Remove(_SigningFilterView)
                    End If
                    SigningPanel.Controls.Add(_SigningFilterView)
                End With
            End If

            Return _SigningFilterView
        End Get
        Set(value As FilterView)
            _SigningFilterView = value
        End Set
    End Property
    ''' <summary>
    ''' A search clears the primary panel and rechecks the buttons before reloading, so buttons tied
    ''' to the old selection are recomputed first. The quick-search feature ad is then shown only
    ''' while the quick search box is visible, and closed otherwise.
    ''' </summary>
    Private Sub SigningFilterView_SearchClicked(ByVal sender As System.Object, ByVal e As EnvelopeExplorerRefreshArgs) Handles _SigningFilterView.SearchClicked
        If e.SearchQuery IsNot Nothing AndAlso SigningExplorerNew IsNot Nothing Then
            SigningExplorerNew.ClearPrimaryPanel()
            SigningExplorer_CheckButtons()
            SigningExplorerNew.RefreshList(e)
        End If

        ' Failures while showing or closing the feature ad are only logged, so a search is never
        ' interrupted by them.
        Try
            If SigningExplorerNew.EnvelopeSearchFilter1 IsNot Nothing AndAlso SigningExplorerNew.EnvelopeSearchFilter1.Visible AndAlso SigningExplorerNew.EnvelopeSearchFilter1.QuickSearchTextBoxX IsNot Nothing AndAlso SigningExplorerNew.EnvelopeSearchFilter1.QuickSearchTextBoxX.Visible Then
                MyApplication.ShowFeatureAd(Fundamentals.Model.Feature.FeatureEnum.QUICK_SEARCH, SigningExplorerNew.EnvelopeSearchFilter1.QuickSearchTextBoxX, Me)
            Else
                MyApplication.CloseFeatureAd()
            End If
        Catch ex As Exception
            LogException.LogFromClient(MyApplication.Provider, ex, True)
        End Try
    End Sub

    Private Sub SigningFunctionsHelpButtonItem_Click(sender As Object, e As EventArgs) Handles SigningFunctionsHelpButtonItem.Click
        ShowHelp(SigningFunctionsHelpButtonItem.HelpPath)
    End Sub

    ''' <summary>
    ''' Applies the same enable rules as SigningExplorer_CheckButtons, but to the envelope carried
    ''' by the event rather than one re-read from the grid. A Nothing argument means no selection,
    ''' so all three buttons are disabled.
    ''' </summary>
    Private Sub SigningExplorerNew_GridSelectionChanged(sender As Object, e As EnvelopeExplorerSelectionChangedArgs)
        If e Is Nothing Then
            SigningFunctionsAbortButtonItem.Enabled = False
            SigningFunctionsActivitiesButtonItem.Enabled = False
            SigningFunctionsReactivateButtonItem.Enabled = False
        Else
            Dim envelope As Envelope = Nothing
            envelope = e.Envelope
            ' Abort needs voiding to be allowed plus view permission on both the main document and
            ' its parent file. Activities needs only the two view permissions.
            SigningFunctionsAbortButtonItem.Enabled = envelope IsNot Nothing AndAlso SigningHelper.VoidEnvelope_IsAllowed(envelope) AndAlso envelope.MainDocumentHasPermissionDocumentView AndAlso envelope.MainDocumentParentFileHasPermissionFileView
            SigningFunctionsActivitiesButtonItem.Enabled = envelope IsNot Nothing AndAlso envelope.MainDocumentHasPermissionDocumentView AndAlso envelope.MainDocumentParentFileHasPermissionFileView
            SigningExplorer_CheckReactivateButton(envelope)
        End If
    End Sub

    Private Sub SigningExplorerNew_EnvelopeSearchFilterOnUpdateRequest()
        SigningExplorer_CheckButtons()
    End Sub

    ''' <summary>
    ''' Central recompute of the three envelope buttons from the grid's current selection. If no
    ''' envelope is selected, or the explorer is hidden or disabled, every button ends up disabled.
    ''' </summary>
    Private Sub SigningExplorer_CheckButtons()

        Dim envelope As Envelope = Nothing
        Dim selectedRow As GridRow = Nothing

        Try

            envelope = SigningGetSelectedEnvelope(selectedRow)

            SigningFunctionsAbortButtonItem.Enabled = envelope IsNot Nothing AndAlso SigningHelper.VoidEnvelope_IsAllowed(envelope) AndAlso envelope.MainDocumentHasPermissionDocumentView AndAlso envelope.MainDocumentParentFileHasPermissionFileView

            SigningFunctionsActivitiesButtonItem.Enabled = envelope IsNot Nothing AndAlso envelope.MainDocumentHasPermissionDocumentView AndAlso envelope.MainDocumentParentFileHasPermissionFileView

            SigningExplorer_CheckReactivateButton(envelope)

            Try
                ' Repaints the ribbon and pumps messages so the new enabled states show
                ' immediately. Errors here are swallowed on purpose, so the button states already
                ' set are kept.
                Me.Refresh()
                Application.DoEvents()
            Catch
                ' Exception in test with more monitor
            End Try

        Catch ex As Exception
            ' On any failure the buttons fall back to disabled, so no action is offered for an
            ' envelope whose state could not be read.
            SigningFunctionsAbortButtonItem.Enabled = False
            SigningFunctionsActivitiesButtonItem.Enabled = False
            SigningFunctionsReactivateButtonItem.Enabled = False
            LogException.LogFromClient(MyApplication.Provider, ex, True)
        End Try

    End Sub

    ''' <summary>
    ''' One ribbon button serves two roles, picked by status. The two branches need different Status
    ''' values, so at most one of them applies. Example: EXPIRED with SubStatus ABORTED gives
    ''' Reactivate; ACTIVATED gives Extend deadline; EXPIRED with any other SubStatus leaves the
    ''' button disabled.
    ''' </summary>
    Private Sub SigningExplorer_CheckReactivateButton(envelope As Envelope)
        ' Disabled first, so any status that matches neither branch leaves it off.
        SigningFunctionsReactivateButtonItem.Enabled = False
        If envelope IsNot Nothing AndAlso envelope.MainDocumentHasPermissionDocumentView AndAlso envelope.MainDocumentParentFileHasPermissionFileView Then
            If envelope.Status = EnvelopeStatus.EXPIRED AndAlso envelope.SubStatus = EnvelopeSubStatus.ABORTED Then
                SigningFunctionsReactivateButtonItem.Enabled = True
                SigningFunctionsReactivateButtonItem.Text = GetLabel("@Sign_Reactivate")
                SigningFunctionsReactivateButtonItem.Tooltip = SigningFunctionsReactivateButtonItem.Text
                SigningFunctionsReactivateButtonItem.ButtonDescription = GetLabel("@Sign_ReactivateEnvelope")
                SigningFunctionsReactivateButtonItem.Image = My.Resources.ReactivateSigning_32x32
                SigningFunctionsReactivateButtonItem.Stretch = True
                ' The panel is recalculated because the text and image just changed, which can
                ' change the button's size.
                RecalcRibbonPanel(SigningRibbonPanel, SigningMainRibbonBar, False, True, True)
            End If
            If envelope.Status = EnvelopeStatus.WAITING_FOR_SIGNATURE OrElse envelope.Status = EnvelopeStatus.ACTIVATED Then
                SigningFunctionsReactivateButtonItem.Enabled = True
                SigningFunctionsReactivateButtonItem.Text = GetLabel("@Sign_ExtendDeadlineLabel")
                SigningFunctionsReactivateButtonItem.Tooltip = SigningFunctionsReactivateButtonItem.Text
                SigningFunctionsReactivateButtonItem.ButtonDescription = GetLabel("@Sign_ExtendExpirationDate")
                SigningFunctionsReactivateButtonItem.Image = My.Resources.ExtendDeadline_32x32
                SigningFunctionsReactivateButtonItem.Stretch = True
                RecalcRibbonPanel(SigningRibbonPanel, SigningMainRibbonBar, False, True, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the reactivate or extend dialog for the selected envelope. On OK, the first grid cell
    ''' is rewritten from the envelope's StatusString.
    ''' </summary>
    Private Sub SigningFunctionsReactivateButtonItem_click(sender As Object, e As EventArgs) Handles SigningFunctionsReactivateButtonItem.Click

        Dim selectedRow As GridRow = Nothing
        Dim selectedEnvelope As Envelope = SigningGetSelectedEnvelope(selectedRow)

        If selectedEnvelope IsNot Nothing Then
            Using reactivateEnvelopeForm As New ReactivateEnvelopeDialog
            ' Taken before the dialog runs, so it reflects the status the user acted on. Only an
            ' expired envelope disables the button afterwards; an extended deadline leaves it
            ' usable again.
            Dim isAbort As Boolean = selectedEnvelope.Status = EnvelopeStatus.EXPIRED
            reactivateEnvelopeForm.Envelope = selectedEnvelope
            If reactivateEnvelopeForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                selectedRow.Cells.Item(0).Value = selectedEnvelope.StatusString
                If isAbort Then SigningFunctionsReactivateButtonItem.Enabled = False
            End If
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Before voiding, the envelope is reloaded from the signing server and its Status and
    ''' SubStatus are copied onto the grid's object. The void is then allowed only if the fresh copy
    ''' still permits it.
    ''' </summary>
    Private Sub SigningFunctionsAbortButtonItem_Click(sender As Object, e As EventArgs) Handles SigningFunctionsAbortButtonItem.Click

        Try
            Dim selectedRow As GridRow = Nothing
            Dim selectedEnvelope As Envelope = SigningGetSelectedEnvelope(selectedRow)
            If selectedEnvelope IsNot Nothing AndAlso SigningHelper.VoidEnvelope_IsAllowed(selectedEnvelope) AndAlso selectedRow IsNot Nothing Then

                Dim updatedEnvelope As Envelope

                updatedEnvelope = Nothing


                If updatedEnvelope Is Nothing Then
                    Try
                        ' A failed reload shows the error and leaves updatedEnvelope as Nothing,
                        ' which is handled below as a need to refresh.
                        updatedEnvelope = SigningHelper.SigningServer_LoadEnvelopeById(MyApplication.Provider, selectedEnvelope.EnvelopeId)
                    Catch ex As Exception
                        SigningHelper.ShowErrorMessage(ex, Me.ParentForm, False)
                    End Try
                End If

                Dim refreshEnvelopeList As Boolean = False
                Dim isAborted As Boolean = False

                If updatedEnvelope Is Nothing Then
                    refreshEnvelopeList = True
                Else
                    Dim statusChangedInTheMeantime As Boolean = False
                    ' A status that changed on the server since the grid loaded is copied locally
                    ' and flagged, both to refresh the buttons and to explain a refused void.
                    If selectedEnvelope.Status <> updatedEnvelope.Status Then
                        selectedEnvelope.Status = updatedEnvelope.Status
                        refreshEnvelopeList = True
                        statusChangedInTheMeantime = True
                    End If

                    If selectedEnvelope.SubStatus <> updatedEnvelope.SubStatus Then
                        selectedEnvelope.SubStatus = updatedEnvelope.SubStatus
                        refreshEnvelopeList = True
                        statusChangedInTheMeantime = True
                    End If

                    If SigningHelper.VoidEnvelope_IsAllowed(updatedEnvelope) Then

                        Dim formParentForm As Form = ControlsHelper.GetParentForm(Me)

                        ' VoidEnvelope receives isAborted and the row, so the grid row and the
                        ' flag reflect the outcome of the void.
                        EvelopeGridButtonControl.VoidEnvelope(selectedEnvelope, selectedRow, Me, isAborted)

                    Else
                        ' The status-change message appears only when voiding is now refused
                        ' because the server status differs. An envelope that was never voidable
                        ' passes silently.
                        If statusChangedInTheMeantime Then
                            Me.MsgBox(GetLabel("@Signing_EnvelopeStatusChange"), MsgBoxStyle.OkOnly, GetLabel("@general_gartania"), Nothing)
                        End If
                    End If
                End If


                ' Buttons are recomputed after a void or after any status sync, so they match the
                ' updated envelope.
                If isAborted Or refreshEnvelopeList Then
                    SigningExplorer_CheckButtons()
                End If
            End If

        Catch ex As Exception
            LogException.LogFromClient(MyApplication.Provider, ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the activity history of the selected envelope. The helper reports through
    ''' refreshEnvelopeList whether the buttons need recomputing afterwards.
    ''' </summary>
    Private Sub SigningFunctionsActivitiesButtonItem_Click(sender As Object, e As EventArgs) Handles SigningFunctionsActivitiesButtonItem.Click
        Try
            Dim selectedRow As GridRow = Nothing
            Dim selectedEnvelope As Envelope = SigningGetSelectedEnvelope(selectedRow)
            If selectedEnvelope IsNot Nothing Then
                Dim ex As SigningApiException = Nothing
                Dim refreshEnvelopeList As Boolean = False
                SigningHelper.Evnelope_ShowEnvelopeActivities(selectedEnvelope, SigningHelper.ConsumerOfMethod.UnclosedEnvelopes, ex, refreshEnvelopeList, Me)

                If refreshEnvelopeList Then
                    SigningExplorer_CheckButtons()
                End If
            End If
        Catch ex As Exception
            LogException.LogFromClient(MyApplication.Provider, ex, True)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the explorer's selected envelope and fills selectedRow, but only while the explorer
    ''' is visible and enabled. Otherwise it returns Nothing and leaves selectedRow as the caller
    ''' passed it. Errors are shown in a stop dialog rather than logged, and Nothing is returned.
    ''' </summary>
    Private Function SigningGetSelectedEnvelope(ByRef selectedRow As GridRow) As Envelope
        Dim selectedEnvelope As Envelope = Nothing
        Try
            If SigningExplorerNew IsNot Nothing AndAlso SigningExplorerNew.Visible AndAlso SigningExplorerNew.Enabled Then
                selectedEnvelope = SigningExplorerNew.GetSelectedEnvelope(selectedRow)
            End If
        Catch exception As Exception
            Dim msg As New ExceptionMessage(exception, ExceptionMessageDialogImage.Stop)
            msg.ShowDialog()
        End Try
        Return selectedEnvelope
    End Function

    Private Sub SigningDisableRibbonButtons()
        ' Disables the signing ribbon bar together with all its child items.
        Me.SetEnabledControlsWithChildren(Me.SigningMainRibbonBar, False, True, True, True)
    End Sub

    ''' <summary>
    ''' Enabling is not blanket: Help is switched on directly, and the envelope buttons get their
    ''' per-selection state from SigningExplorer_CheckButtons.
    ''' </summary>
    Private Sub SigningEnableRibbonButtons()
        SigningFunctionsHelpButtonItem.Enabled = True
        SigningExplorer_CheckButtons()
    End Sub

#End Region

    ''' <summary>
    ''' Entry point for automatic file creation from command-line strings. The user sees a message
    ''' only when creation fails and errorMsg holds more than whitespace. Messages start with
    ''' vbCrLf, so Trim is what makes the empty check work. An exception, for example while parsing
    ''' arguments, is shown with an empty message.
    ''' </summary>
    Friend Sub AutomaticFileCreation_CreateFile(commandLines As System.Collections.ObjectModel.ReadOnlyCollection(Of String))

        Try
            Dim errorMsg As String = String.Empty
            Dim configName As String = String.Empty
            Dim aFCCommandLineArguments As New ClientObjects.AutomaticFileCreation.CommandLineArgs(commandLines)

            Dim userMsg As String

            Dim result As Boolean = AutomaticFileCreation_CreateFile(errorMsg, aFCCommandLineArguments, configName)
            If Not result AndAlso Not String.IsNullOrEmpty(errorMsg.Trim()) Then
                userMsg = errorMsg
                AutomaticFileCreation_ShowException(Nothing, userMsg, "")
            End If
        Catch ex As Exception
            Dim userMsg As String = ""
            AutomaticFileCreation_ShowException(ex, userMsg, "")
        End Try

    End Sub

    ''' <summary>
    ''' Runs the checks in order: license, arguments, loading the setting by name, permission,
    ''' setting validation and file type permission, root folder, target node, and the case limit.
    ''' It then opens the create-file action. Each failed check appends a label to errorMsg and
    ''' returns False, leaving the message for the caller to show.
    ''' </summary>
    Private Function AutomaticFileCreation_CreateFile(ByRef errorMsg As String, aFCCommandLineArguments As ClientObjects.AutomaticFileCreation.CommandLineArgs, ByRef configName As String) As Boolean

        Dim result As Boolean = True

        If errorMsg Is Nothing Then errorMsg = String.Empty

        ' Despite its name this is a stack. The root folder is pushed first and the target node
        ' second, so the target is on top.
        Dim queue As New Stack(Of NodeBase)

        Dim account As String = String.Empty

        Try
            If Not My.Application.License.HasModule(License.LicenseType.GARTANIA_AUTOMATIC_FILE_CREATION) Then
                errorMsg = errorMsg & vbCrLf & GetLabel("@FileCreation_LicenseNotPresent")
                Return False
            End If

            ' Assigned before any check that could throw, so the catch below can name the setting
            ' in its error report.
            configName = aFCCommandLineArguments.ConfigName
            account = aFCCommandLineArguments.Account

            If Not AutomaticFileCreation_CheckCommandArguments(aFCCommandLineArguments, errorMsg) Then
                Return False
            End If

            ' Try load 
            Dim aFC As Fundamentals.Model.Integration.AutomaticFileCreation
            Try
                ' A load failure adds the exception text to errorMsg instead of propagating.
                aFC = Fundamentals.Model.Integration.AutomaticFileCreation.LoadByName(My.MyApplication.Provider, configName)
            Catch ex As Exception
                errorMsg = errorMsg & vbCrLf & ex.Message
                Return False
            End Try

            If aFC Is Nothing Then
                errorMsg = errorMsg & vbCrLf & GetLabel("@FileCreation_RequestedSettingNotPresent", configName)
                Return False
            End If

            If Not aFC.AfcHasPermission Then
                errorMsg = errorMsg & vbCrLf & GetLabel("@FileCreation_NoPermissionsToUseRequestedSetting", configName)
                Return False
            End If

            ' And rather than AndAlso, so both checks always run and both can add their messages.
            ' Example: an invalid setting that also lacks file type permission reports two lines.
            If Not (AutomaticFileCreation_ValidateAfc(errorMsg, aFC) And AutomaticFileCreation_CheckFileTypePermission(errorMsg, aFC)) Then
                Return False
            End If

            ' Find root folder
            Dim exceptionType = Fundamentals.Model.Integration.AutomaticFileCreation.ExceptionType.Undefined
            ' exceptionType is passed into the lookup. The generic root-not-found message is added
            ' only while it still reads Undefined, which avoids a second message for the same
            ' failure.
            Dim rootFolderNode As NodeBase = AutomaticFileCreation_GetRootFolderNode(errorMsg, aFC, exceptionType)
            If rootFolderNode Is Nothing Then
                If exceptionType = Fundamentals.Model.Integration.AutomaticFileCreation.ExceptionType.Undefined Then
                    errorMsg = errorMsg & vbCrLf & GetLabel("@General_RootFolderNotFound", aFC.PathToRootFolder)
                End If

                Return False
            Else
                queue.Push(rootFolderNode)
            End If

            ' The stored ArchiveStructure text is trimmed before conversion, so surrounding spaces
            ' do not change the chosen structure.
            Dim archiveStructureStruct As Fundamentals.Model.Integration.AutomaticFileCreation.ArchiveStructureType = Fundamentals.Model.Integration.AutomaticFileCreation.ArchiveStructConvertToEnum(aFC.ArchiveStructure.Trim)

            ' Find archive structure node 
            Dim parentId As Integer = 0
            Dim parentNodeType = Fundamentals.Enums.NodeType.Undefined

            ' FullStructure gets its parent id from finding or creating the archive hierarchy, and
            ' the file goes into an OU folder. ArchiveCabinetOnly uses the setting's own record
            ' and node type. Any other value leaves parentId at 0 and takes the failure branch
            ' below.
            Select Case archiveStructureStruct
                Case Fundamentals.Model.Integration.AutomaticFileCreation.ArchiveStructureType.FullStructure

                    parentId = AutomaticFileCreation_FindOrCreateArchiveStructureHierarchy(errorMsg, aFC)

                    ' File will be created in folder
                    parentNodeType = Fundamentals.Enums.NodeType.OUFolder

                Case Fundamentals.Model.Integration.AutomaticFileCreation.ArchiveStructureType.ArchiveCabinetOnly

                    parentId = aFC.RecordId
                    parentNodeType = aFC.NodeType

            End Select

            ' Node to create new file should be one OU, or one OUFolder
            If parentId <= 0 Then
                '   Try find the node - locally
                AutomaticFileCreation_TryLocateNode(queue, Nothing, errorMsg)
                ' The result is False whatever the local lookup finds. Any message for the user
                ' has to come through errorMsg.
                Return False
            End If

            ' Now we create file
            Dim lastOU_or_OUFolderNode As NodeBase = AutomaticFileCreation_GetOU_or_OUFolderNodeById(errorMsg, parentId, parentNodeType, exceptionType)
            ' As with the root folder, a generic message is added only when exceptionType is still
            ' Undefined.
            If lastOU_or_OUFolderNode Is Nothing Then
                If exceptionType = Fundamentals.Model.Integration.AutomaticFileCreation.ExceptionType.Undefined Then
                    errorMsg = errorMsg & vbCrLf & GetLabel("@General_ArchiveCabinetNotFound", parentId.ToString)
                End If

                Return False
            End If

            ' Check cases limit
            ' Check if create file in archive cabinet level
            If archiveStructureStruct = Fundamentals.Model.Integration.AutomaticFileCreation.ArchiveStructureType.ArchiveCabinetOnly Then
                ' The case limit applies only when files go straight into an archive cabinet,
                ' because FullStructure files land in folders below it.
                Dim numCases As Integer = GetFileCountByParent(My.MyApplication.Provider, lastOU_or_OUFolderNode.Id, lastOU_or_OUFolderNode.NodeType)

                Dim casesLimit As Integer = 1000

                ' A debug file can override the default limit with an integer read from it. If no
                ' value is read, 1000 stays.
                If Debug_CheckExistsDebugFile("DEBUG_116263.txt") Then
                    Dim val As Integer? = DebugGetFirstLineFromDebugFileInteger(116263)
                    If val.HasValue Then
                        casesLimit = val.Value
                    End If
                End If

                ' The check uses >=, so the limit is the largest allowed count. Example with the
                ' default: 999 existing cases pass, 1000 fail.
                If numCases >= casesLimit Then
                    If exceptionType = Fundamentals.Model.Integration.AutomaticFileCreation.ExceptionType.Undefined Then
                        errorMsg = errorMsg & vbCrLf & GetLabel("@General_CasesEWxceededLimit", casesLimit.ToString)
                    End If
                    Return False
                End If
            End If

            queue.Push(lastOU_or_OUFolderNode)

            Dim tree As GartaNia.Client.UI.GartaniaTreeView.OU = Nothing
            ' The explorer's OU tree goes to the action when one exists, and stays Nothing
            ' otherwise.
            If My.Application.GartaNiaExplorer.OUTree IsNot Nothing Then
                tree = My.Application.GartaNiaExplorer.OUTree
            End If

            ' Now show create file form
            Dim createFileArguments As New ClientObjects.AutomaticFileCreation.CreateFileArgs
            ' FileId starts at 0. The action writes the created file's id back into the XML it
            ' returns.
            With createFileArguments
                .FileTypeId = aFC.FileTypeId
                .MetaFieldId = aFC.MetaFieldId
                .FileId = 0
                .Account = account
            End With
            Dim newFileId As Integer = -1
            ' Any dialog result other than OK, including Cancel, counts as failure. On Cancel,
            ' errorMsg may already hold the validation messages added by the overload.
            If AutomaticFileCreation_CreateFile(errorMsg, lastOU_or_OUFolderNode, tree, createFileArguments, newFileId) <> Windows.Forms.DialogResult.OK Then
                Return False
            End If

        Catch ex As Exception
            ' The exception is shown here and errorMsg is cleared. That makes the caller's
            ' non-empty check skip, so the user gets only one report.
            AutomaticFileCreation_ShowException(ex, errorMsg, configName)
            errorMsg = String.Empty
            result = False
        End Try

        Return result

    End Function

    ''' <summary>
    ''' Builds a FileAction for the target node and serialises the arguments into UserDefinedTag
    ''' before running it. The action returns its results through that same tag, which is parsed
    ''' back into the ByRef createFileArguments. The caller therefore sees the action's version,
    ''' which may be Nothing.
    ''' </summary>
    Private Function AutomaticFileCreation_CreateFile(ByRef errorMsg As String, lastOU_or_OUFolderNode As NodeBase, tree As GartaNia.Client.UI.GartaniaTreeView.OU, ByRef createFileArguments As ClientObjects.AutomaticFileCreation.CreateFileArgs, ByRef newFileId As Integer) As DialogResult

        Dim newFileAction = New FileAction()

        newFileAction.Job = Job.AUTOMATIC_FILE_CREATION
        newFileAction.Id = lastOU_or_OUFolderNode.Id
        newFileAction.Type = lastOU_or_OUFolderNode.NodeType
        newFileAction.ParentId = lastOU_or_OUFolderNode.Parent
        newFileAction.Tree = tree
        newFileAction.OpenerType = ActionModel.Action.OpenerType.GartaNiaExplorer
        newFileAction.ParentType = lastOU_or_OUFolderNode.NodeType
        newFileAction.Name = lastOU_or_OUFolderNode.Name
        ' The tag carries arguments into the action and results back out, so it has to be set
        ' before Execute.
        newFileAction.UserDefinedTag = createFileArguments.ToXML()
        newFileAction.ActionId = 0
        Me.ActivateSharedPropertyForm = True

        Dim result As DialogResult = newFileAction.Execute()

        createFileArguments = Nothing

        createFileArguments = ClientObjects.AutomaticFileCreation.CreateFileArgs.FromXML(newFileAction.UserDefinedTag)

        If Not createFileArguments Is Nothing Then
            newFileId = createFileArguments.FileId
            ' Validation results are decoded only on Cancel and only when a result was recorded.
            ' The value is a bit set, and each bit appends its own line. Example: a value with
            ' both the account-missing and contact-picker-only bits adds two messages.
            If result = Windows.Forms.DialogResult.Cancel Then
                If Not (createFileArguments.ResultValidation = ClientObjects.AutomaticFileCreation.NewFileArgs.ResultValidation.Undefined) Then
                    createFileArguments = Nothing
                    createFileArguments = ClientObjects.AutomaticFileCreation.CreateFileArgs.FromXML(newFileAction.UserDefinedTag)
                    Dim validation As ClientObjects.AutomaticFileCreation.NewFileArgs.ResultValidation = createFileArguments.ResultValidation
                    If (validation And ClientObjects.AutomaticFileCreation.NewFileArgs.ResultValidation.ContactWithSpecifiedAccountDoesNotExist) > 0 Then
                        errorMsg = errorMsg & vbCrLf & GetLabel("@General_ContactWithSpecifiedAccountDoesNotExist", createFileArguments.Account.ToString())
                    End If
                    If (validation And ClientObjects.AutomaticFileCreation.NewFileArgs.ResultValidation.ContactPickerFieldDoesNotExist) > 0 Then
                        errorMsg = errorMsg & vbCrLf & GetLabel("@FileCreating_ContactPickerFieldDoesNotExist", createFileArguments.MetaFieldId.ToString())
                    End If
                    If (validation And ClientObjects.AutomaticFileCreation.NewFileArgs.ResultValidation.OnlyContactPickerType) > 0 Then
                        errorMsg = errorMsg & vbCrLf & GetLabel("@FileCretion_OnlyContactPickerType")
                    End If
                End If
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' A failed argument check always returns False, but only an empty ConfigName adds a message.
    ''' Other invalid arguments fail with nothing added here, so the entry point may show no message
    ''' at all.
    ''' </summary>
    Private Function AutomaticFileCreation_CheckCommandArguments(aFCCommandLineArguments As ClientObjects.AutomaticFileCreation.CommandLineArgs, ByRef errorMsg As String) As Boolean

        Dim result As Boolean = True

        If Not aFCCommandLineArguments.IsValidArguments() Then

            If String.IsNullOrEmpty(aFCCommandLineArguments.ConfigName.Trim()) Then
                errorMsg = errorMsg & vbCrLf & GetLabel("@FileCreation_IncorrectArgument", "ConfigName")
                result = False
            End If

            result = False
        End If

        Return result
    End Function

#End Region

End Class
End Namespace
