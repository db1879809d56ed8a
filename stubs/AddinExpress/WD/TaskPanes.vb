' Stand-in for the Word task panes of AddinExpress.WD (the Office add-in framework):
' ADXWordTaskPanesManager, ADXWordTaskPanesCollectionItem and the ADXWordTaskPane form the add-in's
' panes derive from. There is no Word window to dock in, so a pane shows as a form of its own; the host
' stand-in clicks its close button with ClickCloseButton.
Namespace AddinExpress.WD

    <Flags>
    Public Enum ADXWordAllowedDropPositions
        wdAllowedDropPositionNone = 0
    End Enum

    Public Enum ADXWordTaskPanePosition
        wdTaskPanePositionTaskPaneVisible
        wdTaskPanePositionFloating
    End Enum

    Public Class ADXBeforeTaskPaneShowEventArgs
        Inherits EventArgs
    End Class

    Public Class ADXCloseButtonClickEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>The form a Word task pane of the add-in derives from.</summary>
    Public Class ADXWordTaskPane
        Inherits Form

        Public Sub New()
        End Sub

        ''' <summary>The add-in module that shows the pane.</summary>
        Public Property AddinModule As Object

        ''' <summary>Word's Application object.</summary>
        Public Property WordAppObj As Object

        Public Event ADXBeforeTaskPaneShow As EventHandler(Of ADXBeforeTaskPaneShowEventArgs)
        Public Event ADXCloseButtonClick As EventHandler(Of ADXCloseButtonClickEventArgs)

        Friend Sub RaiseBeforeTaskPaneShow()
            RaiseEvent ADXBeforeTaskPaneShow(Me, New ADXBeforeTaskPaneShowEventArgs())
        End Sub

        ''' <summary>The user clicks the pane's close button: raises ADXCloseButtonClick and hides the pane.</summary>
        Public Sub ClickCloseButton()
            RaiseEvent ADXCloseButtonClick(Me, New ADXCloseButtonClickEventArgs())
            Hide()
        End Sub
    End Class

    ''' <summary>One kind of pane the add-in shows in Word, named by its class.</summary>
    Public Class ADXWordTaskPanesCollectionItem
        Inherits Component

        Private ReadOnly _instances As New List(Of ADXWordTaskPane)

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Property AllowedDropPositions As ADXWordAllowedDropPositions
        Public Property AlwaysShowHeader As Boolean
        Public Property CloseButton As Boolean
        Public Property Position As ADXWordTaskPanePosition
        ''' <summary>The full name of the pane's class.</summary>
        Public Property TaskPaneClassName As String
        Public Property UseOfficeThemeForBackground As Boolean

        Friend Property Manager As ADXWordTaskPanesManager

        ''' <summary>The panes made so far (one per Word window; the stand-in has one window).</summary>
        Public ReadOnly Property TaskPaneInstances As IList(Of ADXWordTaskPane)
            Get
                Return _instances.AsReadOnly()
            End Get
        End Property

        ''' <summary>The pane of the active Word window, or Nothing before it is shown.</summary>
        Public ReadOnly Property CurrentTaskPaneInstance As ADXWordTaskPane
            Get
                Return If(_instances.Count > 0, _instances(_instances.Count - 1), Nothing)
            End Get
        End Property

        ''' <summary>Makes the pane on first use (from TaskPaneClassName), raises ADXBeforeTaskPaneShow and shows it.</summary>
        Public Sub ShowTaskPane()
            If _instances.Count = 0 Then
                Dim owner As MSO.ADXAddinModule = If(Manager IsNot Nothing AndAlso Manager.Owner IsNot Nothing, Manager.Owner, MSO.ADXAddinModule.CurrentInstance)
                Dim pane As ADXWordTaskPane = CType(MSO.PaneFactory.CreateByClassName(TaskPaneClassName, owner), ADXWordTaskPane)
                pane.AddinModule = owner
                If owner IsNot Nothing Then pane.WordAppObj = owner.HostApplication
                _instances.Add(pane)
            End If
            Dim current As ADXWordTaskPane = CurrentTaskPaneInstance
            current.RaiseBeforeTaskPaneShow()
            current.Show()
        End Sub
    End Class

    Public Class ADXWordTaskPanesCollection
        Inherits System.Collections.ObjectModel.Collection(Of ADXWordTaskPanesCollectionItem)

        Private ReadOnly _manager As ADXWordTaskPanesManager

        Friend Sub New(ByVal manager As ADXWordTaskPanesManager)
            _manager = manager
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As ADXWordTaskPanesCollectionItem)
            item.Manager = _manager
            MyBase.InsertItem(index, item)
        End Sub
    End Class

    ''' <summary>Holds the add-in's Word pane items.</summary>
    Public Class ADXWordTaskPanesManager
        Inherits Component

        Private ReadOnly _items As ADXWordTaskPanesCollection

        Public Sub New()
            _items = New ADXWordTaskPanesCollection(Me)
        End Sub

        Public Sub New(ByVal container As IContainer)
            Me.New()
            container.Add(Me)
        End Sub

        Friend Property Owner As MSO.ADXAddinModule

        Public ReadOnly Property Items As ADXWordTaskPanesCollection
            Get
                Return _items
            End Get
        End Property

        Public Sub SetOwner(ByVal owner As MSO.ADXAddinModule)
            Me.Owner = owner
        End Sub
    End Class

End Namespace
