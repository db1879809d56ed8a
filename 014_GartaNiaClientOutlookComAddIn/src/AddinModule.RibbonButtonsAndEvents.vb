' Works out the visibility, captions, images and enabled state of the add-in's ribbon controls in
' the Office hosts, and keeps per-document bookkeeping as documents are activated and closed. Each
' PropertyChanging handler calls DefineRibbonButtonsVisibility, which takes the active document's
' lowercased path, records it in OpenedFiles, matches it against CheckedOutDocuments and, for
' read-only files, registers a read-mode version entry through AddCurrentVersionByPath. The
' handler then returns the one flag it needs, and AssertButtonsByCSVDocument disables controls for
' CSV workbooks in Excel. Window-activate handlers send REFRESH_RIBBON_MESSAGE, and before-close
' handlers set DocumentPathBeingClosed and remove that path from the read-mode versions and
' OpenedFiles. Every handler returns early while Engine.Provider is Nothing.
Imports System.Runtime.InteropServices
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.UsageLists
Imports AddinExpress.MSO
Imports Microsoft.Office
Imports Microsoft.Office.Interop
Imports GartaNia.Client.UserInterface.DocumentSignature
Imports AddinExpress.XL
Imports GartaNia.Client.UserInterface.OneDrive

Partial Public Class AddinModule
	Inherits ADXAddinModule

#Region "Fields"

#End Region

#Region "ADXRibbonTab and ADXRibbonTab Components"
#Region "GartaNiaAdxRibbonTab, if there is not any tab for GartaNia this tab is created."
#End Region

#Region "GartaNiaReadAdxRibbonTab, if there is not any tab for GartaNia this tab is created."
#End Region

#Region "GartaNiaReadAdxRibbonGroup."
#End Region

#Region "GartaNiaAppointmentAdxRibbonTab, if there is not any tab for GartaNia this tab is created."
#End Region

#Region "SwitchToEditModeAdxRibbonButton"
#End Region

#Region "FinishEditingAdxRibbonMenu"
#End Region

#Region "SaveAsPDFAdxRibbonButton"
#End Region

#Region " ImageList_32x32 "
#End Region

#End Region

