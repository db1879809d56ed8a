' Hosts the phrase library pane inside a Word task pane and turns the pane's requests into actions
' on the running Word application's current selection. A chosen phrase file can be inserted whole,
' or a merge field carrying the phrase code can be inserted. Selected text can also be saved to a
' temporary .docx that goes back to the pane as a new phrase or a new version. The constructor
' fills in default debug-message and screen-bounds providers, and loading hands the active
' document's full path to the pane. Word COM objects fetched by the handlers are freed explicitly
' with Marshal.ReleaseComObject.
Imports Microsoft.Office.Interop
Imports System.Windows.Forms
Imports System.IO

Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Client.ClientObjects

Public Class PhraseLibraryADXWordTaskPane

    ''' <summary>
    ''' Both providers are shared static settings and are assigned only when still Nothing, so a
    ''' provider set earlier by other code is kept.
    ''' </summary>
    Public Sub New()

        InitializeComponent()

        If GartaNia.Fundamentals.Model.Providers.WebService.Provider.DebugMessageProvider Is Nothing Then
            GartaNia.Fundamentals.Model.Providers.WebService.Provider.DebugMessageProvider = New GartaNia.Client.ClientServices.MsmqDebugMessageProvider()
        End If

        If GartaNia.Fundamentals.Model.FormState.ScreenBoundsProvider Is Nothing Then
            GartaNia.Fundamentals.Model.FormState.ScreenBoundsProvider = New GartaNia.Client.ClientServices.WinFormsScreenBoundsProvider()
        End If

    End Sub

    ''' <summary>
    ''' Inserts the whole file at documentPath at the cursor. With no Word application or no
    ''' selection, the user is asked to place the cursor instead.
    ''' </summary>
    Private Sub PhraseLibraryPane1_DocumentLoaded(ByRef documentPath As String) Handles PhraseLibraryPane1.DocumentLoaded

        Dim selection As Word.Selection = Nothing
        If Me.AddinModule.WordApp IsNot Nothing Then
            selection = Me.AddinModule.WordApp.Selection
        End If

        If selection IsNot Nothing Then
            Try
                selection.InsertFile(documentPath)
            Catch ex As Exception
                ' Failures are classified by substrings of Word's error message text: a read-only
                ' document and a selection that cannot take an insertion each show a message, and
                ' any other error is rethrown.
                If ex.Message.ToString().Contains("available for reading") Then
                    MsgBox(Label.GetLabel("@PL_DocumentReadOnlu"), MsgBoxStyle.Exclamation, "GartaNia")
                ElseIf ex.Message.ToString().Contains("is not available because the current selection") Then
                    MsgBox(Label.GetLabel("@PhraseLibraryADXWordTaskPane_NoPhraseInsert"), MsgBoxStyle.Exclamation, "GartaNia")
                Else
                    Throw ex
                End If
            End Try

            Marshal.ReleaseComObject(selection)
        Else
            MsgBox(Label.GetLabel("@PL_PlaceCursorAndTryAgain"), MsgBoxStyle.OkOnly, "GartaNia")
        End If

    End Sub

    ''' <summary>
    ''' The phrase is loaded by id and checked before Word is touched: a missing phrase or one whose
    ''' merge type is NoMerge only shows a message. Otherwise a merge field whose text is the phrase
    ''' code replaces the selection range.
    ''' </summary>
    Private Sub PhraseLibraryPane1_PasteMergeCode(ByVal phraseId As Integer) Handles PhraseLibraryPane1.MergeCodePasteRequested

        Dim phrase As Document = Document.LoadById(Engine.Provider, phraseId, False, False, False, False, False, False, False)

        If phrase Is Nothing Then
            MsgBox(Label.GetLabel("@PL_CannotObtainMergeCode"), MsgBoxStyle.OkOnly, "GartaNia")
            Exit Sub
        End If

        If phrase.PhraseMergeType = Document.PhraseMergeTypeEnum.NoMerge Then
            MsgBox(Label.GetLabel("@PL_PheaseCannotBeMerge"), MsgBoxStyle.OkOnly, "GartaNia")
            Exit Sub
        End If

        Dim selection As Word.Selection = Nothing
        If Me.AddinModule.WordApp IsNot Nothing Then
            selection = Me.AddinModule.WordApp.Selection
        End If

        If selection IsNot Nothing Then
            Dim wordDocument As Word.Document = Nothing
            Dim fields As Word.Fields = Nothing
            Try
                ' ActiveDocument and Fields are obtained inside the Try so that the Finally block
                ' releases whichever of them was actually acquired.
                wordDocument = Me.AddinModule.WordApp.ActiveDocument
                fields = wordDocument.Fields
                fields.Add(selection.Range, Type:=Word.WdFieldType.wdFieldMergeField, Text:=phrase.PhraseCode, PreserveFormatting:=True)
            Catch ex As Exception
                If ex.Message.ToString().Contains("available for reading") Then
                    MsgBox(Label.GetLabel("@PL_DocumentReadOnlu"), MsgBoxStyle.Exclamation, "GartaNia")
                    Exit Sub
                Else
                    Throw ex
                End If
            Finally
                ' Finally also runs on the Exit Sub in the read-only branch, so the COM references
                ' are released on that path too.
                If fields IsNot Nothing Then
                    Marshal.ReleaseComObject(fields)
                End If
                If selection IsNot Nothing Then
                    Marshal.ReleaseComObject(selection)
                End If
                If wordDocument IsNot Nothing Then
                    Marshal.ReleaseComObject(wordDocument)
                End If
            End Try
        Else
            MsgBox(Label.GetLabel("@PL_PlaceCursorAndTryAgain"), MsgBoxStyle.OkOnly, "GartaNia")
        End If
    End Sub

    Private Sub PhraseLibraryPane1_LabelChangeRequested(ByVal label As String) Handles PhraseLibraryPane1.LabelChangeRequested
        Me.Text = label
    End Sub

    ''' <summary>
    ''' Copies the selection through the clipboard into a new Word document, saves it under the temp
    ''' folder and closes it. The saved path goes to CreateNewDocument for NewPhrase, or to
    ''' UploadNewVersion with the creation type for any other type.
    ''' </summary>
    Private Sub PhraseLibraryPane1_SelectionSaveRequested(ByVal creationType As PhraseLibraryPane.CreationTypes) Handles PhraseLibraryPane1.SelectionSaveRequested

        Dim tempFilePath As String = String.Empty
        Dim selection As Word.Selection = Me.AddinModule.WordApp.Selection
        ' A selection must hold non-whitespace text and span a range. A caret with Start equal to
        ' End, or a selection of only spaces that trims to empty, shows the message and exits.
        If selection IsNot Nothing AndAlso selection.Text IsNot Nothing AndAlso Not String.IsNullOrEmpty(selection.Text.Trim()) AndAlso selection.Start <> selection.End Then
            ' Copy replaces whatever the user had on the clipboard.
            selection.Copy()
            tempFilePath = Fundamentals.Functions.IO.Path.GartaNiaTemp()
            ' A new GUID file name keeps repeated saves from overwriting each other in the shared
            ' temp folder.
            tempFilePath = Path.Combine(tempFilePath, Guid.NewGuid().ToString() & ".docx")
            Dim document As Word.Document = Me.AddinModule.WordApp.Documents.Add()
            document.Range().Paste()
            document.SaveAs(tempFilePath, 16)
            document.Close()
            If document IsNot Nothing Then
                Marshal.ReleaseComObject(document)
            End If
        Else
            MsgBox(Label.GetLabel("@PL_SelectTextAndTryAgain"), MsgBoxStyle.OkOnly, "GartaNia")
            Exit Sub
        End If
        Marshal.ReleaseComObject(selection)

        If creationType = PhraseLibraryPane.CreationTypes.NewPhrase Then
            Me.PhraseLibraryPane1.CreateNewDocument(tempFilePath)
        Else
            Me.PhraseLibraryPane1.UploadNewVersion(tempFilePath, creationType)
        End If

    End Sub

    ''' <summary>
    ''' Once the tree is loaded, the title is reset to the library label, replacing any title set
    ''' through LabelChangeRequested.
    ''' </summary>
    Private Sub PhraseLibraryPane1_TreeLoaded() Handles PhraseLibraryPane1.TreeLoaded
        Me.Text = Label.GetLabelIfIsLabel("@PL_PhraseLibrary")
    End Sub

    ''' <summary>
    ''' The ribbon button is shown again so the pane can be reopened. The library flag is cleared
    ''' only when a provider exists, and any error is swallowed so closing always completes.
    ''' </summary>
    Private Sub PhraseLibraryADXWordTaskPane_ADXCloseButtonClick(ByVal sender As Object, ByVal e As AddinExpress.WD.ADXCloseButtonClickEventArgs) Handles MyBase.ADXCloseButtonClick
        Me.AddinModule.PhraseLibraryAdxRibbonButton.Visible = True
        Try
            If Engine.Provider IsNot Nothing Then
                Me.AddinModule.IsPhraseLibraryEnabled = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The label lookup for the title is skipped in the designer.
    ''' </summary>
    Private Sub PhraseLibraryADXWordTaskPane_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If Not Me.DesignMode Then
            Me.Text = Label.GetLabel("@PL_PhraseLibrary")
        End If
        Dim documents As Word.Documents = Nothing
        Dim document As Word.Document = Nothing
        Try
            documents = CType(Me.WordAppObj.Documents, Word.Documents)
            ' ActiveDocument is read inside the Try because Word raises an error when no document
            ' is open; such failures are only tracked, and errors from tracking itself are
            ' ignored.
            document = CType(Me.WordAppObj.ActiveDocument, Word.Document)
            If Me.WordAppObj IsNot Nothing AndAlso documents IsNot Nothing AndAlso documents.Count > 0 AndAlso document IsNot Nothing Then
                ' For example, Path "C:\Docs" and Name "a.docx" give "C:\Docs\a.docx". An unsaved
                ' document has an empty Path, so only its Name remains.
                Me.PhraseLibraryPane1.SourcePath = System.IO.Path.Combine(document.Path, document.Name)
            End If
        Catch ex As Exception
            Try
                If Me.AddinModule IsNot Nothing Then
                    Global.GartaNia.Client.OutlookComAddIn.AddinModule.Track(ex.ToString())
                End If
            Catch exception2 As Exception
            End Try
        Finally
            If document IsNot Nothing Then
                Marshal.ReleaseComObject(document)
            End If
            If documents IsNot Nothing Then
                Marshal.ReleaseComObject(documents)
            End If
        End Try

        ' The pane initializes here only if the module already reports the library as loaded;
        ' otherwise it waits for a call to InitializePhraseLibraryPane.
        If Me.AddinModule.IsPhraseLibraryLoaded Then
            Me.InitializePhraseLibraryPane()
            Me.PhraseLibraryPane1.InitializeBackgroundWorker()
        End If
    End Sub
    ''' <summary>
    ''' Makes the pane visible and sets the module's loaded flag, so later Load events initialize
    ''' the pane automatically.
    ''' </summary>
    Public Sub InitializePhraseLibraryPane()
        Me.PhraseLibraryPane1.Initialize()
        Me.PhraseLibraryPane1.Visible = True
        Me.AddinModule.IsPhraseLibraryLoaded = True
    End Sub

    Public Sub PhraseLibraryPane1RefreshTreeAfterReconnect()
        Me.PhraseLibraryPane1.RefreshTreeAfterReconnect()
    End Sub

End Class
