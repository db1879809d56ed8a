' A user control that wraps a tagged text box and uses its context menu to insert text or
' bracketed tags. Initialize must run before the menu works: it stores the table id, builds a
' MenuLoader from the table id and workflow version properties, and renders the menu. A
' right-click saves the screen pointer position, and each menu selection inserts text, moves the
' pointer back there and closes the menu. The link properties add extra menu entries through that
' same MenuLoader.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Workflow

Namespace UserInterface
Public Class TaggedHtmlEditor
    Implements IObjectWithMenu

#Region "Properties"
    Public Property RecordId As Integer
    Private Property CurrentTableId As TableId
    Public Property SimpleText As String
        Get
            ' Returns an empty string instead of Nothing, so callers never get Nothing from this
            ' property.
            If TaggedTextBox.SimpleText Is Nothing Then
                Return String.Empty
            Else
                Return TaggedTextBox.SimpleText
            End If
        End Get
        Set(value As String)
            TaggedTextBox.SimpleText = value
        End Set
    End Property
    Public Property HtmlText As String
        Get
            Return TaggedTextBox.Html
        End Get
        Set(value As String)
            TaggedTextBox.Html = value
        End Set
    End Property
    Public Property CursorPosition As System.Drawing.Point
    Public Property WindowsCursorPosition As System.Drawing.Point
    Private _DnoLinkAllowed As Boolean = False
    Public Property DnoLinkAllowed As Boolean
        Get
            Return _DnoLinkAllowed
        End Get
        Set(value As Boolean)
            _DnoLinkAllowed = value
            ' Adds the entry on every assignment of True, not only on a change, and relies on the
            ' MenuLoader that Initialize creates.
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
            If _DnoLinkTaskAllowed Then MenuLoader.AddDnoLinkTask(TaggedContextMenu)
        End Set
    End Property

#End Region

    Private MenuLoader As MenuLoader

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Gives the designer-built menu to the text box so it shows on right-click.
        TaggedTextBox.TextBoxContextMenu = TaggedContextMenu
    End Sub

    Public Sub Initialize(tableId As TableId, workflowVersionProperties As GartaNiaObjectList(Of WorkflowVersionProperty))
        CurrentTableId = tableId
        MenuLoader = New MenuLoader(Me, CurrentTableId, workflowVersionProperties)
        MenuLoader.RenderTaggedTextEditorMenu(TaggedContextMenu)
    End Sub

    Private Sub TaggedTextBox_MouseDown(sender As Object, e As MouseEventArgs) Handles TaggedTextBox.MouseDown
        If (e.Button = MouseButtons.Right) Then
            ' Saves screen coordinates so both selection handlers can put the pointer back here.
            Me.WindowsCursorPosition = System.Windows.Forms.Cursor.Position
        End If
    End Sub

    Public Sub MenuItemSelected(item As ComboItem) Implements IObjectWithMenu.MenuItemSelected
        ' Wraps the item's tag string in brackets, so a tag string X is inserted as [X].
        TaggedTextBox.InsertText("[" & item.ToTagString & "]")
        System.Windows.Forms.Cursor.Position = WindowsCursorPosition
        TaggedContextMenu.Close()
    End Sub

    ''' <summary>
    ''' Second implementation of the same interface member; it inserts the given string as is, with
    ''' no brackets.
    ''' </summary>
    Public Sub MenuItemSelected1(item As String) Implements IObjectWithMenu.MenuItemSelected
        TaggedTextBox.InsertText(item)
        System.Windows.Forms.Cursor.Position = WindowsCursorPosition
        TaggedContextMenu.Close()
    End Sub
End Class
End Namespace
