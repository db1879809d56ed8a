' Edit form for one synonym record. The Synonym setter binds the object to the word text box and
' the related-synonyms editor, and keeps a clone so Cancel can undo edits. The Save button
' validates both controls and then calls SaveAndClose. The SaveObject handler checks for a
' duplicate name, copies the editor's added, edited and deleted related synonyms onto the object,
' saves it, reloads it by id and raises ObjectSaved. ValidateAndSave runs the same save path for
' callers and reports the result through SaveSucceeded.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Client.UserInterface.Forms
Imports GartaNia.Client.Controls

Namespace UserInterface.Synonym
Public Class SynonymEditField
    Inherits UserInterface.BaseClasses.GartaNiaObjectDocumentBase
    Implements IHotKeysDefinable

#Region " Constructors and destructors "

    ''' <summary>
    ''' The parameterless constructor leaves Synonym unset, but the title and tab properties read
    ''' it, so it must be assigned before they are used.
    ''' </summary>
    Protected Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Assigns through the property so the bindings, the related editor and the reload clone are
    ''' all set up.
    ''' </summary>
    Public Sub New(ByVal synonym As GartaNia.Fundamentals.Model.Synonym)
        Me.New()
        Me.Synonym = synonym
    End Sub

#End Region

#Region " Public Events"

    Public Event ObjectSaved(ByVal synonym As Fundamentals.Model.Synonym)

#End Region

#Region " Properties "

    ''' <summary>
    ''' A SynonymId of 0 marks a synonym that has never been saved.
    ''' </summary>
    Protected Overrides Function ObjectIsInDatabase() As Boolean
        Return (Synonym.SynonymId <> 0)
    End Function

    Protected Overrides ReadOnly Property TopPanelTitle() As String
        Get
            If Me.ObjectIsInDatabase Then
                Return Me.Synonym.Word
            Else
                Return Label.GetLabel("@General_New")
            End If
        End Get
    End Property

    Protected Overrides ReadOnly Property TopPanelSubTitle() As String
        Get
            If Me.ObjectIsInDatabase Then
                Return String.Empty
            Else
                Return String.Empty
            End If
        End Get
    End Property

    Protected Overrides ReadOnly Property TopPanelImage() As System.Drawing.Bitmap
        Get
            Return My.Resources.Synonyms_32x32
        End Get
    End Property

    Protected Overrides ReadOnly Property TabItemText() As String
        Get
            If Me.ObjectIsInDatabase Then
                Return Me.Synonym.Word
            Else
                Return Label.GetLabel("@General_New")
            End If
        End Get
    End Property

    Protected Overrides ReadOnly Property TabItemImage() As System.Drawing.Bitmap
        Get
            Return My.Resources.Synonyms_16x16
        End Get
    End Property

    Public Property Synonym() As GartaNia.Fundamentals.Model.Synonym
        Get
            Return DirectCast(Me.ObjectData, GartaNia.Fundamentals.Model.Synonym)
        End Get
        Set(ByVal Value As GartaNia.Fundamentals.Model.Synonym)
            ' ObjectData is set first because the BindingSource is then pointed at it and reset to
            ' refresh the bound controls.
            Me.ObjectData = Value
            Me.RelatedSynonymsEditor.Synonyms = Value.RelatedSynonyms
            Me.BindingSource.DataSource = Me.ObjectData
            Me.BindingSource.ResetBindings(False)
            ' The clone is taken after binding, so it holds the state as loaded. ExitButton
            ' restores it when ReloadOnCancel is on, and a successful save replaces it.
            Me.SynonymForReload = Value.Clone
            Me.ClearAllErrrors()
        End Set
    End Property

    Private Property SynonymForReload() As GartaNia.Fundamentals.Model.Synonym

    Public Property FocusOnLoad() As Boolean = True
    ''' <summary>
    ''' When True, Exit reverts unsaved edits and keeps the form open instead of closing it, and the
    ''' button is labelled Cancel.
    ''' </summary>
    Public Property ReloadOnCancel() As Boolean = False

    ''' <summary>
    ''' Set only by the SaveObject handler and read by ValidateAndSave.
    ''' </summary>
    Private Property SaveSucceeded() As Boolean

#End Region