#Region "Private functions"

	''' <summary>
	''' Sets the save button of the active document before the checked-out list is consulted: a
	''' read-only document offers to save a copy in GartaNia, any other document to save it, with
	''' the save image. A checked-out match found afterwards changes caption and image again.
	''' </summary>
	Private Sub DefineRibbonButtons(isReadOnly As Boolean, documentPath As String)
		Track("DefineRibbonButtons " & documentPath & " read-only: " & isReadOnly.ToString())
		If isReadOnly Then
			SaveToDNButton.Caption = Label.GetLabel("@General_SaveCopyinGartaNia")
		Else
			SaveToDNButton.Caption = Label.GetLabel("@outlookwizard_saveingartania")
		End If
		SaveToDNButton.Image = 1
	End Sub

	''' <summary>
	''' Computes every ribbon flag in one pass and hands them back through ByRef arguments, so each
	''' property handler calls it and reads only its own flag. Without a provider it returns before
	''' touching the arguments, and the callers' False defaults stay. An exception is logged and
	''' swallowed, which leaves the flags as they were set up to that point.
	''' </summary>
	Private Sub DefineRibbonButtonsVisibility(Context As Object, ByRef FinisheditingVisible As Boolean, ByRef SwitchToEditVisible As Boolean, ByRef SaveInGartaniaVisible As Boolean, ByRef IsTemplateDocumentEditing As Boolean, ByRef IsAgendaDocumentEditing As Boolean, ByRef SigningVisible As Boolean, ByRef IsReadOnlyFile As Boolean)
		If Engine.Provider Is Nothing Then
			Return
		End If

		Try
			FinisheditingVisible = False
			SwitchToEditVisible = False
			' Save starts visible. Only a checked-out match, the edit-URL test or the read-only
			' checks below turn it off, so an unrelated local file still offers saving.
			SaveInGartaniaVisible = True
			IsTemplateDocumentEditing = False
			IsAgendaDocumentEditing = False
			Dim agenda As Boolean = False
			SigningVisible = False
			Dim isReadOnly As Boolean = False
			' Lowercasing makes OpenedFiles and the path comparisons below case-insensitive.
			' RemovePathFromOpenedFiles lowercases in the same way, so close handlers find these
			' entries.
			Dim activePath As String = GetSourcePath(Context, isReadOnly).ToLower()
			IsReadOnlyFile = isReadOnly

			' An empty path returns with the defaults: save visible, every other flag False, and
			' IsReadOnlyFile already set.
			If String.IsNullOrEmpty(activePath) Then
				Return
			End If

			' The list is created on first use. NeedRefreshMruCashe is raised only when a path is
			' seen for the first time, so repeated ribbon queries for the same document do not
			' raise it again.
			If OpenedFiles Is Nothing Then
				OpenedFiles = New List(Of String)()
				OpenedFiles.Add(activePath)
				NeedRefreshMruCashe = True

			ElseIf Not OpenedFiles.Contains(activePath) Then
				OpenedFiles.Add(activePath)
				NeedRefreshMruCashe = True
			End If

			Dim checkedOutList As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of MostRecentlyUsedBaseItem) = CheckedOutDocuments

			If checkedOutList IsNot Nothing Then
				For Each item As MostRecentlyUsedDocument In checkedOutList
					' Agenda items (AgendaItemId > 0) and CSV templates are tested first. A path
					' match ends the loop with IsAgendaDocumentEditing set, but agenda becomes
					' True only for a CSV template. A non-CSV agenda document therefore does not
					' take the early return below and goes on to the read-only checks.
					If item.AgendaItemId > 0 OrElse (item.DocumentType = DocumentType.CsvTemplateDocument) Then
						If CheckOutPathConverter.IsPathesToTheSameDocument(item.CheckOutPath, activePath) Then
							IsAgendaDocumentEditing = True
							agenda = (item.DocumentType = DocumentType.CsvTemplateDocument)
							Exit For
						End If
					End If
					' Any other path match ends the loop with finish editing shown and save
					' hidden. A DOTX entry with FileId -1 counts as a template being edited and
					' also asks IsSigningAllowed whether signing may show.
					If CheckOutPathConverter.IsPathesToTheSameDocument(item.CheckOutPath, activePath) Then
						SwitchToEditVisible = False
						If item.FileId = -1 AndAlso item.DocumentType = DocumentType.DotxDocument Then
							IsTemplateDocumentEditing = True
							SigningVisible = IsSigningAllowed(Context)
							FinisheditingVisible = True
							SaveInGartaniaVisible = False
						Else
							SaveInGartaniaVisible = False
							FinisheditingVisible = True
						End If
						Exit For
					End If
					' This test runs only for items that did not match, so it needs a non-empty
					' checked-out list. With no list, or an empty one, an http(s) path containing
					' "/editdocument/" keeps save visible.
					If activePath.Contains("/editdocument/") Then   ' don't sure about this condition
						If activePath.StartsWith("http://") OrElse activePath.StartsWith("https://") Then
							SaveInGartaniaVisible = False
							Exit For
						End If
					End If
				Next
			End If

			' Template or CSV-template editing stops here, so the read-only handling below cannot
			' change their flags.
			If IsTemplateDocumentEditing OrElse agenda Then
				Return
			End If

			' Finish editing takes priority over the other two buttons.
			If FinisheditingVisible Then
				SwitchToEditVisible = False
				SaveInGartaniaVisible = False
				Return
			End If

			' Switch to Edit is only offered for a read-only file that was opened from
			' GartaNia, has an OpenXML or basic editable extension, and is not a read of an
			' existing document.
			If isReadOnly Then
				'need to check path and set buttons visibility
				Dim Extension As String = System.IO.Path.GetExtension(activePath)
				' Switch to Edit requires an editable type: the extension must belong to the
				' OpenXML group or to the basic editable types. For example, a read-only ".docx"
				' can qualify, but a ".pdf" can't.
				Dim IsEditable As Boolean = Fundamentals.Model.DocumentExtension.IsExtensionInGroup(Extension.ToLower(), Fundamentals.Model.DocumentExtension.ExtensionGroup.OpenXML) OrElse
											Fundamentals.Model.DocumentExtension.IsExtensionInGroup(Extension.ToLower(), Fundamentals.Model.DocumentExtension.ExtensionGroup.BasicEditableTypes)
				Dim documentId As Integer = 0
				Dim readExistDocument As Boolean = False
				' documentId is later used as the document id for the read-mode
				' version entry.
				Dim fromGartaNia As Boolean = InteropInstance.IsDocumentOpenedFromGartania(HostType, documentId, readExistDocument, True)
				' All three conditions must hold. A read-only .docx that was opened from the
				' server and is not a read of an existing document shows the button; with
				' readExistDocument True, it stays hidden.
				SwitchToEditVisible = IsEditable AndAlso fromGartaNia AndAlso (Not readExistDocument)

				If SwitchToEditVisible Then
					' Records the document's latest server version under documentId, so the
					' read-mode entry tracks this path until RemoveVersionByPath drops it on
					' close.
					AddCurrentVersionByPath(documentId, activePath)
				End If

				' This sets the caption on SaveToDNButton itself, whatever flag the calling
				' handler goes on to return.
				SaveToDNButton.Caption = Label.GetLabel("@General_SaveCopyinGartaNia")

				If IsEditable Then
					' This is a second query with the last argument False. If it reports the
					' file as not opened from GartaNia, the save-copy button is hidden.
					If fromGartaNia AndAlso Not InteropInstance.IsDocumentOpenedFromGartania(HostType, documentId, readExistDocument, False) Then
						SaveInGartaniaVisible = False
					End If
				End If
			Else
				SwitchToEditVisible = False
			End If

		Catch ex As Exception
			' The provider is checked again before logging, because logging goes through it.
			If Engine.Provider IsNot Nothing Then
				Fundamentals.Model.Log.LogException.LogFromOutlook(Engine.Provider, ex.ToString(), True)
			End If
		End Try
	End Sub

	''' <summary>
	''' Keeps one DocumentVersionByPath per documentId in GartaniaReadModeDocuments. A zero id or an
	''' empty path does nothing. An existing entry with the same path is left alone with no server
	''' call. An existing entry with a different path gets the new path and a reloaded version. An
	''' unknown id is loaded from the server and then added.
	''' </summary>
	Private Sub AddCurrentVersionByPath(documentId As Integer, activePath As String)
		If documentId <> 0 AndAlso Not String.IsNullOrEmpty(activePath) Then
			If InteropInstance.GartaniaReadModeDocuments.ContainsKey(documentId) Then
				Dim docVersion As DocumentVersionByPath = InteropInstance.GartaniaReadModeDocuments(documentId)
				If activePath <> docVersion.Path Then
					docVersion.Path = activePath

					' The server call runs on a clone of Engine.Provider. Only the clone is
					' disposed in Finally, even when LoadLatest throws.
					Dim _provider As GartaNia.Fundamentals.Model.Providers.WebService.Provider = DirectCast(Engine.Provider.Clone(), GartaNia.Fundamentals.Model.Providers.WebService.Provider)
					Try
						' The path is assigned before the load. If LoadLatest throws, the entry
						' keeps the new path with its previous version, and the exception reaches
						' the caller.
						docVersion.Version = _provider.DocumentVersion.LoadLatest(documentId).Version
					Finally
						If _provider IsNot Nothing Then
							_provider.Dispose()
						End If
					End Try

					_provider = Nothing

					Return
				End If
			Else
				Dim _provider As GartaNia.Fundamentals.Model.Providers.WebService.Provider = DirectCast(Engine.Provider.Clone(), GartaNia.Fundamentals.Model.Providers.WebService.Provider)
				Dim latestVersion As String
				Try
					latestVersion = _provider.DocumentVersion.LoadLatest(documentId).Version
				Finally
					If _provider IsNot Nothing Then
						_provider.Dispose()
					End If
				End Try

				_provider = Nothing

				' The entry is added only after the load succeeds. A failed LoadLatest adds
				' nothing and propagates to DefineRibbonButtonsVisibility, which logs it.
				InteropInstance.GartaniaReadModeDocuments.Add(documentId, New DocumentVersionByPath(activePath, latestVersion))
			End If
		End If
	End Sub

	''' <summary>
	''' Removes the first entry whose path matches, then stops. Stopping right after Remove
	''' keeps the index loop from running over a changed dictionary. The given path is lowercased
	''' to match the stored form before the comparison.
	''' </summary>
	Private Sub RemoveVersionByPath(path As String)
		If Not String.IsNullOrEmpty(path) Then
			For i As Integer = 0 To InteropInstance.GartaniaReadModeDocuments.Count - 1
				Dim itm As KeyValuePair(Of Integer, DocumentVersionByPath) = InteropInstance.GartaniaReadModeDocuments.ElementAt(i)

				' Stored paths came from the already lowercased activePath. This comparison does
				' not trim, unlike RemovePathFromOpenedFiles, so surrounding spaces in path
				' prevent a match.
				If itm.Value.Path = path.ToLower() Then
					InteropInstance.GartaniaReadModeDocuments.Remove(itm.Key)
					Return
				End If

			Next

		End If
	End Sub

	''' <summary>
	''' Normalizes with Trim and ToLower before matching. RemoveAll drops every equal entry, so
	''' duplicates would go too.
	''' </summary>
	Private Sub RemovePathFromOpenedFiles(path As String)
		If Not String.IsNullOrEmpty(path) Then
			path = path.Trim().ToLower()

			If OpenedFiles.Contains(path) Then
				OpenedFiles.RemoveAll(Function(item As String) item = path)
			End If

		End If
	End Sub

