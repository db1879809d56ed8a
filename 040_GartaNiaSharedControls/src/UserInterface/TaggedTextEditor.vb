' Provides a text box whose context menu inserts tags into the text at the caret. Initialize must
' run first: it creates the MenuLoader, which fills the menu and calls back MenuItemSelected or
' MenuItemSelected1 with the chosen item. The screen cursor position is recorded when the menu
' opens and restored after an item is chosen. Validation of the text box is forwarded as
' CustomValidating.
Imports System.Workflow.ComponentModel
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Workflow.Common.Enums

Namespace UserInterface
Public Class TaggedTextEditor
    Implements IObjectWithMenu
    Public Event CustomValidating()

    Public Property Multiline As Boolean
        Get
            Return TaggedTextBoxX.Multiline
        End Get
        Set(value As Boolean)
            TaggedTextBoxX.Multiline = value
        End Set
    End Property

    Public Property BrowseButtonVisible As Boolean
        Get
            Return BrowseButtonX.Visible
        End Get
        Set(value As Boolean)
            BrowseButtonX.Visible = value
        End Set
    End Property

    Public Property RecordId As Integer

    Private Property CurrentTableId As TableId

    Public Property TaggedText As String
        Get
            Return If(TaggedTextBoxX.Text Is Nothing, String.Empty, TaggedTextBoxX.Text)
        End Get
        Set(value As String)
            TaggedTextBoxX.Text = value
        End Set
    End Property

    Public Property CursorPosition As Point
    Public Property WindowsCursorPosition As Point

    Private _DnoLinkAllowed As Boolean = False
    Public Property DnoLinkAllowed As Boolean
        Get
            Return _DnoLinkAllowed
        End Get
        Set(value As Boolean)
            _DnoLinkAllowed = value
            ' Relies on MenuLoader, which is created in Initialize, so set this after calling
            ' Initialize. Setting it to False does not remove an entry already added.
            If _DnoLinkAllowed Then MenuLoader.AddDnoLink(TaggedContextMenu)
        End Set
    End Property

    Private _DnoLinkTaskAllowed As Boolean = False
    Public Property DnoLinkTaskAllowed As Boolean
        Get
            Return _DnoLinkTaskAllowed
        End Get
        Set(value As Boolean)
            _DnoLinkTaskAllowed = value
            ' Follows the same rules as DnoLinkAllowed, for the task link entry.
            If _DnoLinkTaskAllowed Then MenuLoader.AddDnoLinkTask(TaggedContextMenu)
        End Set
    End Property

    Private Property EventNumberToActivity As Dictionary(Of Integer?, System.Workflow.ComponentModel.Activity)

    Private MenuLoader As MenuLoader

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        TaggedTextBoxX.ContextMenuStrip = TaggedContextMenu
        ' Saves the screen cursor position whenever the menu opens, so item selection can move the
        ' cursor back to it.
        AddHandler TaggedContextMenu.Opening, Sub(s, ev) WindowsCursorPosition = Cursor.Position

        TaggedTextBoxX.DataBindings.DefaultDataSourceUpdateMode = DataSourceUpdateMode.OnPropertyChanged
        ' Binds the text box's Text to this control's own TaggedText, updating on each property
        ' change rather than on validation.
        TaggedTextBoxX.DataBindings.Add("Text", Me, "TaggedText")
    End Sub

    Public Sub Initialize(ByVal tableId As TableId, workflowVersionProperties As GartaNiaObjectList(Of WorkflowVersionProperty))
        CurrentTableId = tableId
        MenuLoader = New MenuLoader(Me, CurrentTableId, workflowVersionProperties)
        MenuLoader.RenderTaggedTextEditorMenu(TaggedContextMenu)
    End Sub

    Private Sub TaggedTextBoxX_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TaggedTextBoxX.MouseDown
        If e.Button = MouseButtons.Right Then
            WindowsCursorPosition = Cursor.Position
            ' Opens the menu at the click point in text box coordinates, and GetStartPoint records
            ' that point in CursorPosition.
            TaggedContextMenu.Show(TaggedTextBoxX, GetStartPoint(e))
        End If
    End Sub

    Public Function GetStartPoint(ByVal e As System.Windows.Forms.MouseEventArgs) As Point
        CursorPosition = New Point(e.X, e.Y)
        Return CursorPosition
    End Function

    Public Sub MenuItemSelected(ByVal item As ComboItem) Implements IObjectWithMenu.MenuItemSelected
        ' Tags are wrapped in square brackets around the item's ToTagString result.
        InsertText("[" & item.ToTagString() & "]")
        Cursor.Position = WindowsCursorPosition
        TaggedContextMenu.Close()
    End Sub

    Public Sub MenuItemSelected1(ByVal item As String) Implements IObjectWithMenu.MenuItemSelected
        InsertText(item)
        Cursor.Position = WindowsCursorPosition
        TaggedContextMenu.Close()
    End Sub

    Public Sub InsertText(ByVal textToInsert As String)
        Dim start = TaggedTextBoxX.SelectionStart
        ' Selects the character after the caret, or nothing when the caret is at the end. If the
        ' caret is past the start and a character was selected, the selection shifts back one to
        ' the preceding character, which is replaced by itself plus the new text. For example,
        ' with "abcd" and the caret at 2, "b" becomes "b[X]", giving "ab[X]cd" and a caret of 2 +
        ' 3 + 1 - 1 = 5.
        TaggedTextBoxX.SelectionLength = 1
        If TaggedTextBoxX.SelectionStart > 0 Then
            'CR line break doesn't seem to count, have to account for it manually
            Dim lineBreakCount = 0
            If Not String.IsNullOrEmpty(TaggedTextBoxX.SelectedText) Then lineBreakCount = 1
            TaggedTextBoxX.SelectionStart -= lineBreakCount
            TaggedTextBoxX.SelectedText &= textToInsert
            TaggedTextBoxX.SelectionStart = start + textToInsert.Length + 1 - lineBreakCount
        Else
            ' At position 0 the text is put before the selected first character, and the caret
            ' lands just after the inserted text.
            TaggedTextBoxX.SelectedText = textToInsert & TaggedTextBoxX.SelectedText
            TaggedTextBoxX.SelectionStart = textToInsert.Length
        End If
    End Sub

    Private Sub TaggedTextEditor_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        BrowseButtonX.Text = Label.GetLabel("@General_Browse")
    End Sub

    Private Sub TaggedTextBoxX_KeyDown(sender As Object, e As KeyEventArgs) Handles TaggedTextBoxX.KeyDown
        ' Ctrl+A selects the whole text.
        If e.Control AndAlso e.KeyCode = Keys.A Then
            TaggedTextBoxX.SelectAll()
        End If
    End Sub

    Private Sub TaggedTextBoxX_Validating() Handles TaggedTextBoxX.Validating
        ' Passes no event arguments, so handlers cannot cancel validation.
        RaiseEvent CustomValidating()
    End Sub
End Class
End Namespace
