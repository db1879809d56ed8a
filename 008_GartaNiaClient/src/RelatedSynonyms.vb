' Edits a list of synonyms in a grid and records which ones were added, deleted or edited, so a
' caller can act on the changes rather than the whole list. Assigning Synonyms, or calling Reload,
' fills the grid through FillTable and resets the three change lists. FillTable tags each row with
' its Synonym object. Cell edits write the trimmed word back onto the tagged object. Add creates a
' new Synonym and tracks it as added, while Delete moves an original item to the deleted list or
' drops a new, unsaved one. Validate rejects empty or case-insensitively duplicated words and
' reports the first problem through ErrorProvider.
Imports GartaNia.Client.UserInterface.Forms
Imports GartaNia.Fundamentals.Model

Public Class RelatedSynonyms
    Implements IHotKeysDefinable

    ''' <summary>
    ''' The list shown in the grid; membership in it decides whether a row is an original synonym,
    ''' tracked as edited or deleted, or a new one, tracked as added.
    ''' </summary>
    Private _Synonyms As GartaNiaObjectList(Of Synonym)
    ''' <summary>
    ''' The change lists are created lazily by their getters and are dropped together whenever
    ''' Synonyms is assigned.
    ''' </summary>
    Private _AddedSynonyms As GartaNiaObjectList(Of Synonym)
    Private _DeletedSynonyms As GartaNiaObjectList(Of Synonym)
    Private _EditedSynonyms As GartaNiaObjectList(Of Synonym)
    Private _ErrorProvider As ErrorProvider
    ''' <summary>
    ''' While False, CellValueChanged does no bookkeeping, so values written by code are not taken
    ''' as user edits.
    ''' </summary>
    Private _EventsEnabled As Boolean = True

#Region "Public properties"

    Public Property Synonyms As GartaNiaObjectList(Of Synonym)
        Get
            ' Creating an empty list on first read means FillTable and Contains never work on
            ' Nothing.
            If _Synonyms Is Nothing AndAlso _Synonyms Is Nothing Then
                _Synonyms = New GartaNiaObjectList(Of Synonym)
            End If
            Return _Synonyms
        End Get
        Set(value As GartaNiaObjectList(Of Synonym))
            ' The old change lists referred to the previous list, so they are discarded before the
            ' grid is refilled with events off.
            EventsEnabled = False
            _Synonyms = value
            _AddedSynonyms = Nothing
            _DeletedSynonyms = Nothing
            _EditedSynonyms = Nothing
            FillTable()
            EventsEnabled = True
        End Set
    End Property

    Public Property AddedSynonyms As GartaNiaObjectList(Of Synonym)
        Get
            If _AddedSynonyms Is Nothing Then
                _AddedSynonyms = New GartaNiaObjectList(Of Synonym)
            End If
            Return _AddedSynonyms
        End Get
        Set(value As GartaNiaObjectList(Of Synonym))
            _AddedSynonyms = value
        End Set
    End Property

    Public Property DeletedSynonyms As GartaNiaObjectList(Of Synonym)
        Get
            If _DeletedSynonyms Is Nothing Then
                _DeletedSynonyms = New GartaNiaObjectList(Of Synonym)
            End If
            Return _DeletedSynonyms
        End Get
        Set(value As GartaNiaObjectList(Of Synonym))
            _DeletedSynonyms = value
        End Set
    End Property

    Public Property EditedSynonyms As GartaNiaObjectList(Of Synonym)
        Get
            If _EditedSynonyms Is Nothing Then
                _EditedSynonyms = New GartaNiaObjectList(Of Synonym)
            End If
            Return _EditedSynonyms
        End Get
        Set(value As GartaNiaObjectList(Of Synonym))
            _EditedSynonyms = value
        End Set
    End Property

    Public Property ErrorProvider As ErrorProvider
        Get
            If _ErrorProvider Is Nothing Then
                _ErrorProvider = New ErrorProvider
            End If
            Return _ErrorProvider
        End Get
        Set(value As ErrorProvider)
            _ErrorProvider = value
        End Set
    End Property

#End Region

