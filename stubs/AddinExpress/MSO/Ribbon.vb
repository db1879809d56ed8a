' Stand-in for the ribbon components of AddinExpress.MSO (the Office add-in framework): tabs, groups,
' buttons, split buttons and menus that hold the properties the add-in's designer sets. There is no
' Office ribbon here: the host stand-in asks a control for a property (QueryProperty, which raises
' PropertyChanging so that the add-in can give the value), clicks a button (PerformClick, which raises
' OnClick) and opens a dynamic menu (PerformCreate, which raises OnCreate).
Namespace AddinExpress.MSO

    ''' <summary>The host ribbons (Office applications and Outlook windows) a control shows in; flags.</summary>
    <Flags>
    Public Enum ADXRibbons As Long
        None = 0
    End Enum

    Public Enum ADXRibbonXControlSize
        Regular = 0
        Large = 1
    End Enum

    ''' <summary>The property the host asks a control for.</summary>
    Public Enum ADXRibbonControlPropertyType
        Caption
        Enabled
        Image
        Visible
    End Enum

    ''' <summary>The control a ribbon callback comes from, and the window (context) it was used in.</summary>
    Public Interface IRibbonControl
        ReadOnly Property Id As String
        ReadOnly Property Context As Object
    End Interface

    ''' <summary>The loaded ribbon, handed to OnRibbonLoaded.</summary>
    Public Interface IRibbonUI
    End Interface

    Friend Class RibbonControlInfo
        Implements IRibbonControl

        Private ReadOnly _id As String
        Private ReadOnly _context As Object

        Public Sub New(ByVal id As String, ByVal context As Object)
            _id = id
            _context = context
        End Sub

        Public ReadOnly Property Id As String Implements IRibbonControl.Id
            Get
                Return _id
            End Get
        End Property

        Public ReadOnly Property Context As Object Implements IRibbonControl.Context
            Get
                Return _context
            End Get
        End Property
    End Class

    ''' <summary>The host asks for a property: Value holds the control's own value; the handler may change it.</summary>
    Public Class ADXRibbonPropertyChangingEventArgs
        Inherits EventArgs

        Public Sub New(ByVal propertyType As ADXRibbonControlPropertyType, ByVal value As Object, ByVal context As Object)
            Me.PropertyType = propertyType
            Me.Value = value
            Me.Context = context
        End Sub

        Public ReadOnly Property PropertyType As ADXRibbonControlPropertyType
        Public Property Value As Object
        Public ReadOnly Property Context As Object
    End Class

    ''' <summary>A dynamic menu is about to open.</summary>
    Public Class ADXRibbonCreateMenuEventArgs
        Inherits EventArgs

        Public Sub New(ByVal control As IRibbonControl)
            Me.Control = control
        End Sub

        Public ReadOnly Property Control As IRibbonControl
    End Class

    Public Delegate Sub ADXRibbonOnActionEventHandler(ByVal sender As Object, ByVal control As IRibbonControl, ByVal pressed As Boolean)

    ''' <summary>The controls a tab, group or menu holds, in order.</summary>
    Public Class RibbonControlCollection
        Inherits System.Collections.ObjectModel.Collection(Of RibbonControlBase)
    End Class

    ''' <summary>What every ribbon component holds: a component in the module's container.</summary>
    Public MustInherit Class RibbonControlBase
        Inherits Component

        Protected Sub New()
        End Sub

        Protected Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Public Property Id As String
        Public Property Caption As String
        Public Property Visible As Boolean = True
        Public Property Ribbons As ADXRibbons

        Protected MustOverride ReadOnly Property XmlName As String

        Protected Overridable ReadOnly Property Children As RibbonControlCollection
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>The control as Office ribbon XML, its children included.</summary>
        Friend Overridable Function ToXml(ByVal ns As XNamespace) As XElement
            Dim element As New XElement(ns + XmlName)
            If Not String.IsNullOrEmpty(Id) Then element.Add(New XAttribute("id", Id))
            If Not String.IsNullOrEmpty(Caption) Then element.Add(New XAttribute("label", Caption))
            element.Add(New XAttribute("getVisible", "getVisible_Callback"))
            If Children IsNot Nothing Then
                For Each child As RibbonControlBase In Children
                    element.Add(child.ToXml(ns))
                Next
            End If
            Return element
        End Function
    End Class

    Public Class ADXRibbonTab
        Inherits RibbonControlBase

        Private ReadOnly _controls As New RibbonControlCollection()

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub

        Public Property IdMso As String
        Public Property KeyTip As String

        Public ReadOnly Property Controls As RibbonControlCollection
            Get
                Return _controls
            End Get
        End Property

        Protected Overrides ReadOnly Property XmlName As String
            Get
                Return "tab"
            End Get
        End Property

        Protected Overrides ReadOnly Property Children As RibbonControlCollection
            Get
                Return _controls
            End Get
        End Property

        ''' <summary>getVisible comes first, then the built-in tab (idMso) or the add-in's own (id).</summary>
        Friend Overrides Function ToXml(ByVal ns As XNamespace) As XElement
            Dim element As New XElement(ns + XmlName, New XAttribute("getVisible", "getVisible_Callback"))
            If Not String.IsNullOrEmpty(IdMso) Then
                element.Add(New XAttribute("idMso", IdMso))
            Else
                element.Add(New XAttribute("id", Id))
                If Not String.IsNullOrEmpty(Caption) Then element.Add(New XAttribute("label", Caption))
            End If
            If Not String.IsNullOrEmpty(KeyTip) Then element.Add(New XAttribute("keytip", KeyTip))
            For Each child As RibbonControlBase In _controls
                element.Add(child.ToXml(ns))
            Next
            Return element
        End Function
    End Class

    Public Class ADXRibbonGroup
        Inherits RibbonControlBase

        Private ReadOnly _controls As New RibbonControlCollection()

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub

        Public Property Image As Integer = -1
        Public Property ImageList As ImageList
        Public Property ImageTransparentColor As Color
        Public Property InsertAfterIdMso As String
        Public Property InsertBeforeIdMso As String
        Public Property KeyTip As String

        Public ReadOnly Property Controls As RibbonControlCollection
            Get
                Return _controls
            End Get
        End Property

        Protected Overrides ReadOnly Property XmlName As String
            Get
                Return "group"
            End Get
        End Property

        Protected Overrides ReadOnly Property Children As RibbonControlCollection
            Get
                Return _controls
            End Get
        End Property

        Friend Overrides Function ToXml(ByVal ns As XNamespace) As XElement
            Dim element As XElement = MyBase.ToXml(ns)
            If Not String.IsNullOrEmpty(InsertAfterIdMso) Then element.Add(New XAttribute("insertAfterMso", InsertAfterIdMso))
            If Not String.IsNullOrEmpty(InsertBeforeIdMso) Then element.Add(New XAttribute("insertBeforeMso", InsertBeforeIdMso))
            Return element
        End Function
    End Class

    ''' <summary>What buttons, split buttons and menus hold: the properties the host asks for.</summary>
    Public MustInherit Class RibbonCommandControlBase
        Inherits RibbonControlBase

        Protected Sub New()
        End Sub

        Protected Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub

        Public Property Enabled As Boolean = True
        ''' <summary>The index of the control's picture in ImageList (-1: none).</summary>
        Public Property Image As Integer = -1
        Public Property ImageList As ImageList
        Public Property ImageTransparentColor As Color
        Public Property Size As ADXRibbonXControlSize = ADXRibbonXControlSize.Regular

        ''' <summary>Raised when the host asks for a property; the handler may give another value.</summary>
        Public Event PropertyChanging As EventHandler(Of ADXRibbonPropertyChangingEventArgs)

        ''' <summary>
        ''' The host asks for a property, in the given window: starts from the control's own value,
        ''' raises PropertyChanging and returns the value the handler left.
        ''' </summary>
        Public Function QueryProperty(ByVal propertyType As ADXRibbonControlPropertyType, Optional ByVal context As Object = Nothing) As Object
            Dim e As New ADXRibbonPropertyChangingEventArgs(propertyType, OwnValue(propertyType), context)
            Try
                RaiseEvent PropertyChanging(Me, e)
            Catch ex As Exception When ADXAddinModule.ReportError(ex)
            End Try
            Return e.Value
        End Function

        ''' <summary>True when the host would show the control, enabled, in the given window.</summary>
        Protected Function IsUsable(ByVal context As Object) As Boolean
            Dim visibleValue As Object = QueryProperty(ADXRibbonControlPropertyType.Visible, context)
            Dim enabledValue As Object = QueryProperty(ADXRibbonControlPropertyType.Enabled, context)
            Return visibleValue IsNot Nothing AndAlso CBool(visibleValue) AndAlso enabledValue IsNot Nothing AndAlso CBool(enabledValue)
        End Function

        Private Function OwnValue(ByVal propertyType As ADXRibbonControlPropertyType) As Object
            Select Case propertyType
                Case ADXRibbonControlPropertyType.Caption
                    Return Caption
                Case ADXRibbonControlPropertyType.Enabled
                    Return Enabled
                Case ADXRibbonControlPropertyType.Visible
                    Return Visible
                Case Else
                    If ImageList IsNot Nothing AndAlso Image >= 0 AndAlso Image < ImageList.Images.Count Then
                        Return ImageList.Images(Image)
                    End If
                    Return Nothing
            End Select
        End Function

        Friend Overrides Function ToXml(ByVal ns As XNamespace) As XElement
            Dim element As XElement = MyBase.ToXml(ns)
            element.Add(New XAttribute("getEnabled", "getEnabled_Callback"))
            If Size = ADXRibbonXControlSize.Large Then element.Add(New XAttribute("size", "large"))
            Return element
        End Function
    End Class

    Public Class ADXRibbonButton
        Inherits RibbonCommandControlBase

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub

        Public Property TooltipText As String

        Public Event OnClick As ADXRibbonOnActionEventHandler

        Protected Overrides ReadOnly Property XmlName As String
            Get
                Return "button"
            End Get
        End Property

        ''' <summary>
        ''' The user clicks the button in the given window: raises OnClick when the host shows the
        ''' button enabled there (asked through PropertyChanging); returns whether it did.
        ''' </summary>
        Public Function PerformClick(Optional ByVal context As Object = Nothing) As Boolean
            If Not IsUsable(context) Then Return False
            Try
                RaiseEvent OnClick(Me, New RibbonControlInfo(Id, context), False)
            Catch ex As Exception When ADXAddinModule.ReportError(ex)
            End Try
            Return True
        End Function

        Friend Overrides Function ToXml(ByVal ns As XNamespace) As XElement
            Dim element As XElement = MyBase.ToXml(ns)
            element.Add(New XAttribute("onAction", "onAction_Callback"))
            If Not String.IsNullOrEmpty(TooltipText) Then element.Add(New XAttribute("screentip", TooltipText))
            Return element
        End Function
    End Class

    Public Class ADXRibbonSplitButton
        Inherits RibbonCommandControlBase

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub

        Protected Overrides ReadOnly Property XmlName As String
            Get
                Return "splitButton"
            End Get
        End Property
    End Class

    Public Class ADXRibbonMenu
        Inherits RibbonCommandControlBase

        Private ReadOnly _controls As New RibbonControlCollection()

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub

        ''' <summary>A dynamic menu raises OnCreate each time it opens.</summary>
        Public Property Dynamic As Boolean

        Public ReadOnly Property Controls As RibbonControlCollection
            Get
                Return _controls
            End Get
        End Property

        Public Event OnCreate As EventHandler(Of ADXRibbonCreateMenuEventArgs)

        Protected Overrides ReadOnly Property XmlName As String
            Get
                Return If(Dynamic, "dynamicMenu", "menu")
            End Get
        End Property

        Protected Overrides ReadOnly Property Children As RibbonControlCollection
            Get
                Return _controls
            End Get
        End Property

        ''' <summary>
        ''' The user opens the menu in the given window: a dynamic menu raises OnCreate first. Returns
        ''' the menu's controls, or Nothing when the host shows the menu hidden or disabled there.
        ''' </summary>
        Public Function PerformCreate(Optional ByVal context As Object = Nothing) As RibbonControlCollection
            If Not IsUsable(context) Then Return Nothing
            If Dynamic Then
                Try
                    RaiseEvent OnCreate(Me, New ADXRibbonCreateMenuEventArgs(New RibbonControlInfo(Id, context)))
                Catch ex As Exception When ADXAddinModule.ReportError(ex)
                End Try
            End If
            Return _controls
        End Function

        Friend Overrides Function ToXml(ByVal ns As XNamespace) As XElement
            Dim element As XElement = MyBase.ToXml(ns)
            If Dynamic Then
                ' A dynamic menu's items come when it opens.
                element.RemoveNodes()
                element.Add(New XAttribute("getContent", "getContent_Callback"))
            End If
            Return element
        End Function
    End Class

End Namespace
