' Hosts the phrase library pane inside Outlook and links its events to the Word editor of the
' active inspector. Inserting a phrase copies the phrase file to a temp path and opens it hidden
' and read-only in a pooled Word instance. Its content then travels through the clipboard into the
' mail at the cursor. Saving a selection works the other way: the selection is pasted into a new
' .docx created by a separate Word instance, and that path is handed back to the pane. Merge codes
' are added as merge fields, and the close and before-show handlers keep the ribbon button and
' form visibility in step.
Imports System.IO
Imports System.Windows.Forms

Imports AddinExpress.OL

Imports Word = Microsoft.Office.Interop.Word


Public Class PhraseLibraryADXOlForm

  Public Sub New()
    InitializeComponent()
    ' The caption is read from the label resources under this key.
    Me.Text = Label.GetLabel("@PL_OpenPhraseLibrary")
    PhraseLibraryPane1.ForceToEnablePasteMergeCodeToolStripButton(True)
    ' Each provider is installed only when none is set yet, so a provider already in place is
    ' kept.
    If GartaNia.Fundamentals.Model.Providers.WebService.Provider.DebugMessageProvider Is Nothing Then GartaNia.Fundamentals.Model.Providers.WebService.Provider.DebugMessageProvider = New GartaNia.Client.ClientServices.MsmqDebugMessageProvider
    ' Add any initialization after the InitializeComponent() call.
    If GartaNia.Fundamentals.Model.FormState.ScreenBoundsProvider Is Nothing Then GartaNia.Fundamentals.Model.FormState.ScreenBoundsProvider = New GartaNia.Client.ClientServices.WinFormsScreenBoundsProvider
  End Sub
  Private Sub PhraseLibraryPane1_DocumentLoaded(ByRef documentPath As String) Handles PhraseLibraryPane1.DocumentLoaded
    ' --- check for document modification
    Dim outlookDoc As Word.Document = Me.AddinModule.OutlookApp.ActiveInspector().WordEditor
    ' Stays Nothing when no selection is found, which leads to the place-cursor message below.
    Dim selection As Word.Selection = Nothing
    If Me.AddinModule.OutlookApp IsNot Nothing Then
      selection = outlookDoc.Application.Selection
    End If

    If selection IsNot Nothing Then
      Dim sourceCopy As Microsoft.Office.Interop.Word.Document = Nothing
      Dim tempCopyPath As String = Nothing
      Try
        Dim oMissing As Object = Type.Missing
        Dim oFalse As Object = False
        Dim oTrue As Object = True

        Dim wordApplication As Microsoft.Office.Interop.Word.ApplicationClass = PhraseWordAppPool.GetApplication
        Dim sw As System.Diagnostics.Stopwatch = System.Diagnostics.Stopwatch.StartNew
        ' The temp name is a new GUID plus the source extension, so report.docx becomes
        ' <temp>\<guid>.docx; Word opens this copy and never the library file itself.
        tempCopyPath = System.IO.Path.Combine(System.IO.Path.GetTempPath, Guid.NewGuid.ToString & System.IO.Path.GetExtension(documentPath))
        IO.File.Copy(documentPath, tempCopyPath, True)
        sw.Stop()
        Dim oPath As Object = tempCopyPath
        Dim swOpen As System.Diagnostics.Stopwatch = System.Diagnostics.Stopwatch.StartNew
        ' The third argument opens the copy read-only, and the twelfth, Visible, is False, so the
        ' pooled Word window stays hidden.
        sourceCopy = wordApplication.Documents.Open(oPath, oMissing, oTrue, oMissing, oMissing, oMissing, oMissing, oMissing, oMissing, oMissing, oMissing, oFalse)
        swOpen.Stop()
        Dim swCopy As System.Diagnostics.Stopwatch = System.Diagnostics.Stopwatch.StartNew
        ' This goes through the system clipboard, replacing whatever the user had copied.
        sourceCopy.Content.Copy()
        swCopy.Stop()
        Dim swPaste As System.Diagnostics.Stopwatch = System.Diagnostics.Stopwatch.StartNew
        selection.Paste()
        swPaste.Stop()
        ' The total is the sum of the four stopwatch readings: file copy, open, copy and paste.
        GartaNia.Client.OutlookComAddIn.AddinModule.Track("Phrase insert: filecopy=" & sw.ElapsedMilliseconds & "ms open=" & swOpen.ElapsedMilliseconds & "ms copy=" & swCopy.ElapsedMilliseconds & "ms paste=" & swPaste.ElapsedMilliseconds & "ms total=" & (sw.ElapsedMilliseconds + swOpen.ElapsedMilliseconds + swCopy.ElapsedMilliseconds + swPaste.ElapsedMilliseconds) & "ms - " & documentPath)
      Catch ex As Exception
        ' Known failures are told apart only by text inside the exception message; any other
        ' exception is raised again.
        If ex.Message.ToString.Contains("available for reading") Then
          MsgBox(Label.GetLabel("@PL_DocumentReadOnlu"), MsgBoxStyle.Exclamation, "GartaNia")
        ElseIf ex.Message.ToString.Contains("is not available because the current selection") Then
          MsgBox(Label.GetLabel("@PhraseLibraryADXWordTaskPane_NoPhraseInsert"), MsgBoxStyle.Exclamation, "GartaNia")
        Else
          Throw ex
        End If
      Finally
        ' The copy is closed without saving and its COM reference released even after a failure,
        ' and the temp file is then deleted with errors ignored.
        If sourceCopy IsNot Nothing Then
          sourceCopy.Close(False)
          Marshal.ReleaseComObject(sourceCopy)
        End If
        Try
          If tempCopyPath IsNot Nothing AndAlso System.IO.File.Exists(tempCopyPath) Then System.IO.File.Delete(tempCopyPath)
        Catch
        End Try
      End Try

      Marshal.ReleaseComObject(selection)
      Marshal.ReleaseComObject(outlookDoc)
    Else
      MsgBox(Label.GetLabel("@PL_PlaceCursorAndTryAgain"), , "GartaNia")
      Exit Sub
    End If
  End Sub

  ''' <summary>
  ''' Saves the current selection as a .docx in the GartaNia temp folder. The pane then receives it
  ''' as a new phrase or a new version.
  ''' </summary>
  Private Sub PhraseLibraryPane1_SelectionSaveRequested(ByVal creationType As PhraseLibraryPane.CreationTypes) Handles PhraseLibraryPane1.SelectionSaveRequested
    Dim tempDocumentPath As String = String.Empty

    Dim outlookDoc As Word.Document = Me.AddinModule.OutlookApp.ActiveInspector().WordEditor
    Dim selection As Word.Selection
    If Me.AddinModule.OutlookApp IsNot Nothing Then
      selection = outlookDoc.Application.Selection
    End If
    selection = outlookDoc.Application.Selection

    ' Requires text that is not blank after trimming and a range whose start and end differ, so a
    ' bare cursor is rejected.
    If selection IsNot Nothing AndAlso selection.Text IsNot Nothing AndAlso String.IsNullOrEmpty(selection.Text.Trim) = False AndAlso selection.Start <> selection.End Then
      selection.Copy()

      tempDocumentPath = GartaNia.Fundamentals.Functions.IO.Path.GartaNiaTemp
      tempDocumentPath = System.IO.Path.Combine(tempDocumentPath, Guid.NewGuid.ToString & ".docx")

      Dim tempDocument As Microsoft.Office.Interop.Word.Document
      ' A separate Word instance is created here rather than taken from the pool, and it is quit
      ' after saving.
      Dim app As New Word.ApplicationClass

      Dim oMissing As Object = Type.Missing
      tempDocument = app.Documents.Add(oMissing, oMissing, oMissing, oMissing)

      ' Pastes the copied selection over the whole range of the blank new document.
      tempDocument.Range(oMissing, oMissing).Paste()

      ' wdFormatXMLDocument saves in .docx format to match the extension chosen above.
      tempDocument.SaveAs(tempDocumentPath, Word.WdSaveFormat.wdFormatXMLDocument, oMissing, oMissing, oMissing, oMissing, oMissing, oMissing, oMissing, oMissing, oMissing)
      tempDocument.Close(oMissing, oMissing, oMissing)

      If tempDocument IsNot Nothing Then Marshal.ReleaseComObject(tempDocument)

      app.Quit(oMissing, oMissing, oMissing)
      Marshal.ReleaseComObject(app)
    Else
      ' Leaves before the pane is called, so no phrase or version is created.
      MsgBox(Label.GetLabel("@PL_SelectTextAndTryAgain"), , "GartaNia")
      Exit Sub
    End If

    Marshal.ReleaseComObject(selection)
    Marshal.ReleaseComObject(outlookDoc)




    ' NewPhrase creates a phrase; any other creation type is passed on to upload a new version of
    ' an existing phrase.
    If creationType = PhraseLibraryPane.CreationTypes.NewPhrase Then
      PhraseLibraryPane1.CreateNewDocument(tempDocumentPath)
    Else
      PhraseLibraryPane1.UploadNewVersion(tempDocumentPath, creationType)
    End If
  End Sub

  Public Sub PhraseLibraryPaneRefreshTreeAfterReconnect()
    PhraseLibraryPane1.RefreshTreeAfterReconnect()
  End Sub

  Private Sub PhraseLibraryADXWordTaskPane_ADXCloseButtonClick(sender As Object, e As ADXOlForm.ADXCloseButtonClickEventArgs) Handles MyBase.ADXCloseButtonClick
    Me.AddinModule.IsOutlookPhrasesButtonHidden = False
    Me.AddinModule.PhraseLibraryOutlookRibbonButton.Visible = True
    Try
      ' The enabled flag is cleared only while a provider exists, and errors from this are ignored
      ' so closing always completes.
      If Engine.Provider IsNot Nothing Then Me.AddinModule.IsPhraseLibraryEnabled = False
    Catch ex As Exception
    End Try
  End Sub

  Private Sub PhraseLibraryADXOlForm_ADXBeforeFormShow() Handles Me.ADXBeforeFormShow
    ' The form is hidden unless IsOutlookPhrasesButtonHidden is set; the close handler clears that
    ' flag, so later shows stay hidden until it is set again.
    If Not Me.AddinModule.IsOutlookPhrasesButtonHidden Then Me.Visible = False
  End Sub

  Private Sub PhraseLibraryPane1_PasteMergeCode(ByVal phraseId As Integer) Handles PhraseLibraryPane1.MergeCodePasteRequested
    ' Loads the phrase by id with every optional flag False, purely to read its merge type and
    ' code.
    Dim docObject As GartaNia.Fundamentals.Model.Document = GartaNia.Fundamentals.Model.Document.LoadById(Engine.Provider, phraseId, False, False, False, False, False, False, False)
    If docObject Is Nothing Then
      MsgBox(Label.GetLabel("@PL_CannotObtainMergeCode"), , "GartaNia")
      Exit Sub
    End If
    If docObject.PhraseMergeType = GartaNia.Fundamentals.Model.Document.PhraseMergeTypeEnum.NoMerge Then
      MsgBox(Label.GetLabel("@PL_PheaseCannotBeMerge"), , "GartaNia")
      Exit Sub
    End If

    Dim selection As Microsoft.Office.Interop.Word.Selection = Nothing
    Dim oDoc As Microsoft.Office.Interop.Word.Document = Me.AddinModule.OutlookApp.ActiveInspector().WordEditor
    Dim fields As Microsoft.Office.Interop.Word.Fields = Nothing
    Try
      If oDoc.Application IsNot Nothing Then selection = oDoc.Application.Selection

      If selection IsNot Nothing Then
        Try
          fields = oDoc.Fields
          ' Inserts a merge field at the cursor range, using PhraseCode as its text and keeping
          ' formatting.
          fields.Add(selection.Range, Word.WdFieldType.wdFieldMergeField, docObject.PhraseCode, True)
        Catch ex As Exception
          If ex.Message.ToString.Contains("available for reading") Then
            MsgBox(Label.GetLabel("@PL_DocumentReadOnlu"), MsgBoxStyle.Exclamation, "GartaNia")
          Else
            Throw ex
          End If
        End Try
      Else
        MsgBox(Label.GetLabel("@PL_PlaceCursorAndTryAgain"), , "GartaNia")
      End If
    Finally
      ' The fields, selection and document references are released whether the insert succeeds,
      ' shows a message or throws.
      If fields IsNot Nothing Then Marshal.ReleaseComObject(fields)
      If selection IsNot Nothing Then Marshal.ReleaseComObject(selection)
      If oDoc IsNot Nothing Then Marshal.ReleaseComObject(oDoc)
    End Try


  End Sub

End Class
