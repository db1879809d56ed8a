' Edits one localization label as a document: a grid shows one row per licensed language, with the
' label's original text and its custom override side by side, and the edits are written back into
' the label's per-language items and saved. The constructor sets the new-label flag and then
' assigns Label, whose setter fills the grid from a cached list of LanguageLabelText rows bound
' through LabelItemBindingSource. Saving runs LoadFromGridToLabelItems, then ValidateAll, then
' SaveAndClose; the SaveObject handler writes the grid back once more and saves the label. For
' user-created labels the original column is edited and the custom column is hidden; for all other
' labels only the custom column is edited.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Client.UserInterface.BaseClasses

Namespace UserInterface.Localize
    Public Class LabelItemEditFieldNew
        Inherits GartaNiaObjectDocumentBase

        Const EXISTS_ORIGINAL_LABELITEM As Integer = 1
        Const EXISTS_CUSTOM_LABELITEM As Integer = 2
        ''' <summary>
        ''' Alias prefixes. Only the custom prefix is used: it is prefilled for new labels, it marks
        ''' a label as user-created, and validation requires a new alias to start with it.
        ''' </summary>
        Const ORIGINAL_ALIAS_START_TEXT As String = "@"
        Const CUSTOM_ALIAS_START_TEXT As String = "@USR_"


        ''' <summary>
        ''' The label being edited. Grid edits are written into its OriginalLabels and CustomLabels
        ''' collections, which are indexed by language.
        ''' </summary>
        Private _Label As Fundamentals.Model.Localization.Label
        ''' <summary>
        ''' Built on its first read from _Label and kept after that, so the grid rows stay the same
        ''' objects across rebinding.
        ''' </summary>
        Private _LangLabelTextList As LanguageLabelTextList
        ''' <summary>
        ''' Every language loaded from the provider, keyed by its enum value. It supplies the
        ''' Language object needed when a new original or custom item is created for a row.
        ''' </summary>
        Private _LanguageDict As Dictionary(Of Fundamentals.Enums.Languages, Fundamentals.Model.Localization.Language)
        ''' <summary>
        ''' Fixed by the public constructor. It decides whether the alias is editable, whether the
        ''' custom column is written back, and whether alias validation runs.
        ''' </summary>
        Private ReadOnly IsNewLabel As Boolean
        ''' <summary>
        ''' Starts as Cancel and becomes OK only when a changed label is saved or when custom texts
        ''' are removed.
        ''' </summary>
        Private _Result As DialogResult = Windows.Forms.DialogResult.Cancel
        ''' <summary>
        ''' Caches the result of each alias-existence lookup, so repeated validation of the same
        ''' text does not query the provider again.
        ''' </summary>
        Private _CheckedNamesDict As Dictionary(Of String, Boolean)

        ''' <summary>
        ''' Only builds the designer controls. The public constructor adds the label.
        ''' </summary>
        Protected Sub New()
            InitializeComponent()
        End Sub
        ''' <summary>
        ''' IsNewLabel must be assigned before Label, because the Label setter reads it to prefill
        ''' the alias and to mark the label as user-created. The remove-custom button is disabled
        ''' for user-created labels, since those have no custom column to clear.
        ''' </summary>
        Public Sub New(label As Fundamentals.Model.Localization.Label, isNewLabel As Boolean)
            Me.New
            Me.IsNewLabel = isNewLabel
            Me.Label = label
            ObjectData = label
            DeleteCustomButton.Enabled = Not Me.IsUserCreated
        End Sub
        Protected Overrides Function ObjectIsInDatabase() As Boolean
            Return True
        End Function

        ''' <summary>
        ''' An existing label shows the alias currently in the textbox; a new label shows a
        ''' localized "new custom label" caption.
        ''' </summary>
        Protected Overrides ReadOnly Property TopPanelTitle As String
            Get
                If IsNewLabel = False Then
                    Return AliasTextBox.Text
                Else
                    Return Client.Label.GetLabel("@Labels_NewCustomLabel")
                End If


            End Get
        End Property
        Protected Overrides ReadOnly Property TopPanelSubTitle As String
            Get
                Return String.Empty
            End Get
        End Property
        Protected Overrides ReadOnly Property TopPanelImage As System.Drawing.Bitmap
            Get
                Return My.Resources.cube_blue_edit_32x32
            End Get
        End Property
        Protected Overrides ReadOnly Property TabItemText As String
            Get
                If IsNewLabel = False Then
                    If Me.IsUserCreated Then
                        Return Client.Label.GetLabel("@Labeleditor_EditLabel", {Label.Alias})
                    Else
                        Return Client.Label.GetLabel("@Labeleditor_EditLabel", {Label.Alias})
                    End If
                Else
                    Return Client.Label.GetLabel("@Labels_NewCustomLabel")
                End If
            End Get
        End Property
        Protected Overrides ReadOnly Property TabItemImage As System.Drawing.Bitmap
            Get
                Return My.Resources.cube_blue_edit_16x16
            End Get
        End Property

        Public Property Label As Fundamentals.Model.Localization.Label
            Get
                Return _Label
            End Get
            Set(value As Fundamentals.Model.Localization.Label)
                _Label = value
                FillLabelItems()
                If IsNewLabel Then
                    AliasTextBox.Text = CUSTOM_ALIAS_START_TEXT
                    AliasTextBox.Focus()
                End If
                If IsNewLabel Or _Label.Alias.StartsWith(CUSTOM_ALIAS_START_TEXT) Then
                    _Label.TypeLabel = GartaNia.Fundamentals.Model.Localization.Label.enTypeLabel.UserCreated
                    For Each Lang In My.Application.License.GetListOfEnumsLanguage
                        _Label.CustomLabels(Lang) = Nothing
                    Next
                End If
                ' Only a new label may choose its alias; for an existing label the alias is
                ' read-only.
                AliasTextBox.ReadOnly = Not IsNewLabel
            End Set
        End Property
        ''' <summary>
        ''' Builds one row per licensed language, in license order. The display name comes from the
        ''' localized language label, and each text is copied from the matching item when that item
        ''' exists, otherwise it stays at the row's empty-string default. It returns Nothing while
        ''' no label is set, and the list is created only once.
        ''' </summary>
        Private ReadOnly Property GetLanguageLabelTextList As LanguageLabelTextList
            Get
                If _Label Is Nothing Then
                    Return Nothing
                End If
                If _LangLabelTextList Is Nothing Then
                    _LangLabelTextList = New LanguageLabelTextList
                    For Each LanguageEnum As Languages In My.Application.License.GetListOfEnumsLanguage
                        Dim originalLabelItem As Fundamentals.Model.Localization.OriginalLabelItem
                        Dim customLabelItem As Fundamentals.Model.Localization.CustomLabelItem
                        originalLabelItem = _Label.OriginalLabels(LanguageEnum)
                        customLabelItem = _Label.CustomLabels(LanguageEnum)
                        Dim labelItem As New LanguageLabelText(LanguageEnum, Client.Label.GetLabel(Fundamentals.Model.Localization.Language.DisplayName(LanguageEnum)))
                        If originalLabelItem IsNot Nothing Then
                            labelItem.OriginalText = originalLabelItem.Text
                        End If
                        If customLabelItem IsNot Nothing Then
                            labelItem.CustomText = customLabelItem.Text
                        End If
                        _LangLabelTextList.Add(labelItem)
                    Next
                End If
                Return _LangLabelTextList
            End Get
        End Property
        ''' <summary>
        ''' Copies the grid rows back into the label's items. Ending the edit on both the binding
        ''' source and the grid first commits any text still being typed into the bound
        ''' LanguageLabelText objects. Every branch compares the row text with the item's current
        ''' text, so calling this several times in one save (button, validation, SaveObject) changes
        ''' nothing after the first call.
        ''' </summary>
        Private Sub LoadFromGridToLabelItems()
            Me.LabelItemBindingSource.EndEdit()
            LanguageTextDGV.EndEdit()
            Dim rowCount As Integer = LabelItemBindingSource.Count - 1
            Dim rowIdx As Integer
            Dim rowLanguageEnum As Languages
            Dim rowOriginalText As String
            Dim rowCustomText As String
            For rowIdx = 0 To rowCount
                rowOriginalText = String.Empty
                rowCustomText = String.Empty
                Dim item As LanguageLabelText = LabelItemBindingSource(rowIdx)
                rowLanguageEnum = item.LanguageEnum
                rowOriginalText = item.OriginalText
                rowCustomText = item.CustomText

                ' Texts are trimmed, and Nothing is treated as empty, so "  Save " and "Save"
                ' count as the same text when compared below.
                If rowOriginalText IsNot Nothing Then
                    rowOriginalText = rowOriginalText.Trim
                Else
                    rowOriginalText = String.Empty
                End If
                If rowCustomText IsNot Nothing Then
                    rowCustomText = rowCustomText.Trim
                Else
                    rowCustomText = String.Empty
                End If
                ' Original texts are written only for user-created labels, which matches the
                ' original column being editable only in that mode. An existing item whose text is
                ' cleared keeps the item with empty text; a row with no item and empty text
                ' creates nothing.
                If Me.IsUserCreated = True Then
                    Dim originalLbItem As GartaNia.Fundamentals.Model.Localization.OriginalLabelItem = Me.Label.OriginalLabels(rowLanguageEnum)
                    If originalLbItem IsNot Nothing AndAlso originalLbItem.Text <> rowOriginalText Then
                        originalLbItem.Text = rowOriginalText
                    ElseIf originalLbItem Is Nothing AndAlso Not String.IsNullOrEmpty(rowOriginalText) Then
                        originalLbItem = Fundamentals.Model.Localization.OriginalLabelItem.Create(My.MyApplication.Provider, Me.Label, LanguageDict(rowLanguageEnum), rowOriginalText)
                        Me.Label.OriginalLabels(rowLanguageEnum) = originalLbItem
                    ElseIf originalLbItem Is Nothing OrElse Not String.IsNullOrEmpty(rowOriginalText) Then
                        If Not (originalLbItem Is Nothing And String.IsNullOrEmpty(rowOriginalText) Or (originalLbItem IsNot Nothing AndAlso originalLbItem.Text = rowOriginalText)) Then
                            MsgBox("Not correct method ""LoadFromGridToLabelItems""")
                        End If
                    End If
                End If
                ' Custom texts are skipped for a new label, whose custom entries were cleared in
                ' the Label setter. Example: a row whose custom text goes from nothing to "Save"
                ' creates a CustomLabelItem; clearing it later to "" calls RemoveCustomLabelItem;
                ' changing it to "Store" updates the text in place.
                If Not Me.IsNewLabel Then
                    Dim customLbItem As GartaNia.Fundamentals.Model.Localization.CustomLabelItem = Me.Label.CustomLabels(rowLanguageEnum)
                    If customLbItem Is Nothing And Not String.IsNullOrEmpty(rowCustomText) Then
                        customLbItem = Fundamentals.Model.Localization.CustomLabelItem.Create(My.MyApplication.Provider, Me.Label, LanguageDict(rowLanguageEnum), rowCustomText)
                        Me.Label.CustomLabels(rowLanguageEnum) = customLbItem
                    ElseIf customLbItem IsNot Nothing And String.IsNullOrEmpty(rowCustomText) Then
                        Me.Label.RemoveCustomLabelItem(rowLanguageEnum)
                    ElseIf customLbItem IsNot Nothing And Not String.IsNullOrEmpty(rowCustomText) AndAlso customLbItem.Text <> rowCustomText Then
                        customLbItem.Text = rowCustomText
                    Else
                        If Not (customLbItem Is Nothing And String.IsNullOrEmpty(rowCustomText) Or (customLbItem IsNot Nothing AndAlso customLbItem.Text = rowCustomText)) Then
                            MsgBox("Not correct method ""LoadFromGridToLabelItems""")
                        End If
                    End If
                End If
            Next
        End Sub
        ''' <summary>
        ''' Linear search of the bound rows by language. It returns the first row that matches, or
        ''' Nothing when no row does.
        ''' </summary>
        Private ReadOnly Property GetLanguageLabelTextFromGrid(ByVal enumLanguage As Languages) As LanguageLabelText
            Get
                Dim rowCount As Integer = LabelItemBindingSource.Count - 1
                Dim rowIdx As Integer
                For rowIdx = 0 To rowCount
                    Dim item As LanguageLabelText = LabelItemBindingSource(rowIdx)
                    If item.LanguageEnum = enumLanguage Then
                        Return item
                    End If
                Next
                Return Nothing
            End Get
        End Property
        ''' <summary>
        ''' Loaded on first use. Dictionary.Add throws if the provider returns two languages with
        ''' the same enum value.
        ''' </summary>
        Private ReadOnly Property LanguageDict As Dictionary(Of Languages, Fundamentals.Model.Localization.Language)
            Get
                If _LanguageDict Is Nothing Then
                    Dim languageList As Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Localization.Language)
                    languageList = Fundamentals.Model.Localization.Language.LoadAll(My.MyApplication.Provider, True)
                    _LanguageDict = New Dictionary(Of Languages, Fundamentals.Model.Localization.Language)
                    For Each languageItem As Fundamentals.Model.Localization.Language In languageList
                        _LanguageDict.Add(languageItem.Language, languageItem)
                    Next
                End If
                Return _LanguageDict
            End Get
        End Property
        ''' <summary>
        ''' Read from the label's type on every call, so it follows the change made in the Label
        ''' setter. It needs Label to be set.
        ''' </summary>
        Private ReadOnly Property IsUserCreated As Boolean
            Get
                Return (Me.Label.TypeLabel = Fundamentals.Model.Localization.Label.enTypeLabel.UserCreated)
            End Get
        End Property

        '###########################################################################################
        'N can be DialogResult = cancel, but the user change and save the result should be DialogResult = OK
        Property Result As DialogResult
            Get
                Return _Result
            End Get
            Set(value As DialogResult)
                _Result = value
            End Set
        End Property

        Private ReadOnly Property CheckedNamesDict As Dictionary(Of String, Boolean)
            Get
                Return _CheckedNamesDict
            End Get
        End Property
        Private Function CheckName(ByVal name As String) As Boolean
            If CheckedNamesDict Is Nothing Then _CheckedNamesDict = New Dictionary(Of String, Boolean)
            If CheckedNamesDict.ContainsKey(name) Then
                Return CheckedNamesDict.Item(name)
            Else
                Dim ret As Boolean
                ret = Fundamentals.Model.Localization.Label.CheckName(My.MyApplication.Provider, name)
                CheckedNamesDict.Add(name, ret)
                Return ret
            End If
        End Function
        ''' <summary>
        ''' The grid is detached before the binding source is repointed, and AutoGenerateColumns is
        ''' turned off so that the designer columns stay, addressed by their GridColumns position.
        ''' </summary>
        Private Sub FillLabelItems()
            Me.AliasTextBox.Text = Me.Label.Alias
            LanguageTextDGV.DataSource = Nothing
            LabelItemBindingSource.DataSource = GetLanguageLabelTextList
            LanguageTextDGV.AutoGenerateColumns = False
            LanguageTextDGV.DataSource = LabelItemBindingSource
            ' The original column is editable only for user-created labels; the custom column is
            ' hidden for them.
            LanguageTextDGV.Columns(GridColumns.OriginalItem).ReadOnly = Not Me.IsUserCreated
            LanguageTextDGV.Columns(GridColumns.CustomItem).Visible = Not Me.IsUserCreated
            LanguageTextDGV.Refresh()
        End Sub

        ''' <summary>
        ''' Runs the same path as the Save button, then reports the IsValidated flag that
        ''' ValidateAll left behind.
        ''' </summary>
        Public Overrides Function ValidateAndSave() As Boolean
            SaveButton_Click(Nothing, Nothing)
            Return IsValidated
        End Function
        ''' <summary>
        ''' Both buttons are disabled while saving, and the Finally block restores them even if
        ''' saving throws. A valid label that has changed sets Result to OK, marks the change
        ''' tracker and saves. A valid label with no changes takes the cancel path instead. An
        ''' invalid label stays open with its error markers shown.
        ''' </summary>
        Private Sub SaveButton_Click(sender As System.Object, e As System.EventArgs) Handles SaveButton.Click
            Try
                SaveButton.Enabled = False
                DeleteCustomButton.Enabled = False
                Me.Refresh()
                LoadFromGridToLabelItems()
                ValidateAll()
                If IsValidated Then
                    If ObjectHasBeenAltered(False) Then
                        Result = DialogResult.OK
                        Client.LabelEditChangeTracker.MarkChanged()
                        SaveAndClose()
                    Else
                        ExitButton_Click(sender, e)
                    End If
                End If
            Finally
                SaveButton.Enabled = True
                DeleteCustomButton.Enabled = Not Me.IsUserCreated
            End Try
        End Sub
        ''' <summary>
        ''' With no label assigned, focus starts in the alias box.
        ''' </summary>
        Protected Overrides Sub OnLoad(e As EventArgs)
            If Me.Label Is Nothing Then
                AliasTextBox.Select()
            End If
            MyBase.OnLoad(e)
        End Sub
        ''' <summary>
        ''' After a successful save, the hosting window is closed only when it is a
        ''' DocumentBaseHost.
        ''' </summary>
        Protected Overrides Sub AfterSaveSuccess()
            MyBase.AfterSaveSuccess()
            If TypeOf Me.ParentForm Is DocumentBaseHost Then
                Me.ParentForm.Close()
            End If
        End Sub

        ''' <summary>
        ''' Grid edits are written back into the label objects before closing, even though nothing
        ''' is saved here.
        ''' </summary>
        Private Sub ExitButton_Click(sender As System.Object, e As System.EventArgs) Handles ExitButton.Click
            LoadFromGridToLabelItems()
            Close()
        End Sub

        '###########################################################################################
        Private Sub ValidateAll() Handles Me.BeforeClosing
            ' Handles BeforeClosing as well as being called from Save, so validation also runs
            ' when the document closes. IsValidated starts at True, and each failed rule sets it
            ' to False. Rows(0) is used for row-level errors, so the grid is expected to have at
            ' least one language row.
            Dim errorText As String = String.Empty

            LoadFromGridToLabelItems()
            IsValidated = True

            errorText = String.Empty
            LanguageTextDGV.Rows(0).Cells(0).ErrorText = String.Empty

            ' Alias rules apply only to new labels. Example: "" gives the mandatory-field error;
            ' "@USR_" alone fails the prefix rule because nothing follows the prefix; "@USR_Title"
            ' passes both checks and then goes to the existence lookup.
            If IsNewLabel Then
                Dim aliasOk As Boolean = True
                If String.IsNullOrEmpty(AliasTextBox.Text.Trim) Then
                    errorText = Client.Label.GetLabel("@General_FieldIsMandatory")
                    aliasOk = False
                ElseIf AliasTextBox.Text.Trim.StartsWith(CUSTOM_ALIAS_START_TEXT) = False OrElse String.IsNullOrEmpty(AliasTextBox.Text.Trim.Substring(CUSTOM_ALIAS_START_TEXT.Length).Trim) Then
                    If Not errorText = String.Empty Then errorText &= vbNewLine
                    errorText &= Client.Label.GetLabel("@Labels_AliasMustBeginWith", {"&NO_ALIAS_" & CUSTOM_ALIAS_START_TEXT})
                    aliasOk = False
                End If
                If aliasOk Then
                    ' An existing alias replaces any earlier message rather than being appended to
                    ' it.
                    If IsNewLabel AndAlso CheckName(AliasTextBox.Text.Trim) Then
                        errorText = Client.Label.GetLabel("@Labels_AliasAlreadyExists")
                        aliasOk = False
                    End If
                End If
                ' Setting an empty error text removes the error marker from the alias box.
                DocumentBaseErrorProvider.SetError(AliasTextBox, errorText)
                If aliasOk = False Then
                    IsValidated = False
                End If
            End If
            ' A user-created label needs original text in at least one language. The loop stops at
            ' the first non-blank cell, and if every row is blank the error is placed on the first
            ' row's language cell.
            If Me.IsUserCreated = True Then
                Dim anyNewLabel As Boolean
                For Each aRow As DataGridViewRow In LanguageTextDGV.Rows
                    Dim canBeNullOriginalText As String = String.Empty
                    If (Not aRow.Cells(GridColumns.OriginalItem).Value Is Nothing AndAlso Not String.IsNullOrEmpty(aRow.Cells(GridColumns.OriginalItem).Value.ToString.Trim)) Then
                        canBeNullOriginalText = aRow.Cells(GridColumns.OriginalItem).Value.ToString.Trim
                        anyNewLabel = True
                        Exit For
                    End If
                Next
                If anyNewLabel = False Then
                    errorText = Client.Label.GetLabel("@LabelEditor_OneLabelMustExist")
                Else
                    errorText = String.Empty
                End If
                LanguageTextDGV.Rows(0).Cells(GridColumns.LanguageName).ErrorText = errorText
                IsValidated = IsValidated And anyNewLabel
            Else
                ' For other labels, each row is checked on its own. A custom text without an
                ' original text gets a required-field message on the custom cell; only the length
                ' check below sets IsValidated to False.
                For Each aRow As DataGridViewRow In LanguageTextDGV.Rows
                    Dim canBeNullOriginalText As String = String.Empty
                    Dim canBeNullCustomText As String = String.Empty
                    If (Not aRow.Cells(GridColumns.OriginalItem).Value Is Nothing AndAlso Not String.IsNullOrEmpty(aRow.Cells(GridColumns.OriginalItem).Value.ToString.Trim)) Then
                        canBeNullOriginalText = aRow.Cells(GridColumns.OriginalItem).Value.ToString.Trim
                    End If
                    If (Not aRow.Cells(GridColumns.CustomItem).Value Is Nothing AndAlso Not String.IsNullOrEmpty(aRow.Cells(GridColumns.CustomItem).Value.ToString.Trim)) Then
                        canBeNullCustomText = aRow.Cells(GridColumns.CustomItem).Value.ToString.Trim
                    End If
                    Dim originalItemError As String = String.Empty

                    If String.IsNullOrEmpty(canBeNullOriginalText) AndAlso Not String.IsNullOrEmpty(canBeNullCustomText) Then
                        originalItemError = Client.Label.GetLabel("@General_ValidateRequiredField")
                    End If
                    ' The limit of 1,000,000 characters is the same one enforced while typing in
                    ' CellValidating.
                    If Not String.IsNullOrEmpty(canBeNullCustomText) AndAlso canBeNullCustomText.Length > 1000000 Then
                        Dim itemError As String = Client.Label.GetLabel("@General_TextCannotContainMore", {1000000.ToString()})
                        If Not String.IsNullOrEmpty(originalItemError) Then
                            originalItemError &= vbNewLine & itemError
                        Else
                            originalItemError = itemError
                        End If
                        IsValidated = False

                    End If
                    aRow.Cells(GridColumns.CustomItem).ErrorText = originalItemError
                Next
            End If
        End Sub
        ''' <summary>
        ''' Applies localized captions. The tooltips append the keyboard shortcut hints to the
        ''' localized button text.
        ''' </summary>
        Private Sub ControlLabelRender() Handles Me.LabelRender
            Me.SaveButton.Text = Client.Label.GetLabel("@General_Save")
            Me.SaveButton.Tooltip = SaveButton.Text & " (Ctrl + S)"

            Me.AliasLabel.Text = Client.Label.GetLabel("@General_Name")
            Me.ExitButton.Text = Client.Label.GetLabel("@General_Cancel")
            Me.ExitButton.Tooltip = ExitButton.Text & " (Alt + F4; Esc)"
            Me.EditTextButtonItem.Text = Client.Label.GetLabel("@General_Edit")
            Me.DeleteCustomButton.Text = Client.Label.GetLabel("@General_RemoveCustomLabel")

            Me.LanguageTextDGV.Columns(GridColumns.LanguageName).HeaderText = Client.Label.GetLabel("@General_Language")
            Me.LanguageTextDGV.Columns(GridColumns.OriginalItem).HeaderText = Client.Label.GetLabel("@Labels_Labels")
            Me.LanguageTextDGV.Columns(GridColumns.CustomItem).HeaderText = Client.Label.GetLabel("@Labels_CustomLabel")

        End Sub
        Private Sub LanguageTextDGV_CellPainting(sender As System.Object, e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles LanguageTextDGV.CellPainting

        End Sub
        ''' <summary>
        ''' A custom cell becomes read-only when its row has no original text, so an override can
        ''' only be typed where an original exists. Nothing here sets ReadOnly back to False.
        ''' </summary>
        Private Sub LanguageTextDGV_CellEnter(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles LanguageTextDGV.CellEnter
            If e.RowIndex >= 0 AndAlso e.ColumnIndex = GridColumns.CustomItem Then
                Dim originalLabelItemText As String = String.Empty
                If String.IsNullOrEmpty(LanguageTextDGV.Rows(e.RowIndex).Cells(GridColumns.OriginalItem).Value.ToString) = False Then
                    originalLabelItemText = LanguageTextDGV.Rows(e.RowIndex).Cells(GridColumns.OriginalItem).Value.ToString
                End If
                If String.IsNullOrEmpty(originalLabelItemText) Then
                    LanguageTextDGV.Rows(e.RowIndex).Cells(e.ColumnIndex).ReadOnly = True
                End If
            End If
        End Sub
        ''' <summary>
        ''' Checks the column that is editable in the current mode. A text longer than 1,000,000
        ''' characters shows a message, and setting Cancel keeps the user in the cell.
        ''' </summary>
        Private Sub LanguageTextDGV_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles LanguageTextDGV.CellValidating
            If e.RowIndex >= 0 Then
                Dim columnIdx As Integer
                If Me.IsUserCreated Then
                    columnIdx = GridColumns.OriginalItem
                Else
                    columnIdx = GridColumns.CustomItem
                End If
                If e.ColumnIndex = columnIdx Then
                    Dim newRowText As String = String.Empty
                    newRowText = LanguageTextDGV.Rows(LanguageTextDGV.CurrentCell.RowIndex).Cells(columnIdx).EditedFormattedValue.ToString
                    If newRowText Is Nothing Then newRowText = String.Empty
                    Dim errorMessage As String = String.Empty
                    Dim showMessage As Boolean = False
                    If Not String.IsNullOrEmpty(newRowText) AndAlso newRowText.Length > 1000000 Then
                        errorMessage = Client.Label.GetLabel("@General_TextCannotContainMore", {1000000.ToString})
                        showMessage = True
                    End If

                    If showMessage Then
                        MsgBox(errorMessage)
                        e.Cancel = True
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Copies the edited value into the cell's Value when the editable cell is left, so the
        ''' bound row object holds the text before a button click reads it.
        ''' </summary>
        Private Sub LanguageTextDGV_CellLeave(sender As Object, e As DataGridViewCellEventArgs) Handles LanguageTextDGV.CellLeave
            If (Not Me.IsUserCreated AndAlso e.ColumnIndex = GridColumns.CustomItem) OrElse (Me.IsUserCreated AndAlso e.ColumnIndex = GridColumns.OriginalItem) Then
                Dim columnIdx As Integer
                If Me.IsUserCreated Then
                    columnIdx = GridColumns.OriginalItem
                Else
                    columnIdx = GridColumns.CustomItem
                End If
                Dim row As DataGridViewRow = LanguageTextDGV.Rows(e.RowIndex)
                Dim newRowText As String = String.Empty

                newRowText = row.Cells(columnIdx).EditedFormattedValue.ToString
                If newRowText Is Nothing Then newRowText = String.Empty
                row.Cells(columnIdx).Value = newRowText
                LanguageTextDGV.Refresh()
            End If
        End Sub

        ''' <summary>
        ''' A new label gets its trimmed alias and is saved before its items are written back, then
        ''' the label is saved again with the grid contents. The application's last-update timestamp
        ''' setting is then set to now. Any exception is shown in a message box, and ObjectSaved is
        ''' not set to True.
        ''' </summary>
        Private Sub LabelItem_FieldEdit_SaveObject(ByVal sender As Object, ByVal e As BaseClasses.GartaNiaObjectDocumentBase.SaveObjectEventArgs) Handles Me.SaveObject
            Try
                If IsNewLabel Then
                    _Label.Alias = AliasTextBox.Text.Trim
                    _Label.Save()
                End If
                LoadFromGridToLabelItems()
                Me.Label.Save()
                Fundamentals.Model.Settings.FixSettingsDateTimeAsTimeStamp(My.MyApplication.Provider, Fundamentals.Model.Setting.SettingEnum.ApplicationLastUpdateTimeStamp, DateTime.Now)
                e.ObjectSaved = True
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try
        End Sub

        ''' <summary>
        ''' Only the grid cells are cleared here. The custom items are removed when
        ''' LoadFromGridToLabelItems later sees the empty texts, while Result and the change tracker
        ''' are updated right away.
        ''' </summary>
        Private Sub DeleteCustomButton_Click(sender As System.Object, e As System.EventArgs) Handles DeleteCustomButton.Click
            If IsNewLabel = False Then
                ClearCustomText()
                Result = DialogResult.OK
                Client.LabelEditChangeTracker.MarkChanged()
            End If
        End Sub
        Private Sub ClearCustomText()
            Dim row As DataGridViewRow
            For Each row In LanguageTextDGV.Rows
                row.Cells(GridColumns.CustomItem).Value = String.Empty
            Next
        End Sub

        ''' <summary>
        ''' Opens the larger text editor on the current row's editable column, starting from its
        ''' uncommitted edited value. On OK, line breaks are normalized and the result is written to
        ''' the cell.
        ''' </summary>
        Private Sub EditTextButtonItem_Click(sender As Object, e As EventArgs) Handles EditTextButtonItem.Click
            If LanguageTextDGV.CurrentCell IsNot Nothing AndAlso LanguageTextDGV.CurrentCell.RowIndex >= 0 Then
                Dim columnIdx As Integer
                If Me.IsUserCreated Then
                    columnIdx = GridColumns.OriginalItem
                Else
                    columnIdx = GridColumns.CustomItem
                End If
                Dim EditText As String = String.Empty
                EditText = LanguageTextDGV.Rows(LanguageTextDGV.CurrentCell.RowIndex).Cells(columnIdx).EditedFormattedValue.ToString
                If EditText Is Nothing Then EditText = String.Empty
                Dim LabelTextEditDlg As New LabelTextEditor
                LabelTextEditDlg.EditedText = EditText
                LabelTextEditDlg.ShowDialog()
                If LabelTextEditDlg.DialogResult = Windows.Forms.DialogResult.OK Then
                    EditText = LabelTextEditDlg.EditedText
                    EditText = FixBreakLines(EditText)
                    LanguageTextDGV.Rows(LanguageTextDGV.CurrentCell.RowIndex).Cells(columnIdx).Value = EditText
                End If
            End If
        End Sub
        ''' <summary>
        ''' Turns each bare LF into CRLF and leaves existing CRLF pairs alone. Example: "a\nb" finds
        ''' LF at index 1 with 'a' before it, becomes "a\r\nb", and the next search starts at index
        ''' 3, past the moved LF. For "a\r\nb" the CR check passes, and searching resumes at index
        ''' 3. An LF at index 0 counts as bare.
        ''' </summary>
        Private Function FixBreakLines(txt As String) As String
            If String.IsNullOrEmpty(txt) Then Return txt
            Dim index As Integer = -1
            index = txt.IndexOf(ControlChars.Lf, 0)
            While index >= 0
                Dim startIndex As Integer = 1
                Dim beforeHasReturn As Boolean
                If index > 0 Then
                    beforeHasReturn = txt.Chars(index - 1) = ControlChars.Cr
                Else
                    beforeHasReturn = False
                End If
                If beforeHasReturn = False Then
                    txt = txt.Substring(0, index) & vbNewLine & txt.Substring(index + 1)
                    startIndex = 2
                End If
                index = txt.IndexOf(ControlChars.Lf, index + startIndex)
            End While

            Return txt
        End Function

        ''' <summary>
        ''' One grid row. The texts default to empty strings, so a language without an item shows a
        ''' blank cell rather than a null.
        ''' </summary>
        Private Class LanguageLabelText
            Sub New(languageEnum As Languages, languageName As String)
                Me.LanguageEnum = languageEnum
                Me.LanguageName = languageName
            End Sub
            Public Property LanguageEnum As Languages
            Public Property LanguageName As String
            Public Property OriginalText As String = String.Empty
            Public Property CustomText As String = String.Empty
        End Class
        ''' <summary>
        ''' The bindable list behind the grid. Item returns the first row for a language, or Nothing
        ''' when the list is empty or has no such row.
        ''' </summary>
        Private Class LanguageLabelTextList
            Inherits Fundamentals.Objects.BindingListBase(Of LanguageLabelText)
            Public Sub New()
            End Sub
            Public Function Item(enumLanguage As Languages) As LanguageLabelText
                If Me.Count <= 0 Then Return Nothing
                For Each s In Items
                    If s.LanguageEnum = enumLanguage Then
                        Return s
                    End If
                Next
                Return Nothing
            End Function
        End Class

        Private Enum ExistsLabelItems
            NoItems = 0
            OnlyOriginal = 1
            Both = 3
        End Enum
        ''' <summary>
        ''' The ordinal positions must match the order of the designer's grid columns, because cells
        ''' and columns are indexed by these values.
        ''' </summary>
        Private Enum GridColumns
            LanguageEnum
            LanguageName
            OriginalItem
            CustomItem
        End Enum
    End Class
End Namespace