#End Region

#Region "Add-in Express"


	''' <summary>
	''' Chooses the built-in tab and position for the add-in's controls before the ribbon is built.
	''' Excel, Word, PowerPoint and Visio place the read group before the clipboard group on Home.
	''' Project uses the Task tab before GroupTaskViewSimple. Outlook maps the three tabs to read,
	''' new-mail and appointment inspectors with a regular-size save button. Exceptions are only
	''' traced, and the ribbon is built with whatever values were already set.
	''' </summary>
	Private Sub AddinModule_OnRibbonBeforeCreate(sender As Object, ribbonId As String) Handles Me.OnRibbonBeforeCreate

		Track("AddinModule_OnRibbonBeforeCreate - START")

		Try

			If HostApplicationType = ADXOfficeHostApp.ohaExcel Then
				GartaNiaReadAdxRibbonTab.IdMso = "TabHome"
				GartaNiaReadAdxRibbonGroup.InsertBeforeIdMso = "GroupClipboard"
				SaveToDNButton.Size = ADXRibbonXControlSize.Large

			ElseIf HostApplicationType = ADXOfficeHostApp.ohaWord Then
				GartaNiaReadAdxRibbonTab.IdMso = "TabHome"
				GartaNiaReadAdxRibbonGroup.InsertBeforeIdMso = "GroupClipboard"
				SaveToDNButton.Size = ADXRibbonXControlSize.Large

			ElseIf HostApplicationType = ADXOfficeHostApp.ohaPowerPoint Then
				GartaNiaReadAdxRibbonTab.IdMso = "TabHome"
				GartaNiaReadAdxRibbonGroup.InsertBeforeIdMso = "GroupClipboard"
				SaveToDNButton.Size = ADXRibbonXControlSize.Large

			ElseIf HostApplicationType = ADXOfficeHostApp.ohaVisio Then
				GartaNiaReadAdxRibbonTab.IdMso = "TabHome"
				GartaNiaReadAdxRibbonGroup.InsertBeforeIdMso = "GroupClipboard"
				SaveToDNButton.Size = ADXRibbonXControlSize.Large

			ElseIf HostApplicationType = ADXOfficeHostApp.ohaProject Then
				GartaNiaReadAdxRibbonTab.IdMso = "TabTask"
				SaveToDNButton.Size = ADXRibbonXControlSize.Large
				GartaNiaReadAdxRibbonGroup.InsertBeforeIdMso = "GroupTaskViewSimple"

			ElseIf HostApplicationType = ADXOfficeHostApp.ohaOutlook Then
				GartaNiaReadAdxRibbonTab.IdMso = "TabReadMessage"
				GartaNiaAdxRibbonTab.IdMso = "TabNewMailMessage"
				GartaNiaAppointmentAdxRibbonTab.IdMso = "TabAppointment"
				SaveToDNButton.Size = ADXRibbonXControlSize.Regular

			End If

		Catch ex As Exception
			Track("AddinModule_OnRibbonBeforeCreate - EXCEPTION: " & ex.ToString())

		End Try
		Track("AddinModule_OnRibbonBeforeCreate - END")
	End Sub

	''' <summary>
	''' Word close: records the closing path, possibly starts a check-in or signing form, then drops
	''' the path from the read-mode versions and OpenedFiles.
	''' </summary>
	Private Sub adxWordEvents_DocumentBeforeClose(sender As Object, e As ADXHostBeforeActionEventArgs) Handles adxWordEvents.DocumentBeforeClose
		Try
			If Engine.Provider Is Nothing Then Return
			Dim document As Word.Document = DirectCast(e.HostObject, Word.Document)

			If document IsNot Nothing Then
				Dim path As String = document.FullName
				' DocumentPathBeingClosed is shared state. When the host object is Nothing, the
				' previous value stays and is used for the checks and removals below.
				DocumentPathBeingClosed = path
			End If

			If FinishEditingMode = 0 Then
				Dim path As String = DocumentPathBeingClosed
				If InteropInstance IsNot Nothing AndAlso Not String.IsNullOrEmpty(path) AndAlso InteropInstance.OpenedDocuments.ContainsKey(path.ToLower()) Then
					' With FinishEditingMode 0, only a saved document that is tracked in
					' OpenedDocuments starts the check-in dialog. An unsaved one closes without
					' it.
					If document.Saved Then
						VerifyShowingCheckinDialog()
					End If
				End If
			End If

			If FinishEditingMode = 4 OrElse FinishEditingMode = 7 OrElse FinishEditingMode = 6 Then
				Dim path As String = DocumentPathBeingClosed
				If InteropInstance IsNot Nothing AndAlso Not String.IsNullOrEmpty(path) AndAlso InteropInstance.OpenedDocuments.ContainsKey(path.ToLower()) Then
					' The freshly created Document is only a placeholder. ContainsKey was checked,
					' so TryGetValue replaces it with the stored instance, and ReadOnlyExtension
					' is set on the tracked document.
					Dim doc As Fundamentals.Model.Document = Fundamentals.Model.Document.Create(Engine.Provider)
					InteropInstance.OpenedDocuments.TryGetValue(path.ToLower(), doc)
					doc.ReadOnlyExtension = True
					VerifyShowingSigningForm()
				End If
			End If


			' These removals run for every FinishEditingMode, after any form has been started.
			RemoveVersionByPath(DocumentPathBeingClosed)
			RemovePathFromOpenedFiles(DocumentPathBeingClosed)
		Catch ex As Exception
			If Engine.Provider IsNot Nothing Then
				Fundamentals.Model.Log.LogException.LogFromOutlook(Engine.Provider, ex.ToString(), True)
			End If
		Finally
			' Finally also runs on the early Return above, so Logout is called on every Word
			' close while an instance exists.
			If InteropInstance IsNot Nothing Then
				InteropInstance.Logout()
			End If
		End Try
	End Sub

	Private Sub adxWordEvents_WindowActivate(sender As Object, hostObj As Object, window As Object) Handles adxWordEvents.WindowActivate

		' Each activation of a Word window sends the refresh message while a provider exists, so
		' the ribbon state follows the newly active document.
		If Engine.Provider Is Nothing Then Return
		SendMessage(REFRESH_RIBBON_MESSAGE)
	End Sub

	''' <summary>
	''' Starts the check-in dialog only when GetCurrentDocument finds a current document. It runs on
	''' a new STA thread, which is the apartment Windows Forms needs, and the close event does not
	''' wait for it.
	''' </summary>
	Private Sub VerifyShowingCheckinDialog()
		Dim isReadOnly As Boolean = False
		Dim test As MostRecentlyUsedDocument = GetCurrentDocument(Nothing, isReadOnly)

		If Not (test Is Nothing) Then
			Dim threadForm = New System.Threading.Thread(AddressOf ShowCheckinDialogDirectlyFromAddin)
			threadForm.SetApartmentState(System.Threading.ApartmentState.STA)
			threadForm.Start()
			Return
		End If
	End Sub

	''' <summary>
	''' Same pattern as VerifyShowingCheckinDialog, but it starts the signing form instead.
	''' </summary>
	Private Sub VerifyShowingSigningForm()
		Dim isReadOnly As Boolean = False
		Dim test As MostRecentlyUsedDocument = GetCurrentDocument(Nothing, isReadOnly)

		If Not (test Is Nothing) Then
			Dim threadForm = New System.Threading.Thread(AddressOf ShowSigningFormDirectlyFromAddin)
			threadForm.SetApartmentState(System.Threading.ApartmentState.STA)
			threadForm.Start()
			Return
		End If
	End Sub

	Private Sub adxExcelEvents_WindowActivate(sender As Object, hostObj As Object) Handles adxExcelEvents.WorkbookActivate
		' The thread culture follows Excel's UI language while the refresh message is sent,
		' and is restored afterwards, also on the early return.
		Dim excelCulture As New System.Globalization.CultureInfo(ExcelApp.LanguageSettings.LanguageID(Office.MsoAppLanguageID.msoLanguageIDUI))
		Dim cultureOfThread As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture

		System.Threading.Thread.CurrentThread.CurrentCulture = excelCulture
		Try
			If Engine.Provider Is Nothing Then Return
			SendMessage(REFRESH_RIBBON_MESSAGE)
		Finally
			System.Threading.Thread.CurrentThread.CurrentCulture = cultureOfThread
		End Try
	End Sub

#Region "FinishEditingAdxRibbonMenu Events"
	''' <summary>
	''' Shows the finish-editing menu when the active document matched a checked-out entry.
	''' AssertButtonsByCSVDocument runs after every property query, handled or not, and errors are
	''' swallowed so the ribbon gets no exception.
	''' </summary>
	Private Sub FinishEditingAdxRibbonMenu_PropertyChanging(sender As Object, e As ADXRibbonPropertyChangingEventArgs) Handles FinishEditingAdxRibbonMenu.PropertyChanging

		If Engine.Provider Is Nothing Then Return

		Try

			Select Case e.PropertyType
				Case ADXRibbonControlPropertyType.Visible
					Dim finishEditingVisible As Boolean = False
					Dim switchToEditVisible As Boolean = False
					Dim saveInGartaNiaVisible As Boolean = False
					Dim templateDocumentEditing As Boolean = False
					Dim agendaDocumentEditing As Boolean = False
					Dim SigningVisible As Boolean = False
					Dim IsReadOnlyFile As Boolean = False
					DefineRibbonButtonsVisibility(e.Context, finishEditingVisible, switchToEditVisible, saveInGartaNiaVisible, templateDocumentEditing, agendaDocumentEditing, SigningVisible, IsReadOnlyFile)

					e.Value = finishEditingVisible
			End Select

			AssertButtonsByCSVDocument(e.Context)

		Catch ex As Exception

		End Try

	End Sub