#Region "Private properties"

    Private Property EventsEnabled As Boolean
        Get
            Return _EventsEnabled
        End Get
        Set(value As Boolean)
            _EventsEnabled = value
        End Set
    End Property

#End Region

#Region "Constructors"

    Public Sub New()

        MyBase.New()
        InitializeComponent()

    End Sub

    Public Sub New(ByVal synonyms As GartaNiaObjectList(Of Synonym))

        ' Me.New runs InitializeComponent first, so the grid exists before the Synonyms setter
        ' fills it.
        Me.New()
        Me.Synonyms = synonyms

    End Sub

#End Region

#Region "Event handlers"

    Private Sub SynonymsViewer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Not DesignMode Then
            ControlLabelRender()
            ' The grid is refilled even if the setter already did so, and here events are on; this
            ' is harmless because each row gets its Tag only after its value is written, so
            ' CellValueChanged finds no Synonym.
            FillTable()
            CheckButtons()
            SetHotKeys()
        End If

    End Sub

    Public Sub AddButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddButton.Click

        AddNewSynonym()
        CheckButtons()

    End Sub

    Public Sub DeleteButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteButton.Click

        DeleteSelectedSynonym()
        CheckButtons()

    End Sub

    Private Sub RelatedSynonymsGrid_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles RelatedSynonymsGrid.CellValueChanged
        If Not EventsEnabled Then Return
        If e.RowIndex < 0 Then Return
        Dim row = RelatedSynonymsGrid.Rows(e.RowIndex)
        ' The Tag holds the Synonym placed there by FillTable or AddNewSynonym; a row without one
        ' is ignored.
        Dim editedSynonym = DirectCast(row.Tag, Synonym)
        If editedSynonym IsNot Nothing Then
            ' A cleared cell becomes an empty string, and "  cat " is stored as "cat".
            editedSynonym.Word = CType(row.Cells(WordColumn.Index).Value, String)
            If editedSynonym.Word Is Nothing Then
                editedSynonym.Word = String.Empty
            Else
                editedSynonym.Word = editedSynonym.Word.Trim()
            End If
            ' Only original synonyms are recorded as edited, and only once; new ones are already
            ' in AddedSynonyms, which carries their latest Word.
            If Synonyms.Contains(editedSynonym) AndAlso Not EditedSynonyms.Contains(editedSynonym) Then
                EditedSynonyms.Add(editedSynonym)
            End If
        End If
    End Sub

    Private Sub RelatedSynonymsGrid_SelectionChanged(sender As Object, e As EventArgs) Handles RelatedSynonymsGrid.SelectionChanged
        CheckButtons()
    End Sub

#End Region

#Region "Public Methods"

    Public Sub Reload(ByVal synonyms As GartaNiaObjectList(Of Synonym))

        ' The setter already resets the change lists; the getters below then recreate them empty.
        Me.Synonyms = synonyms
        AddedSynonyms.Clear()
        DeletedSynonyms.Clear()
        EditedSynonyms.Clear()
        FillTable()
        CheckButtons()

    End Sub

    Public Function Validate() As Boolean
        Dim result As Boolean = True
        ErrorProvider.Clear()
        ' Committing the cell being edited makes its current text part of the check.
        RelatedSynonymsGrid.EndEdit()
        For Each row As DataGridViewRow In RelatedSynonymsGrid.Rows
            Dim word As String = CType(row.Cells(WordColumn.Index).Value, String)
            If word IsNot Nothing Then
                word = word.Trim()
            End If
            If String.IsNullOrEmpty(word) Then
                result = False
                ErrorProvider.SetError(Me, Label.GetLabel("@General_EmptyRowsAreNotAllowed"))
                Exit For
            End If
            ' Each row is compared with every other row, trimmed and ignoring case; for example,
            ' "Cat" and " cat" compare as equal and fail.
            For Each otherRow As DataGridViewRow In RelatedSynonymsGrid.Rows
                If row.Index <> otherRow.Index Then
                    If String.Compare(word, If(CType(otherRow.Cells(WordColumn.Index).Value, String), String.Empty).Trim(), True) = 0 Then
                        result = False
                        ErrorProvider.SetError(Me, Label.GetLabel("@General_DuplicatedRowsAreNotAllowed"))
                        Exit For
                    End If
                End If
            Next
            ' The inner Exit For leaves only the comparison loop, so the outer loop is stopped
            ' here.
            If Not result Then
                Exit For
            End If
        Next
        Return result
    End Function

