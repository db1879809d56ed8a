' Stand-in for the single controls of DevComponents.DotNetBar (ButtonX, LabelX, PanelEx and the styled panels,
' ExpandableSplitter, Command, StyleManager and the Office forms), each derived from the nearest WinForms
' control; also DevComponents.DotNetBar.Events and the Metro colour parameters.
Namespace DevComponents.DotNetBar

    ''' <summary>A button; it may toggle, and may drop down its sub items.</summary>
    Public Class ButtonX
        Inherits Button
        Implements IItemHost

        Private _checked As Boolean
        Private _tooltip As String = ""
        Private Shared ReadOnly _tips As New ToolTip
        Private ReadOnly _popup As New ButtonItem

        Public Event CheckedChanged As EventHandler

        Public Property AutoCheckOnClick As Boolean
        Public Property AutoExpandOnClick As Boolean
        Public Property ColorTable As eButtonColor
        Public Property FocusCuesEnabled As Boolean = True
        Public Property Style As eDotNetBarStyle
        Public Property ImagePosition As eImagePosition

        ''' <summary>The colour of the text (Color.Empty keeps the ForeColor).</summary>
        Public Property TextColor As Color
            Get
                Return ForeColor
            End Get
            Set(value As Color)
                If Not value.IsEmpty Then ForeColor = value
            End Set
        End Property
        ''' <summary>The image shown while the button is disabled; Nothing for a grey copy of Image.</summary>
        Public Property DisabledImage As Image
        Public Property ShowSubItems As Boolean = True
        Public Property SubItemsExpandWidth As Integer
        Public Property ColorScheme As New ColorScheme
        Public ReadOnly Property Shortcuts As New ShortcutsCollection

        Public ReadOnly Property SubItems As SubItemsCollection Implements IItemHost.Items
            Get
                Return _popup.SubItems
            End Get
        End Property

        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(value As Boolean)
                If _checked = value Then Return
                _checked = value
                Invalidate()
                RaiseEvent CheckedChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Tooltip As String
            Get
                Return _tooltip
            End Get
            Set(value As String)
                _tooltip = If(value, "")
                _tips.SetToolTip(Me, _tooltip)
            End Set
        End Property

        Protected Overrides Sub OnClick(e As EventArgs)
            If AutoCheckOnClick Then Checked = Not Checked
            MyBase.OnClick(e)
            If ShowSubItems AndAlso SubItems.Count > 0 Then _popup.Popup(PointToScreen(New Point(0, Height)))
        End Sub

        Public Sub RecalcLayout()
            PerformLayout()
            Invalidate()
        End Sub
    End Class

    ''' <summary>A label.</summary>
    Public Class LabelX
        Inherits Label

        Public Property BackgroundStyle As New ElementStyle
        Public Property Style As eDotNetBarStyle
        Public Property PaddingLeft As Integer
        Public Property PaddingRight As Integer
        Public Property PaddingTop As Integer
        Public Property PaddingBottom As Integer
        Public Property TextLineAlignment As StringAlignment
        Public Property WordWrap As Boolean

        Public Property FontBold As Boolean
            Get
                Return Font.Bold
            End Get
            Set(value As Boolean)
                Font = New Font(Font, If(value, Font.Style Or FontStyle.Bold, Font.Style And Not FontStyle.Bold))
            End Set
        End Property

        Public Property TextAlignment As StringAlignment
            Get
                Select Case TextAlign
                    Case ContentAlignment.TopCenter, ContentAlignment.MiddleCenter, ContentAlignment.BottomCenter
                        Return StringAlignment.Center
                    Case ContentAlignment.TopRight, ContentAlignment.MiddleRight, ContentAlignment.BottomRight
                        Return StringAlignment.Far
                End Select
                Return StringAlignment.Near
            End Get
            Set(value As StringAlignment)
                Select Case value
                    Case StringAlignment.Center : TextAlign = ContentAlignment.MiddleCenter
                    Case StringAlignment.Far : TextAlign = ContentAlignment.MiddleRight
                    Case Else : TextAlign = ContentAlignment.MiddleLeft
                End Select
            End Set
        End Property
    End Class

    ''' <summary>A panel with kept style settings; shows its Text when it holds no controls.</summary>
    Public Class StyledPanel
        Inherits Panel

        Public Property CanvasColor As Color
        Public Property ColorSchemeStyle As eDotNetBarStyle
        Public Property DisabledBackColor As Color = Color.Empty
        Public Property ThemeAware As Boolean
        Public Property AntiAlias As Boolean

        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(value As String)
                MyBase.Text = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If Not String.IsNullOrEmpty(Text) AndAlso Controls.Count = 0 Then
                TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle, ForeColor,
                                      TextFormatFlags.WordBreak Or TextFormatFlags.VerticalCenter Or TextFormatFlags.HorizontalCenter)
            End If
        End Sub
    End Class

    ''' <summary>A panel whose style is an ItemStyle (base of PanelEx and the dock, tab and navigation panels).</summary>
    Public Class PanelControl
        Inherits StyledPanel

        Public Property Style As New ItemStyle
    End Class

    ''' <summary>A panel whose styles are ElementStyles (base of RibbonPanel and WizardPage).</summary>
    Public Class ElementStylePanel
        Inherits StyledPanel

        Public Property Style As New ElementStyle
        Public Property StyleMouseDown As New ElementStyle
        Public Property StyleMouseOver As New ElementStyle
    End Class

    ''' <summary>A styled panel.</summary>
    Public Class PanelEx
        Inherits PanelControl
    End Class

    ''' <summary>A splitter that can collapse the control it is bound to.</summary>
    Public Class ExpandableSplitter
        Inherits Splitter

        Private _expanded As Boolean = True

        Public Property ExpandableControl As Control
        Public Property Style As eSplitterStyle
        Public Property BackColor2 As Color
        Public Property BackColor2SchemePart As eColorSchemePart
        Public Property BackColorSchemePart As eColorSchemePart
        Public Property ExpandFillColor As Color
        Public Property ExpandFillColorSchemePart As eColorSchemePart
        Public Property ExpandLineColor As Color
        Public Property ExpandLineColorSchemePart As eColorSchemePart
        Public Property GripDarkColor As Color
        Public Property GripDarkColorSchemePart As eColorSchemePart
        Public Property GripLightColor As Color
        Public Property GripLightColorSchemePart As eColorSchemePart
        Public Property HotBackColor As Color
        Public Property HotBackColor2 As Color
        Public Property HotBackColor2SchemePart As eColorSchemePart
        Public Property HotBackColorSchemePart As eColorSchemePart
        Public Property HotExpandFillColor As Color
        Public Property HotExpandFillColorSchemePart As eColorSchemePart
        Public Property HotExpandLineColor As Color
        Public Property HotExpandLineColorSchemePart As eColorSchemePart
        Public Property HotGripDarkColor As Color
        Public Property HotGripDarkColorSchemePart As eColorSchemePart
        Public Property HotGripLightColor As Color
        Public Property HotGripLightColorSchemePart As eColorSchemePart

        Public Property Expanded As Boolean
            Get
                Return _expanded
            End Get
            Set(value As Boolean)
                If _expanded = value Then Return
                _expanded = value
                If ExpandableControl IsNot Nothing Then ExpandableControl.Visible = value
            End Set
        End Property

        Protected Overrides Sub OnDoubleClick(e As EventArgs)
            MyBase.OnDoubleClick(e)
            Expanded = Not Expanded
        End Sub
    End Class


    ''' <summary>A command that items run when clicked.</summary>
    Public Class Command
        Inherits Component

        Public Event Executed As EventHandler

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public Property Name As String = ""
        Public Property Text As String = ""
        Public Property Checked As Boolean
        Public Property Enabled As Boolean = True
        Public Property Image As Image

        ''' <summary>Raises Executed with the item that ran the command as sender.</summary>
        Public Sub Execute(source As Object)
            If Enabled Then RaiseEvent Executed(If(source, Me), EventArgs.Empty)
        End Sub

        Public Sub Execute()
            Execute(Me)
        End Sub
    End Class

    ''' <summary>Something that runs a command.</summary>
    Public Interface ICommandSource
        Property Command As Command
        Property CommandParameter As Object
    End Interface

    ''' <summary>Holds the style of all DotNetBar controls.</summary>
    Public Class StyleManager
        Inherits Component

        Private Shared _style As eStyle
        Private Shared _tint As Color = Color.Empty

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public Shared Property Style As eStyle
            Get
                Return _style
            End Get
            Set(value As eStyle)
                _style = value
            End Set
        End Property

        Public Shared Property ColorTint As Color
            Get
                Return _tint
            End Get
            Set(value As Color)
                _tint = value
            End Set
        End Property

        Public Shared Property MetroColorGeneratorParameters As Metro.ColorTables.MetroColorGeneratorParameters

        Public Property ManagerStyle As eStyle
            Get
                Return Style
            End Get
            Set(value As eStyle)
                Style = value
            End Set
        End Property


        Public Property MetroColorParameters As Metro.ColorTables.MetroColorGeneratorParameters
            Get
                Return MetroColorGeneratorParameters
            End Get
            Set(value As Metro.ColorTables.MetroColorGeneratorParameters)
                MetroColorGeneratorParameters = value
            End Set
        End Property

        Public Shared Sub ChangeStyle(newStyle As eStyle, blendColor As Color)
            _style = newStyle
            _tint = blendColor
        End Sub

        Public Shared Sub ChangeStyle(newStyle As eStyle)
            ChangeStyle(newStyle, Color.Empty)
        End Sub
    End Class

    ''' <summary>A form in the Office 2007 look.</summary>
    Public Class Office2007Form
        Inherits Form

        Public Property TitleText As String = ""
    End Class

    ''' <summary>A form that hosts a ribbon.</summary>
    Public Class Office2007RibbonForm
        Inherits Office2007Form
    End Class

End Namespace

Namespace DevComponents.DotNetBar.Events
    ''' <summary>Event data naming the source of an event.</summary>
    Public Class EventSourceArgs
        Inherits EventArgs
        Public Sub New(source As eEventSource)
            Me.Source = source
        End Sub
        Public ReadOnly Property Source As eEventSource
    End Class
End Namespace

Namespace DevComponents.DotNetBar.Metro.ColorTables
    ''' <summary>Two colours from which the Metro colours are made; kept as set.</summary>
    Public Class MetroColorGeneratorParameters
        Public Sub New()
        End Sub
        Public Sub New(canvasColor As Color, baseColor As Color)
            Me.CanvasColor = canvasColor
            Me.BaseColor = baseColor
        End Sub
        Public Property CanvasColor As Color
        Public Property BaseColor As Color
    End Class
End Namespace
