' Stand-in for the Outlook forms of AddinExpress.OL (the Office add-in framework): ADXOlFormsManager,
' ADXOlFormsCollectionItem and the ADXOlForm form the add-in's Outlook panes derive from. There is no
' Outlook window to embed in, so a form shows as a form of its own; the host stand-in clicks its close
' button with ClickCloseButton.
Namespace AddinExpress.OL

    Public Enum ADXOlCachingStrategy
        csControlsAndFormRegions
    End Enum

    <Flags>
    Public Enum ADXOlInspectorItemTypes
        sivInspectorMailItem = 1
    End Enum

    Public Enum ADXOlInspectorLayout
        ilBackgroundPage
    End Enum

    ''' <summary>The form an Outlook pane of the add-in derives from.</summary>
    Public Class ADXOlForm
        Inherits Form

        Public Class ADXCloseButtonClickEventArgs
            Inherits EventArgs
        End Class

        Public Sub New()
        End Sub

        ''' <summary>The add-in module that shows the form.</summary>
        Public Property AddinModule As Object

        ''' <summary>Raised when the form is put in an Outlook window, before it shows there.</summary>
        Public Event ADXBeforeFormShow()
        Public Event ADXCloseButtonClick As EventHandler(Of ADXCloseButtonClickEventArgs)

        Friend Sub RaiseBeforeFormShow()
            RaiseEvent ADXBeforeFormShow()
        End Sub

        ''' <summary>The user clicks the form's close button: raises ADXCloseButtonClick and hides the form.</summary>
        Public Sub ClickCloseButton()
            RaiseEvent ADXCloseButtonClick(Me, New ADXCloseButtonClickEventArgs())
            Hide()
        End Sub
    End Class

    ''' <summary>One kind of form the add-in shows in Outlook windows, named by its class.</summary>
    Public Class ADXOlFormsCollectionItem
        Inherits Component

        Private ReadOnly _forms As New List(Of KeyValuePair(Of Object, ADXOlForm))
        Private _current As ADXOlForm

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Property Cached As ADXOlCachingStrategy
        ''' <summary>The full name of the form's class.</summary>
        Public Property FormClassName As String
        Public Property InspectorItemTypes As ADXOlInspectorItemTypes
        Public Property InspectorLayout As ADXOlInspectorLayout
        Public Property AlwaysShowHeader As Boolean
        Public Property CloseButton As Boolean

        Friend Property Manager As ADXOlFormsManager

        ''' <summary>How many forms were made, one per Outlook window.</summary>
        Public ReadOnly Property FormInstanceCount As Integer
            Get
                Return _forms.Count
            End Get
        End Property

        ''' <summary>The form of the window last applied to, or Nothing.</summary>
        Public Function GetCurrentForm() As ADXOlForm
            Return _current
        End Function

        ''' <summary>
        ''' Puts the form in the given Outlook window (explorer or inspector): makes it from
        ''' FormClassName the first time for that window and raises ADXBeforeFormShow. No window, no form.
        ''' </summary>
        Public Sub ApplyTo(ByVal window As Object)
            If window Is Nothing Then Return
            Dim form As ADXOlForm = Nothing
            For Each pair As KeyValuePair(Of Object, ADXOlForm) In _forms
                If pair.Key Is window Then form = pair.Value
            Next
            If form Is Nothing Then
                Dim owner As MSO.ADXAddinModule = If(Manager IsNot Nothing AndAlso Manager.Owner IsNot Nothing, Manager.Owner, MSO.ADXAddinModule.CurrentInstance)
                form = CType(MSO.PaneFactory.CreateByClassName(FormClassName, owner), ADXOlForm)
                form.AddinModule = owner
                _forms.Add(New KeyValuePair(Of Object, ADXOlForm)(window, form))
            End If
            _current = form
            form.RaiseBeforeFormShow()
        End Sub
    End Class

    Public Class ADXOlFormsCollection
        Inherits System.Collections.ObjectModel.Collection(Of ADXOlFormsCollectionItem)

        Private ReadOnly _manager As ADXOlFormsManager

        Friend Sub New(ByVal manager As ADXOlFormsManager)
            _manager = manager
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As ADXOlFormsCollectionItem)
            item.Manager = _manager
            MyBase.InsertItem(index, item)
        End Sub
    End Class

    ''' <summary>Holds the add-in's Outlook form items.</summary>
    Public Class ADXOlFormsManager
        Inherits Component

        Private ReadOnly _items As ADXOlFormsCollection

        Public Sub New()
            _items = New ADXOlFormsCollection(Me)
        End Sub

        Public Sub New(ByVal container As IContainer)
            Me.New()
            container.Add(Me)
        End Sub

        Friend Property Owner As MSO.ADXAddinModule

        Public ReadOnly Property Items As ADXOlFormsCollection
            Get
                Return _items
            End Get
        End Property

        Public Sub SetOwner(ByVal owner As MSO.ADXAddinModule)
            Me.Owner = owner
        End Sub
    End Class

End Namespace
