' Provides a dialog for editing a string, where a right-click context menu inserts bracketed tags
' or plain strings at the caret. The constructor builds the menu through MenuLoader for the given
' table and loads the initial text. Setting DnoLinkAllowed or DnoLinkTaskAllowed to true adds
' further menu entries. A right-click records the pointer's screen and client positions, and the
' insertion callbacks use them to put the pointer back. OK, or Ctrl+S, closes the dialog with
' DialogResult.OK.
Imports DevComponents.DotNetBar

Public Class TaggedTextEditor
    Implements IObjectWithMenu

    Public Sub New(ByVal tableId As Fundamentals.Enums.TableId, ByVal taggedText As String, ByVal editedElementName As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        MenuLoader = New MenuLoader(Me, tableId)
        MenuLoader.RenderTaggedTextEditorMenu(TaggedContextMenu)
        Me.TaggedText = taggedText
        Me.Text = GartaNia.Fundamentals.Label.GetLabel("@General_PropertyIsEdited", editedElementName)


    End Sub
    Private MenuLoader As MenuLoader
    Public Property TaggedText() As String
        Get
            Return TaggedTextTextBoxX.Text
        End Get
        Set(ByVal value As String)
            TaggedTextTextBoxX.Text = value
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
            ' Each assignment of True adds the entries again, and assigning False only stores the
            ' flag without removing anything already added.
            If _DnoLinkAllowed Then
                MenuLoader.AddDnoLink(TaggedContextMenu)
            End If
        End Set
    End Property
    Private _DnoLinkTaskAllowed As Boolean = False
    Public Property DnoLinkTaskAllowed As Boolean
        Get
            Return _DnoLinkTaskAllowed
        End Get
        Set(value As Boolean)
            _DnoLinkTaskAllowed = value
            If _DnoLinkTaskAllowed Then
                MenuLoader.AddDnoLinkTask(TaggedContextMenu)
            End If
        End Set
    End Property

#Region " Labels "
    Private Sub FillLabels()
        CancelButtonX.Text = Fundamentals.Label.GetLabel("@General_Cancel")
        OKButtonX.Text = Fundamentals.Label.GetLabel("@General_OK")
    End Sub
#End Region

    Private Sub TaggedTextEditor_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        FillLabels()

        TaggedTextTextBoxX.DataBindings.DefaultDataSourceUpdateMode = DataSourceUpdateMode.OnPropertyChanged
        ' TaggedText reads and writes the text box itself, so this binding points the control's
        ' Text at a property backed by that same Text.
        TaggedTextTextBoxX.DataBindings.Add("Text", Me, "TaggedText")
    End Sub

    Private Sub OKButtonX_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OKButtonX.Click
        DialogResult = DialogResult.OK
        [Close]()
    End Sub

    Public Sub MenuItemSelected(item As ComboItem) Implements IObjectWithMenu.MenuItemSelected
        Dim pos As Integer = TaggedTextTextBoxX.SelectionStart
        ' The tag is wrapped in brackets around the caret. For example, with "ab", the caret at 1
        ' and tag string "X", the result is "a[X]b".
        TaggedText = TaggedText.Substring(0, pos) & "[" + item.ToTagString + "]" + TaggedText.Substring(pos, TaggedText.Length - pos)
        TaggedTextTextBoxX.SelectionLength = 0
        ' The +2 counts the two brackets, so the caret lands just after "]" (1 + 1 + 2 = 4 in the
        ' example above).
        TaggedTextTextBoxX.SelectionStart = pos + item.ToTagString.Length + 2

        Cursor.Position = CursorPosition
        ' The pointer ends at WindowsCursorPosition, the screen position saved on right-click.
        ' CursorPosition holds text-box-relative coordinates.
        Cursor.Position = WindowsCursorPosition
        TaggedContextMenu.Close()
    End Sub
    Public Sub MenuItemSelected1(item As String) Implements IObjectWithMenu.MenuItemSelected
        Dim pos As Integer = TaggedTextTextBoxX.SelectionStart
        TaggedText = TaggedText.Substring(0, pos) & item & TaggedText.Substring(pos, TaggedText.Length - pos)
        TaggedTextTextBoxX.SelectionLength = 0
        TaggedTextTextBoxX.SelectionStart = pos + item.Length

        Cursor.Position = CursorPosition
        Cursor.Position = WindowsCursorPosition
        TaggedContextMenu.Close()
    End Sub

    Private Sub TaggedTextTextBoxX_KeyDown(sender As Object, e As KeyEventArgs) Handles TaggedTextTextBoxX.KeyDown
        If e.Control AndAlso e.KeyCode = Keys.A Then
            TaggedTextTextBoxX.SelectAll()
        End If
    End Sub

    Private Sub TaggedTextTextBoxX_MouseDown(sender As Object, e As MouseEventArgs) Handles TaggedTextTextBoxX.MouseDown
        If (e.Button = MouseButtons.Right) Then
            WindowsCursorPosition = Cursor.Position
            TaggedContextMenu.Show(TaggedTextTextBoxX, GetStartPoint(e))
        End If
    End Sub
    Public Function GetStartPoint(ByVal e As System.Windows.Forms.MouseEventArgs) As System.Drawing.Point
        ' The point is relative to the text box, which matches the menu's Show call anchoring to
        ' that control.
        CursorPosition = New Point(e.X, e.Y)
        Return CursorPosition
    End Function

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, keyData As System.Windows.Forms.Keys) As Boolean
        Dim keyEvent As New KeyEventArgs(keyData)

        If ((keyEvent.KeyCode = Keys.S) AndAlso keyEvent.Control) Then
            ' Ctrl+S behaves like OK, and the key is still handed on to base processing.
            OKButtonX_Click(Nothing, Nothing)
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
End Class
