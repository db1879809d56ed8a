' Hosts a SQL query editor that lets the user insert bracketed tags chosen from a right-click
' context menu. Initialize must run before the menu has items. It stores the table id, builds a
' MenuLoader from the workflow version properties, adds each property name as a custom key,
' refreshes highlighting and renders the menu. A right click records the editor's positions and
' the cursor points, then shows the menu. A chosen item comes back through MenuItemSelected, is
' wrapped in brackets and is inserted at the last determined position. Option Compare Text makes
' the string comparisons here case-insensitive.
Option Compare Text

Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model.Workflow
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Fundamentals.Model

Public Class SqlEditControl
    Implements IObjectWithMenu

#Region "Variables"
    Private _RecordId As Integer
    Private _TableId As TableId

    ''' <summary>
    ''' Point from the mouse event arguments, set by GetStartPoint when the menu opens; the next
    ''' field holds the screen position from Cursor.Position.
    ''' </summary>
    Private _CursorPosition As Point
    Private _WindowsCursorPosition As Point


    Private MenuLoader As MenuLoader
#End Region

#Region "Properties"
    Public Property RecordId As Integer
        Get
            Return _RecordId
        End Get
        Set(value As Integer)
            _RecordId = value
        End Set
    End Property

    Private Property TableId As TableId
        Get
            Return _TableId
        End Get
        Set(value As TableId)
            _TableId = value
        End Set
    End Property

    Public Property SqlQueryText As String
        Get
            Return SqlQueryEditor.QueryText
        End Get
        Set(value As String)
            SqlQueryEditor.QueryText = value
        End Set
    End Property

    Public ReadOnly Property SqlQueryIntelliListVisible As Boolean
        Get
            Return SqlQueryEditor.IsIntelliListVisible()
        End Get
    End Property

    Public Property CursorPosition As Point
        Get
            Return _CursorPosition
        End Get
        Set(value As Point)
            _CursorPosition = value
        End Set
    End Property

    Public Property WindowsCursorPosition As Point
        Get
            Return _WindowsCursorPosition
        End Get
        Set(value As Point)
            _WindowsCursorPosition = value
        End Set
    End Property

#End Region

#Region "Construct"

    Public Sub New()
        InitializeComponent()

        ' The tagged menu becomes the editor's context menu; Initialize fills it later.
        SqlQueryEditor.ContextMenuStrip = TaggedContextMenu
        SqlQueryEditor.TempFolderPath = GartaNia.Fundamentals.Functions.IO.Path.GartaNiaTemp()
    End Sub

    Public Sub SqlQueryIntelliListCommit()
        SqlQueryEditor.CommitIntelliList()
    End Sub

    Public Sub SqlQueryIntelliListCancel()
        SqlQueryEditor.CancelIntelliList()
    End Sub

    Public Sub Initialize(ByVal tableId As TableId, ByVal workflowVersionProperties As GartaNiaObjectList(Of WorkflowVersionProperty))
        Me.TableId = tableId
        ' This control, which implements IObjectWithMenu, is passed to the loader together with
        ' the table id and properties.
        Me.MenuLoader = New MenuLoader(Me, Me.TableId, workflowVersionProperties)

        ' Each property name becomes a custom editor key; highlighting is refreshed once, after
        ' all names are added.
        For Each wfp As WorkflowVersionProperty In workflowVersionProperties
            SqlQueryEditor.CustomKeyList.Add(wfp.Name)
        Next

        SqlQueryEditor.RefreshHighlighting()
        Me.MenuLoader.RenderTaggedTextEditorMenu(TaggedContextMenu)
    End Sub
#End Region

#Region "Functions"
    Public Function GetStartPoint(ByVal e As System.Windows.Forms.MouseEventArgs) As System.Drawing.Point
        ' A click reported at (40, 12) sets CursorPosition to (40, 12), and the menu is shown at
        ' that point.
        Me.CursorPosition = New Point(e.X, e.Y)
        Return Me.CursorPosition
    End Function

    Public Sub MenuItemSelected(ByVal item As ComboItem) Implements IObjectWithMenu.MenuItemSelected
        ' The tag string is wrapped in square brackets, so workflowStarter becomes
        ' [workflowStarter], and is handed to the string overload.
        MenuItemSelected("[" + DirectCast(item, ComboItem).ToTagString + "]")
        TaggedContextMenu.Close()
    End Sub


    Public Sub MenuItemSelected(ByVal item As String) Implements IObjectWithMenu.MenuItemSelected
        Dim insertStartPoint As Integer = SqlQueryEditor.SelectionStart
        If item = "[workflowStarterName]" OrElse item = "[workflowStarter]" OrElse item = "[baseObjectIdentifier]" Then
            ' Inserts at the position captured by DeterminePositions on the last right click.
            SqlQueryEditor.InsertTextInLastDeterminedPosition(item)
        Else
            SqlQueryEditor.InsertTextInLastDeterminedPosition(item)
        End If

        TaggedContextMenu.Close()
    End Sub

#End Region

#Region "Events"
    ''' <summary>
    ''' Only right clicks act: positions are determined first so a later insertion has a target,
    ''' then both cursor points are stored and the menu opens at the editor-relative point.
    ''' </summary>
    Protected Sub HighlightTextEditor_MouseDown(sender As Object, e As MouseEventArgs) Handles SqlQueryEditor.CustomMouseDown
        If (e.Button = Windows.Forms.MouseButtons.Right) Then
            SqlQueryEditor.DeterminePositions(True)
            Me.WindowsCursorPosition = Windows.Forms.Cursor.Position
            TaggedContextMenu.Show(SqlQueryEditor, GetStartPoint(e))
        End If
    End Sub

    ''' <summary>
    ''' Forwarded from the editor by the handlers below, so hosts can pair them with
    ''' SqlQueryIntelliListVisible, Commit and Cancel.
    ''' </summary>
    Public Event IntelliListOpened()
    Public Event IntelliListClosed()

    Private Sub SqlQueryEditor_IntelliListClosed() Handles SqlQueryEditor.IntelliListClosed
        RaiseEvent IntelliListClosed()
    End Sub

    Private Sub SqlQueryEditor_IntelliListOpened() Handles SqlQueryEditor.IntelliListOpened
        RaiseEvent IntelliListOpened()
    End Sub


#End Region
End Class