#End Region

#Region "SwitchToEditModeAdxRibbonButton Events"
	''' <summary>
	''' Shows Switch to Edit only for the read-only, editable, opened-from-server case worked out by
	''' DefineRibbonButtonsVisibility.
	''' </summary>
	Private Sub SwitchToEditModeAdxRibbonButton_PropertyChanging(sender As Object, e As ADXRibbonPropertyChangingEventArgs) Handles SwitchToEditModeAdxRibbonButton.PropertyChanging

		If Engine.Provider Is Nothing Then Return

		Try

			Select Case e.PropertyType
				Case ADXRibbonControlPropertyType.Visible
					Dim finishEditingVisible As Boolean = False
					Dim switchToEditVisible As Boolean = False
					Dim saveInGartaNiaVisible As Boolean = False
					Dim templateDocumentEditing As Boolean = False
					Dim agendaDocumentEditing As Boolean = False
					Dim SigningVisible As Boolean = False
					Dim IsReadOnlyFile As Boolean = False

					DefineRibbonButtonsVisibility(e.Context, finishEditingVisible, switchToEditVisible, saveInGartaNiaVisible, templateDocumentEditing, agendaDocumentEditing, SigningVisible, IsReadOnlyFile)
					e.Value = switchToEditVisible

			End Select

			AssertButtonsByCSVDocument(e.Context)

		Catch ex As Exception

		End Try
	End Sub