#Region " Private Sub Form Events "

    Private Sub SynonymEditField_LabelRender() Handles Me.LabelRender
        Me.SaveButton.Text = Label.GetLabel("@General_Save")
        If Me.ReloadOnCancel Then
            Me.ExitButton.Text = Label.GetLabel("@General_Cancel")
        Else
            Me.ExitButton.Text = Label.GetLabel("@General_Close")
        End If
        ' Load later calls SetHotKeys, which clears this tooltip and lets HotKeysManager set it.
        Me.SaveButton.Tooltip = Me.SaveButton.Text & " (Ctrl + S)"
        Me.ExitButton.Tooltip = Me.ExitButton.Text & " (Alt + F4; Esc)"

        Me.WordLabel.Text = Label.GetLabel("@General_Name")
        Me.WordTextBox.MaxLength = 255
        Me.RelatedSynonymsLabel.Text = Label.GetLabel("@General_RelatedSynonyms")
    End Sub

    Private Sub SynonymEditField_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If Me.FocusOnLoad Then
            Me.WordTextBox.Select()
        End If

        Me.SetHotKeys()
    End Sub

#End Region

#Region " Private Data Handling "

    Private Sub SynonymEditField_DataBindControls() Handles Me.DataBindControls
        Me.WordTextBox.DataBindings.Add("Text", Me.BindingSource, "Word")

    End Sub

    Private Sub SaveButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveButton.Click
        Try
            ' Disabling the button blocks a second click while saving, and the Finally block
            ' re-enables it even if validation or saving throws.
            Me.SaveButton.Enabled = False
            Me.Refresh()
            Me.ValidateAll()
            If Me.IsValidated Then
                Me.SaveAndClose()
            End If
        Finally
            Me.SaveButton.Enabled = True
        End Try
    End Sub

    Private Sub ExitButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitButton.Click
        If Me.ReloadOnCancel Then
            ' Assigning the clone back goes through the setter, so the controls rebind and a fresh
            ' clone is stored for the next cancel.
            Me.Synonym = Me.SynonymForReload
            Me.Refresh()
            Exit Sub
        End If
        Me.Close()
    End Sub

    Private Sub ClearAllErrrors()
        Me.DocumentBaseErrorProvider.Clear()
        Me.WordTextBox.ClearErrorProvider()
        Me.RelatedSynonymsEditor.ErrorProvider.Clear()
    End Sub

    Public Overrides Function ValidateAndSave() As Boolean
        Me.SaveSucceeded = False
        ' If a save is already running and the button is disabled, this returns False without
        ' saving.
        If Me.SaveButton.Enabled Then
            Me.SaveButton_Click(Nothing, Nothing)
        End If

        Return Me.SaveSucceeded
    End Function

    Private Sub SynonymEditField_SaveObject(ByVal sender As Object, ByVal e As SaveObjectEventArgs) Handles Me.SaveObject
        ' A True result means the name already exists. The handler then returns early, so neither
        ' e.ObjectSaved nor SaveSucceeded is set.
        If Me.Synonym.CheckName Then
            Me.MessageBoxShowThisNameAlreadyExists(False, String.Empty)
            Exit Sub
        End If

        Me.Synonym.DeletedSynonyms = Me.RelatedSynonymsEditor.DeletedSynonyms
        Me.Synonym.AddedSynonyms = Me.RelatedSynonymsEditor.AddedSynonyms
        Me.Synonym.EditedSynonyms = Me.RelatedSynonymsEditor.EditedSynonyms
        Me.Synonym.Save()
        ' Reloading by id replaces the in-memory object with the stored state, including the new
        ' id of a first save.
        Me.Synonym = Fundamentals.Model.Synonym.LoadById(Common.MyApplication.Provider, Me.Synonym.SynonymId)
        If Not (Me.Synonym Is Nothing) Then
            Me.SynonymForReload = Me.Synonym.Clone
            Me.RelatedSynonymsEditor.Reload(Me.Synonym.RelatedSynonyms)
        End If
        e.ObjectSaved = True
        Me.SaveSucceeded = True

        RaiseEvent ObjectSaved(Me.Synonym)
    End Sub

    Private Sub ValidateAll() Handles Me.BeforeClosing
        Me.ClearAllErrrors()
        Me.IsValidated = TextBoxTrim.MandatoryValidatingTextBoxTrim(Me.WordTextBox, True)
        ' Validate is evaluated before the AndAlso, so the editor shows its errors even when the
        ' word box has already failed.
        Me.IsValidated = Me.RelatedSynonymsEditor.Validate AndAlso Me.IsValidated
    End Sub

    Protected Overrides Sub AfterSaveSuccess()
        MyBase.AfterSaveSuccess()
    End Sub

#End Region

#Region " Set HotKeys "

    ''' <summary>
    ''' Called from Load, after the LabelRender tooltips are set.
    ''' </summary>
    Public Sub SetHotKeys() Implements Forms.IHotKeysDefinable.SetHotKeys
        Me.SaveButton.Tooltip = String.Empty
        HotKeysManager.SetToolTipToControl(Me.SaveButton)
        HotKeysManager.SetShortCutForCloseButton(Me.ExitButton)
    End Sub

#End Region

End Class
End Namespace
