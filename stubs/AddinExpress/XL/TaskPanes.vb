' Stand-in for the Excel task panes of AddinExpress.XL (the Office add-in framework):
' ADXExcelTaskPanesManager, ADXExcelTaskPanesCollectionItem and the ADXExcelTaskPane form the add-in's
' panes derive from. There is no Excel window to dock in, so a pane shows as a form of its own; the host
' stand-in clicks its close button with ClickCloseButton.
Namespace AddinExpress.XL

    <Flags>
    Public Enum ADXExcelAllowedDropPositions
        xlAllowedDropPositionNone = 0
    End Enum

    Public Enum ADXExcelTaskPanePosition
        xlTaskPanePositionFloating
    End Enum

    Public Class ADXCloseButtonClickEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>The form a Excel task pane of the add-in derives from.</summary>
    Public Class ADXExcelTaskPane
        Inherits Form

        Public Sub New()
        End Sub

        ''' <summary>The add-in module that shows the pane.</summary>
        Public Property AddinModule As Object

        Public Event ADXCloseButtonClick As EventHandler(Of ADXCloseButtonClickEventArgs)

        ''' <summary>The user clicks the pane's close button: raises ADXCloseButtonClick and hides the pane.</summary>
        Public Sub ClickCloseButton()
            RaiseEvent ADXCloseButtonClick(Me, New ADXCloseButtonClickEventArgs())
            Hide()
        End Sub
    End Class

    ''' <summary>One kind of pane the add-in shows in Excel, named by its class.</summary>
    Public Class ADXExcelTaskPanesCollectionItem
        Inherits Component

        Private ReadOnly _instances As New List(Of ADXExcelTaskPane)

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Property AllowedDropPositions As ADXExcelAllowedDropPositions
        Public Property AlwaysShowHeader As Boolean
        Public Property CloseButton As Boolean
        Public Property Position As ADXExcelTaskPanePosition
        ''' <summary>The full name of the pane's class.</summary>
        Public Property TaskPaneClassName As String
        Public Property UseOfficeThemeForBackground As Boolean

        Friend Property Manager As ADXExcelTaskPanesManager

        ''' <summary>The panes made so far (one per Excel window; the stand-in has one window).</summary>
        Public ReadOnly Property TaskPaneInstances As IList(Of ADXExcelTaskPane)
            Get
                Return _instances.AsReadOnly()
            End Get
        End Property

        ''' <summary>The pane of the active Excel window, or Nothing before it is shown.</summary>
        Public ReadOnly Property TaskPaneInstance As ADXExcelTaskPane
            Get
                Return If(_instances.Count > 0, _instances(_instances.Count - 1), Nothing)
            End Get
        End Property

        ''' <summary>Makes the pane on first use (from TaskPaneClassName) and shows it.</summary>
        Public Sub ShowTaskPane()
            If _instances.Count = 0 Then
                Dim owner As MSO.ADXAddinModule = If(Manager IsNot Nothing AndAlso Manager.Owner IsNot Nothing, Manager.Owner, MSO.ADXAddinModule.CurrentInstance)
                Dim pane As ADXExcelTaskPane = CType(MSO.PaneFactory.CreateByClassName(TaskPaneClassName, owner), ADXExcelTaskPane)
                pane.AddinModule = owner
                _instances.Add(pane)
            End If
            TaskPaneInstance.Show()
        End Sub
    End Class

    Public Class ADXExcelTaskPanesCollection
        Inherits System.Collections.ObjectModel.Collection(Of ADXExcelTaskPanesCollectionItem)

        Private ReadOnly _manager As ADXExcelTaskPanesManager

        Friend Sub New(ByVal manager As ADXExcelTaskPanesManager)
            _manager = manager
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As ADXExcelTaskPanesCollectionItem)
            item.Manager = _manager
            MyBase.InsertItem(index, item)
        End Sub
    End Class

    ''' <summary>Holds the add-in's Excel pane items.</summary>
    Public Class ADXExcelTaskPanesManager
        Inherits Component

        Private ReadOnly _items As ADXExcelTaskPanesCollection

        Public Sub New()
            _items = New ADXExcelTaskPanesCollection(Me)
        End Sub

        Public Sub New(ByVal container As IContainer)
            Me.New()
            container.Add(Me)
        End Sub

        Friend Property Owner As MSO.ADXAddinModule

        Public ReadOnly Property Items As ADXExcelTaskPanesCollection
            Get
                Return _items
            End Get
        End Property

        Public Sub SetOwner(ByVal owner As MSO.ADXAddinModule)
            Me.Owner = owner
        End Sub
    End Class

End Namespace
