' The client's form and explorer base classes, written from their callers in this part.
Namespace UserInterface.BaseClasses

    ''' <summary>
    ''' Base of the client's dialogs and edit forms.
    ''' </summary>
    Public Class GartaNiaBaseForm
        Inherits DevComponents.DotNetBar.Office2007Form

        ''' <summary>
        ''' A message box owned by this form (or by owner where given).
        ''' </summary>
        Public Function MsgBox(prompt As Object, Optional buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional title As String = Nothing,
                               Optional owner As IWin32Window = Nothing) As MsgBoxResult
            Return Common.MyApplication.MsgBox(prompt, buttons, title, If(owner, Me))
        End Function
    End Class

    ''' <summary>
    ''' Base of the client's forms that hold a ribbon.
    ''' </summary>
    Public Class GartaNiaOffice2007RibbonForm
        Inherits DevComponents.DotNetBar.Office2007RibbonForm

        ''' <summary>
        ''' A message box owned by this form (or by owner where given).
        ''' </summary>
        Public Function MsgBox(prompt As Object, Optional buttons As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional title As String = Nothing,
                               Optional owner As IWin32Window = Nothing) As MsgBoxResult
            Return Common.MyApplication.MsgBox(prompt, buttons, title, If(owner, Me))
        End Function
    End Class

    ''' <summary>
    ''' Base of the client's main and explorer windows.
    ''' </summary>
    Public Class FormBase
        Inherits GartaNiaOffice2007RibbonForm

        ''' <summary>
        ''' Shows a window in the given state (1 normal, 3 maximized).
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("user32.dll")>
        Public Shared Function ShowWindow(hWnd As Integer, nCmdShow As Integer) As Boolean
        End Function

        ''' <summary>
        ''' Brings a window to the foreground.
        ''' </summary>
        <System.Runtime.InteropServices.DllImport("user32.dll")>
        Public Shared Function SetForegroundWindow(hWnd As Integer) As Boolean
        End Function

        ''' <summary>
        ''' Opens the check-in dialog of the document; a window without one does nothing.
        ''' </summary>
        Public Overridable Sub ShowCheckInDialog(document As Fundamentals.Model.Document)
        End Sub

        ''' <summary>
        ''' Opens the signing dialog of the document; a window without one does nothing.
        ''' </summary>
        Public Overridable Sub ShowSigningFormDialog(document As Fundamentals.Model.Document, apiMessage As String, signingType As SigningEnums.SigningType)
        End Sub

        ''' <summary>
        ''' Brings the window's views up to date after a document was checked in.
        ''' </summary>
        Public Overridable Sub UpdateAfterCheckIn(document As Fundamentals.Model.Document)
        End Sub

        ''' <summary>
        ''' Shows the active version of the item; a window that shows no documents shows nothing.
        ''' </summary>
        Public Overridable Function Document_ShowActiveVersion(OUItem As OU.OUItem) As DialogResult
            Return DialogResult.None
        End Function

        ''' <summary>
        ''' Shows the given kind of version of the item; a window that shows no documents shows nothing.
        ''' </summary>
        Public Overridable Function Document_ShowSpecVersion(OUItem As OU.OUItem, showDocumentTypeVersion As Fundamentals.Model.DocumentVersion.ShowDocumentTypeVersion, explorer As ExplorerBase) As DialogResult
            Return DialogResult.None
        End Function

        ''' <summary>
        ''' Whether the properties of the selected item may be opened from this window.
        ''' </summary>
        Public Overridable Function OpenPropertiesAllowed() As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Reloads the node of the object in the window's tree; a window without a tree has none.
        ''' </summary>
        Public Overridable Sub UpdateOuTreeNode(nodeBase As Fundamentals.Model.Nodes.NodeBase)
        End Sub
    End Class

    ''' <summary>
    ''' Base of the explorers (the views that list the children of the selected tree node).
    ''' </summary>
    Public Class ExplorerBase
        Inherits GartaNiaBaseControl

        ''' <summary>
        ''' Where an explorer is shown, which decides what it lists and offers.
        ''' </summary>
        Public Enum ExplorerTypeEnum
            OU
            OUTreeExplorer
            Organisation
            OrganisationTab
            Person
            Search
            SearchResults
            SearchResultExplorer
            DocumentMailList
            DocumentsInDailyReportPanel
            ExplorerTypeJournal
        End Enum

        Public Property ExplorerType As ExplorerTypeEnum

        ''' <summary>
        ''' True when the explorer shows the content of a favourite tab.
        ''' </summary>
        Public Property IsOpenedFromFavouriteTab As Boolean

        ''' <summary>
        ''' While True, the main window ignores the explorer's selection changes.
        ''' </summary>
        Public Property SuppressSelectionChange As Boolean

        ''' <summary>
        ''' The item selected in the explorer; none in an explorer that lists nothing.
        ''' </summary>
        Public Overridable ReadOnly Property SelectedObject As Object
            Get
                Return Nothing
            End Get
        End Property

        Public Overridable ReadOnly Property ExplorerSelectionExist As Boolean
            Get
                Return SelectedObject IsNot Nothing
            End Get
        End Property

        ''' <summary>
        ''' Whether the user may define the explorer's columns.
        ''' </summary>
        Public Overridable ReadOnly Property CustomExplorerViewSupported As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Reloads the row of the given object; an explorer that lists nothing has no rows.
        ''' </summary>
        Public Overridable Sub RefreshItem(id As Integer, nodeType As Fundamentals.Enums.NodeType, selectItem As Boolean)
        End Sub

        ''' <summary>
        ''' Applies the current view (columns, sorting) again.
        ''' </summary>
        Public Overridable Sub UpdateExplorerView()
        End Sub

        ''' <summary>True when the focus is in the explorer's document preview; an explorer without a preview has none.</summary>
        Public Overridable ReadOnly Property FocusIsInDocumentPreview As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overridable Sub FocusGrid()
            Focus()
        End Sub

        ''' <summary>
        ''' Stops the preview of the selected item; an explorer without a preview has none.
        ''' </summary>
        Public Overridable Sub Preview_ClearSharedThread()
        End Sub

        ''' <summary>
        ''' The indexes of the given grid rows, ascending.
        ''' </summary>
        Public Shared Function GetSortedRowIndexList(rows As IEnumerable) As List(Of Integer)
            Dim indexes As New List(Of Integer)
            If rows IsNot Nothing Then
                For Each row As Object In rows
                    indexes.Add(CInt(row.Index))
                Next
            End If
            indexes.Sort()
            Return indexes
        End Function
    End Class

End Namespace

Namespace UserInterface.General

    ''' <summary>
    ''' While alive, stands for a pending refresh: the refresh method skips its work while a live
    ''' manager is registered, and disposing the manager runs the method once.
    ''' </summary>
    Public Class ExecutingManager
        Implements IDisposable

        Private ReadOnly _Action As Action
        Private _IsDisposed As Boolean

        ''' <summary>
        ''' The name of the caller, for tracing.
        ''' </summary>
        Public ReadOnly Property Name As String

        Public Sub New(name As String)
            Me.Name = name
        End Sub

        Public Sub New(action As Action, name As String)
            Me.New(name)
            _Action = action
        End Sub

        Public ReadOnly Property IsDisposed As Boolean
            Get
                Return _IsDisposed
            End Get
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            If _IsDisposed Then Return
            _IsDisposed = True
            If _Action IsNot Nothing Then
                _Action.Invoke()
            End If
        End Sub
    End Class

End Namespace