#End Region

#Region "SaveReadAdxRibbonButton Events"
	''' <summary>
	''' Visibility, caption and image each recompute the full state, so each answer reflects the
	''' document active at the time of the query.
	''' </summary>
	Private Sub SaveReadAdxRibbonButton_PropertyChanging(sender As Object, e As ADXRibbonPropertyChangingEventArgs) Handles SaveReadAdxRibbonButton.PropertyChanging

		If Engine.Provider Is Nothing Then Return

		Try

			Select Case e.PropertyType
				Case ADXRibbonControlPropertyType.Visible

					Dim finishEditingVisible As Boolean = False
					Dim switchToEditVisible As Boolean = False
					Dim saveInGartaNiaVisible As Boolean = False
					Dim templateDocumentEditing As Boolean = False
					Dim agendaDocumentEditing As Boolean = False
					Dim SigningVisible As Boolean = False
					Dim IsReadOnlyFile As Boolean = False
					DefineRibbonButtonsVisibility(e.Context, finishEditingVisible, switchToEditVisible, saveInGartaNiaVisible, templateDocumentEditing, agendaDocumentEditing, SigningVisible, IsReadOnlyFile)

					e.Value = saveInGartaNiaVisible

				Case ADXRibbonControlPropertyType.Caption

					Dim finishEditingVisible As Boolean = False
					Dim switchToEditVisible As Boolean = False
					Dim saveInGartaNiaVisible As Boolean = False
					Dim templateDocumentEditing As Boolean = False
					Dim agendaDocumentEditing As Boolean = False
					Dim SigningVisible As Boolean = False
					Dim IsReadOnlyFile As Boolean = False
					DefineRibbonButtonsVisibility(e.Context, finishEditingVisible, switchToEditVisible, saveInGartaNiaVisible, templateDocumentEditing, agendaDocumentEditing, SigningVisible, IsReadOnlyFile)

					' Agenda or template editing shows the check-in label. For example, a matched
					' entry with AgendaItemId 5 gets the check-in caption and image 10. Otherwise
					' a read-only file gets the save-copy label, and any other file gets the save
					' label with image 1.
					If agendaDocumentEditing OrElse templateDocumentEditing Then
						e.Value = Label.GetLabel("@document_checkin")
					Else
						If IsReadOnlyFile Then
							e.Value = Label.GetLabel("@General_SaveCopyinGartaNia")
						Else
							e.Value = Label.GetLabel("@outlookwizard_saveingartania")
						End If
					End If

				Case ADXRibbonControlPropertyType.Image

					Dim finishEditingVisible As Boolean = False
					Dim switchToEditVisible As Boolean = False
					Dim saveInGartaNiaVisible As Boolean = False
					Dim templateDocumentEditing As Boolean = False
					Dim agendaDocumentEditing As Boolean = False
					Dim SigningVisible As Boolean = False
					Dim IsReadOnlyFile As Boolean = False
					DefineRibbonButtonsVisibility(e.Context, finishEditingVisible, switchToEditVisible, saveInGartaNiaVisible, templateDocumentEditing, agendaDocumentEditing, SigningVisible, IsReadOnlyFile)

					If agendaDocumentEditing OrElse templateDocumentEditing Then
						e.Value = ImageList_32x32.Images(10)
					Else
						e.Value = ImageList_32x32.Images(1)
					End If

			End Select

			AssertButtonsByCSVDocument(e.Context)

		Catch ex As Exception

		End Try

	End Sub