#End Region

#Region "Private Functions"

    Private Sub ControlLabelRender()

        WordColumn.HeaderText = Label.GetLabel("@General_Synonyms")

    End Sub

    Private Sub CheckButtons()

        ' The Delete button is enabled only when a row is selected; DeleteSelectedSynonym also
        ' returns early when none is.
        DeleteButton.Enabled = (RelatedSynonymsGrid.SelectedRows.Count > 0)

    End Sub

    Private Sub FillTable()

        ' Clearing first keeps repeated fills from the setter, Load and Reload from stacking
        ' duplicate rows.
        RelatedSynonymsGrid.Rows.Clear()
        For Each item In Synonyms
            Dim index As Integer = RelatedSynonymsGrid.Rows.Add()
            Dim row As DataGridViewRow = RelatedSynonymsGrid.Rows(index)
            row.Cells(WordColumn.Index).Value = item.Word
            row.Tag = item
        Next

    End Sub

    Private Sub AddNewSynonym()

        Dim newSynonym As Synonym = Synonym.Create(My.MyApplication.Provider)

        ' Committing the pending edit first lets CellValueChanged record it against its own row
        ' before the new row is added.
        RelatedSynonymsGrid.EndEdit()
        Dim index As Integer = RelatedSynonymsGrid.Rows.Add()
        Dim row As DataGridViewRow = RelatedSynonymsGrid.Rows(index)
        row.Cells(WordColumn.Index).Value = newSynonym.Word
        row.Tag = newSynonym
        ' Selecting only the new row makes a following Delete act on it.
        For Each i As DataGridViewRow In RelatedSynonymsGrid.Rows
            i.Selected = (i.Index = index)
        Next
        RelatedSynonymsGrid.CurrentCell = RelatedSynonymsGrid.Rows(index).Cells(0)
        RelatedSynonymsGrid.BeginEdit(True)
        RelatedSynonymsGrid.FirstDisplayedScrollingRowIndex = index
        ' Because the new item is not in Synonyms, later edits to it never enter EditedSynonyms.
        AddedSynonyms.Add(newSynonym)

    End Sub

    Private Sub DeleteSelectedSynonym()

        If RelatedSynonymsGrid.SelectedRows.Count = 0 Then Return
        ' Only the first selected row is removed per call.
        Dim row = RelatedSynonymsGrid.SelectedRows(0)
        Dim selectedSynonym As Synonym = DirectCast(row.Tag, Synonym)
        ' Deleting an original item supersedes any edit to it, so it leaves EditedSynonyms; a new
        ' item is simply forgotten and ends up in no list.
        If Synonyms.Contains(selectedSynonym) Then
            DeletedSynonyms.Add(selectedSynonym)
            If EditedSynonyms.Contains(selectedSynonym) Then
                EditedSynonyms.Remove(selectedSynonym)
            End If
        Else
            If AddedSynonyms.Contains(selectedSynonym) Then
                AddedSynonyms.Remove(selectedSynonym)
            End If
        End If
        RelatedSynonymsGrid.Rows.Remove(row)

    End Sub

#End Region

#Region "IHotKeysDefinable"

    ''' <summary>
    ''' Runs from Load, outside design mode, after the buttons exist.
    ''' </summary>
    Public Sub SetHotKeys() Implements IHotKeysDefinable.SetHotKeys
        HotKeysManager.RewriteToolTipByActionWithoutSetShortcut(Me.DeleteButton, HotKeys.HotKey.HotKeyAction.Delete)
        HotKeysManager.RewriteToolTipByActionWithoutSetShortcut(Me.AddButton, HotKeys.HotKey.HotKeyAction.Add)
    End Sub


#End Region

End Class