#End Region

#Region "SigningAdxRibbonButton Events"
	''' <summary>
	''' The signing button shows where DefineRibbonButtonsVisibility finds the document signable
	''' (a template being edited), and not while its signing pane is shown.
	''' </summary>
	Private Sub SigningAdxRibbonButton_PropertyChanging(sender As Object, e As ADXRibbonPropertyChangingEventArgs) Handles SigningAdxRibbonButton.PropertyChanging

		If Engine.Provider Is Nothing Then Return

		Try

			Select Case e.PropertyType
				Case ADXRibbonControlPropertyType.Visible
					Dim finishEditingVisible As Boolean = False
					Dim switchToEditVisible As Boolean = False
					Dim saveInGartaNiaVisible As Boolean = False
					Dim templateDocumentEditing As Boolean = False
					Dim agendaDocumentEditing As Boolean = False
					Dim SigningVisible As Boolean = False
					Dim IsReadOnlyFile As Boolean = False
					DefineRibbonButtonsVisibility(e.Context, finishEditingVisible, switchToEditVisible, saveInGartaNiaVisible, templateDocumentEditing, agendaDocumentEditing, SigningVisible, IsReadOnlyFile)

					e.Value = SigningVisible AndAlso Not IsSigningShown
			End Select

			AssertButtonsByCSVDocument(e.Context)

		Catch ex As Exception

		End Try

	End Sub
#End Region

#Region "SaveAsPDFAdxRibbonButton Events"
	''' <summary>
	''' The PDF button is visible only in Excel. Word and every other host read False. The caption
	''' always comes from the same label key.
	''' </summary>
	Private Sub SaveAsPDFAdxRibbonButton_PropertyChanging(sender As Object, e As ADXRibbonPropertyChangingEventArgs) Handles SaveAsPDFAdxRibbonButton.PropertyChanging

		If Engine.Provider Is Nothing Then Return

		Try

			Select Case e.PropertyType
				Case ADXRibbonControlPropertyType.Visible
					Dim CSVVisible As Boolean = False

					If HostApplicationType = ADXOfficeHostApp.ohaWord Then
						CSVVisible = False
					ElseIf HostApplicationType = ADXOfficeHostApp.ohaExcel Then
						CSVVisible = True
					End If

					e.Value = CSVVisible

				Case ADXRibbonControlPropertyType.Caption

					e.Value = Label.GetLabel("@General_SaveAsPDFinDN")

			End Select

			AssertButtonsByCSVDocument(e.Context)

		Catch ex As Exception

		End Try


	End Sub
#End Region

#End Region

#Region "Ribbon elements visibility methods"
	''' <summary>
	''' Acts only in Excel. It re-enables the four controls on each call, then disables them when
	''' the active file is a CSV, so the state follows whichever workbook is active. In other hosts
	''' the Enabled values are left untouched.
	''' </summary>
	Public Sub AssertButtonsByCSVDocument(context As Object)
		If Me.HostType = ADXOfficeHostApp.ohaExcel Then

			SaveAsPDFAdxRibbonButton.Enabled = True
			SaveReadAdxRibbonButton.Enabled = True
			SwitchToEditModeAdxRibbonButton.Enabled = True
			FinishEditingAdxRibbonMenu.Enabled = True

			Dim activePath As String
			If Not context Is Nothing Then
				' With no ribbon context, the overload without one is used to find the path.
				activePath = GetSourcePath(context, False)
			Else
				activePath = GetSourcePath(False)
			End If

			If Not String.IsNullOrEmpty(activePath) Then
				' FileInfo.Extension includes the dot. For example, "c:\data\report.CSV" gives
				' ".CSV", which lowercases to ".csv" and disables the controls.
				Dim fi As New IO.FileInfo(activePath)
				If fi.Extension.ToLower() = ".csv" Then
					SaveAsPDFAdxRibbonButton.Enabled = False
					SaveReadAdxRibbonButton.Enabled = False
					SwitchToEditModeAdxRibbonButton.Enabled = False
					FinishEditingAdxRibbonMenu.Enabled = False
				End If
			End If

		End If
	End Sub


#End Region


	''' <summary>
	''' Excel close builds the path from the workbook's folder and name. Unlike Word, it resets
	''' FinishEditingMode to 0 unconditionally and starts no form, then removes the path and calls
	''' Logout in Finally.
	''' </summary>
	Private Sub adxExcelEvents_WorkbookBeforeClose(sender As Object, e As ADXHostBeforeActionEventArgs) Handles adxExcelEvents.WorkbookBeforeClose
		Try
			If Engine.Provider Is Nothing Then Return
			Dim workbook As Excel.Workbook = DirectCast(e.HostObject, Excel.Workbook)

			If workbook IsNot Nothing Then
				Dim path As String = System.IO.Path.Combine(workbook.Path, workbook.Name)
				DocumentPathBeingClosed = path
			End If

			FinishEditingMode = 0
			RemoveVersionByPath(DocumentPathBeingClosed)
			RemovePathFromOpenedFiles(DocumentPathBeingClosed)
		Catch ex As Exception
			If Engine.Provider IsNot Nothing Then
				Fundamentals.Model.Log.LogException.LogFromOutlook(Engine.Provider, ex.ToString(), True)
			End If
		Finally
			If InteropInstance IsNot Nothing Then
				InteropInstance.Logout()
			End If
		End Try
	End Sub

	''' <summary>
	''' PowerPoint close clears the same per-document state as Excel. There is no Finally block, so
	''' Logout is not called here, unlike the Word, Excel and Project close handlers.
	''' </summary>
	Private Sub adxPowerPointEvents_PresentationBeforeClose(sender As Object, e As ADXPowerPointPresentationBeforeCloseEventArgs) Handles adxPowerPointEvents.PresentationBeforeClose
		Try
			If Engine.Provider Is Nothing Then Return
			Dim presentation As PowerPoint.Presentation = DirectCast(e.Presentation, PowerPoint.Presentation)

			If presentation IsNot Nothing Then
				Dim path As String = System.IO.Path.Combine(presentation.Path, presentation.Name)
				DocumentPathBeingClosed = path
			End If

			FinishEditingMode = 0
			RemoveVersionByPath(DocumentPathBeingClosed)
			RemovePathFromOpenedFiles(DocumentPathBeingClosed)

		Catch ex As Exception
			If Engine.Provider IsNot Nothing Then
				Fundamentals.Model.Log.LogException.LogFromOutlook(Engine.Provider, ex.ToString(), True)
			End If

		End Try

	End Sub

	''' <summary>
	''' Project close mirrors the Excel handler: path from the project's folder and name,
	''' FinishEditingMode reset to 0, entries removed, and Logout in Finally.
	''' </summary>
	Private Sub adxProjectEvents_ApplicationBeforeClose(sender As Object, e As ADXHostBeforeActionEventArgs) Handles adxProjectEvents.ProjectBeforeClose
		Try

			If Engine.Provider Is Nothing Then Return
			Dim project As MSProject.Project = DirectCast(e.HostObject, MSProject.Project)

			If project IsNot Nothing Then
				Dim path As String = System.IO.Path.Combine(project.Path, project.Name)
				DocumentPathBeingClosed = path

			End If

			FinishEditingMode = 0
			RemoveVersionByPath(DocumentPathBeingClosed)
			RemovePathFromOpenedFiles(DocumentPathBeingClosed)

		Catch ex As Exception
			If Engine.Provider IsNot Nothing Then
				Fundamentals.Model.Log.LogException.LogFromOutlook(Engine.Provider, ex.ToString(), True)
			End If

		Finally
			If InteropInstance IsNot Nothing Then
				InteropInstance.Logout()
			End If

		End Try

	End Sub

	Private Sub adxPowerPointEvents_WindowActivate(sender As Object, hostObj As Object, window As Object) Handles adxPowerPointEvents.WindowActivate

		If Engine.Provider Is Nothing Then Return
		SendMessage(REFRESH_RIBBON_MESSAGE)
	End Sub

	''' <summary>
	''' Visio and Project send the same refresh message on window activation as Word and PowerPoint.
	''' </summary>
	Private Sub adxVisioEvents_WindowActivated(sender As Object, hostObj As Object) Handles adxVisioEvents.WindowActivated

		If Engine.Provider Is Nothing Then Return
		SendMessage(REFRESH_RIBBON_MESSAGE)

	End Sub

	Private Sub adxProjectEvents_WindowActivate(sender As Object, hostObj As Object) Handles adxProjectEvents.WindowActivate

		If Engine.Provider Is Nothing Then Return
		SendMessage(REFRESH_RIBBON_MESSAGE)
	End Sub

	''' <summary>
	''' A fixed value of 10, shared by every instance and never recomputed.
	''' </summary>
	Public Shared ReadOnly Property NumberOfMRU As Integer
		Get
			Return 10
		End Get
	End Property

End Class
