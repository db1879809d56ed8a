' Stand-in for the remaining parts of DevComponents.DotNetBar the GartaNia parts use: Wizard/WizardPage,
' CrumbBar, SuperTooltip, AdvPropertyGrid and the localization hook (LocalizationKeys).
Namespace DevComponents.DotNetBar

    ''' <summary>A wizard: pages shown one at a time, with Back, Next, Finish and Cancel buttons.</summary>
    Public Class Wizard
        Inherits Panel

        Private ReadOnly _pages As New WizardPageCollection
        Private ReadOnly _footer As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True, .FlowDirection = FlowDirection.RightToLeft}
        Private _selected As WizardPage

        Public Sub New()
            BackButtonControl = New ButtonX With {.Text = "< Back", .AutoSize = True}
            NextButtonControl = New ButtonX With {.Text = "Next >", .AutoSize = True}
            FinishButtonControl = New ButtonX With {.Text = "Finish", .AutoSize = True}
            CancelButtonControl = New ButtonX With {.Text = "Cancel", .AutoSize = True}
            _footer.Controls.AddRange(New Control() {CancelButtonControl, FinishButtonControl, NextButtonControl, BackButtonControl})
            Controls.Add(_footer)
            AddHandler BackButtonControl.Click, Sub(s, e) Navigate(-1)
            AddHandler NextButtonControl.Click, Sub(s, e) Navigate(1)
            AddHandler CancelButtonControl.Click, AddressOf CancelClicked
            AddHandler _pages.Changed, AddressOf PagesChanged
        End Sub

        Public ReadOnly Property WizardPages As WizardPageCollection
            Get
                Return _pages
            End Get
        End Property

        Public ReadOnly Property BackButtonControl As ButtonX
        Public ReadOnly Property NextButtonControl As ButtonX
        Public ReadOnly Property FinishButtonControl As ButtonX
        Public ReadOnly Property CancelButtonControl As ButtonX
        Public Property ButtonStyle As eWizardStyle
        Public Property FinishButtonTabIndex As Integer
        Public Property FooterStyle As New ElementStyle
        Public Property HeaderStyle As New WizardHeaderStyle
        Public Property HeaderCaptionFont As Font
        Public Property HeaderDescriptionFont As Font
        Public Property HeaderDescriptionIndent As Integer
        Public Property HeaderDescriptionVisible As Boolean = True
        Public Property HeaderHeight As Integer
        Public Property HeaderImageAlignment As eWizardTitleImageAlignment
        Public Property HeaderTitleIndent As Integer
        Public Property LicenseKey As String = ""

        Public Property BackButtonText As String
            Get
                Return BackButtonControl.Text
            End Get
            Set(value As String)
                BackButtonControl.Text = value
            End Set
        End Property

        Public Property NextButtonText As String
            Get
                Return NextButtonControl.Text
            End Get
            Set(value As String)
                NextButtonControl.Text = value
            End Set
        End Property

        Public Property FinishButtonText As String
            Get
                Return FinishButtonControl.Text
            End Get
            Set(value As String)
                FinishButtonControl.Text = value
            End Set
        End Property

        Public Property CancelButtonText As String
            Get
                Return CancelButtonControl.Text
            End Get
            Set(value As String)
                CancelButtonControl.Text = value
            End Set
        End Property

        Public Property SelectedPage As WizardPage
            Get
                Return _selected
            End Get
            Set(value As WizardPage)
                If value Is Nothing OrElse value Is _selected Then Return
                _selected = value
                For Each p In _pages
                    p.Visible = (p Is value)
                Next
                value.Dock = DockStyle.Fill
                value.BringToFront()
                UpdateButtons()
            End Set
        End Property


        ''' <summary>Enables and shows the buttons as the selected page asks.</summary>
        Friend Sub UpdateButtons()
            Dim p = _selected
            If p Is Nothing Then Return
            Dim i = _pages.IndexOf(p)
            BackButtonControl.Enabled = i > 0
            NextButtonControl.Enabled = State(p.NextButtonEnabled, i < _pages.Count - 1)
            FinishButtonControl.Enabled = State(p.FinishButtonEnabled, i = _pages.Count - 1)
            BackButtonControl.Visible = State(p.BackButtonVisible, True)
            NextButtonControl.Visible = State(p.NextButtonVisible, True)
        End Sub

        Private Shared Function State(s As eWizardButtonState, auto As Boolean) As Boolean
            Select Case s
                Case eWizardButtonState.True : Return True
                Case eWizardButtonState.False : Return False
            End Select
            Return auto
        End Function

        ''' <summary>Raised before Back or Next changes the page; setting Cancel keeps the page.</summary>
        Public Event WizardPageChanging As WizardCancelPageChangeEventHandler

        Private Sub Navigate(delta As Integer)
            If _selected Is Nothing Then Return
            Dim i = _pages.IndexOf(_selected) + delta
            If i < 0 OrElse i >= _pages.Count Then Return
            Dim e As New WizardCancelPageChangeEventArgs(_selected, _pages(i))
            RaiseEvent WizardPageChanging(Me, e)
            If Not e.Cancel Then SelectedPage = _pages(i)
        End Sub


        Private Sub CancelClicked(sender As Object, e As EventArgs)
            If _selected IsNot Nothing Then _selected.RaiseCancelButtonClick(New CancelEventArgs)
        End Sub

        Private Sub PagesChanged(sender As Object, e As EventArgs)
            For Each p In _pages
                p.Owner = Me
                If p.Parent IsNot Me Then Controls.Add(p)
                p.Visible = (p Is _selected)
            Next
            If _selected Is Nothing AndAlso _pages.Count > 0 Then SelectedPage = _pages(0)
        End Sub
    End Class

    ''' <summary>Event data of a wizard's page change that the handler may cancel.</summary>
    Public Class WizardCancelPageChangeEventArgs
        Inherits CancelEventArgs

        Public Sub New(oldPage As WizardPage, newPage As WizardPage)
            Me.OldPage = oldPage
            Me.NewPage = newPage
        End Sub

        Public ReadOnly Property OldPage As WizardPage
        Public ReadOnly Property NewPage As WizardPage
    End Class

    Public Delegate Sub WizardCancelPageChangeEventHandler(sender As Object, e As WizardCancelPageChangeEventArgs)

    ''' <summary>Header style of a wizard (kept as set).</summary>
    Public Class WizardHeaderStyle
        Inherits ElementStyle
        Public Property BorderBottomColor As Color
    End Class

    ''' <summary>The pages of a wizard.</summary>
    Public Class WizardPageCollection
        Inherits System.Collections.ObjectModel.Collection(Of WizardPage)

        Friend Event Changed As EventHandler

        Public Sub AddRange(pages As WizardPage())
            For Each p In pages
                Add(p)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As WizardPage)
            MyBase.InsertItem(index, item)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub
    End Class


    ''' <summary>One page of a wizard.</summary>
    Public Class WizardPage
        Inherits ElementStylePanel

        Private _next, _finish As eWizardButtonState
        Private _nextVisible, _backVisible As eWizardButtonState
        Friend Owner As Wizard

        Public Event CancelButtonClick As CancelEventHandler

        Public Property InteriorPage As Boolean = True
        Public Property HelpButtonVisible As eWizardButtonState

        Public Property NextButtonEnabled As eWizardButtonState
            Get
                Return _next
            End Get
            Set(value As eWizardButtonState)
                _next = value : Changed()
            End Set
        End Property


        Public Property FinishButtonEnabled As eWizardButtonState
            Get
                Return _finish
            End Get
            Set(value As eWizardButtonState)
                _finish = value : Changed()
            End Set
        End Property


        Public Property NextButtonVisible As eWizardButtonState
            Get
                Return _nextVisible
            End Get
            Set(value As eWizardButtonState)
                _nextVisible = value : Changed()
            End Set
        End Property

        Public Property BackButtonVisible As eWizardButtonState
            Get
                Return _backVisible
            End Get
            Set(value As eWizardButtonState)
                _backVisible = value : Changed()
            End Set
        End Property



        Private Sub Changed()
            If Owner IsNot Nothing AndAlso Owner.SelectedPage Is Me Then Owner.UpdateButtons()
        End Sub

        Friend Sub RaiseCancelButtonClick(e As CancelEventArgs)
            RaiseEvent CancelButtonClick(Me, e)
        End Sub



    End Class

    ''' <summary>A bar that shows the path of the selected node as a row of buttons.</summary>
    Public Class CrumbBar
        Inherits ItemControl

        Public Property PathSeparator As String = "\"

        Public Overrides Property AutoSize As Boolean
            Get
                Return MyBase.AutoSize
            End Get
            Set(value As Boolean)
                MyBase.AutoSize = value
            End Set
        End Property
    End Class

    ''' <summary>What a SuperTooltip shows for a control.</summary>
    Public Class SuperTooltipInfo
        Public Property HeaderText As String = ""
        Public Property BodyText As String = ""
        Public Property BodyImage As Image
        Public Property FooterText As String = ""
        Public Property FooterVisible As Boolean = True
    End Class

    ''' <summary>Event data sent before a tooltip shows.</summary>
    Public Class SuperTooltipEventArgs
        Inherits EventArgs
        Public Sub New(source As Object, info As SuperTooltipInfo, location As Point)
            Me.Source = source
            Me.TooltipInfo = info
            Me.Location = location
        End Sub
        Public Property Cancel As Boolean
        Public ReadOnly Property Source As Object
        Friend Property TooltipInfo As SuperTooltipInfo
        Public Property Location As Point
        Public Property Size As Size
    End Class

    Public Delegate Sub SuperTooltipEventHandler(sender As Object, e As SuperTooltipEventArgs)

    ''' <summary>Shows a header, body and footer text as a tooltip for controls and items.</summary>
    Public Class SuperTooltip
        Inherits Component

        Private ReadOnly _tip As New ToolTip
        Private ReadOnly _infos As New Dictionary(Of Object, SuperTooltipInfo)

        Public Event BeforeTooltipDisplay As SuperTooltipEventHandler

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public Property DefaultTooltipSettings As New SuperTooltipInfo
        Public Property CheckTooltipPosition As Boolean
        Public Property DefaultFont As Font
        Public Property DelayTooltipHideDuration As Integer
        Public Property MinimumTooltipSize As Size
        Public Property PositionBelowControl As Boolean = True
        Public Property TooltipDuration As Integer
        Public Property MaximumWidth As Integer
        Public Property LicenseKey As String = ""

        Public Sub SetSuperTooltip(source As Object, info As SuperTooltipInfo)
            If info Is Nothing Then _infos.Remove(source) Else _infos(source) = info
            Dim c = TryCast(source, Control)
            If c IsNot Nothing Then _tip.SetToolTip(c, If(info Is Nothing, Nothing, TextOf(info)))
        End Sub


        Private Shared Function TextOf(info As SuperTooltipInfo) As String
            Dim parts As New List(Of String)
            If info.HeaderText <> "" Then parts.Add(info.HeaderText)
            If info.BodyText <> "" Then parts.Add(info.BodyText)
            If info.FooterVisible AndAlso Not String.IsNullOrEmpty(info.FooterText) Then parts.Add(info.FooterText)
            Return String.Join(Environment.NewLine, parts)
        End Function

        ''' <summary>Shows the tooltip set for the source (or the default settings) below or at the source.</summary>
        Public Sub ShowTooltip(source As Object)
            Dim c = TryCast(source, Control)
            If c Is Nothing Then
                Dim item = TryCast(source, BaseItem)
                If item IsNot Nothing Then c = item.View
            End If
            If c Is Nothing Then Return
            Dim info As SuperTooltipInfo = Nothing
            If Not _infos.TryGetValue(source, info) Then info = DefaultTooltipSettings
            Dim p = If(PositionBelowControl, New Point(0, c.Height), Point.Empty)
            Dim args As New SuperTooltipEventArgs(source, info, c.PointToScreen(p))
            RaiseEvent BeforeTooltipDisplay(Me, args)
            If args.Cancel OrElse args.TooltipInfo Is Nothing Then Return
            If TooltipDuration > 0 Then
                _tip.Show(TextOf(args.TooltipInfo), c, p, TooltipDuration * 1000)
            Else
                _tip.Show(TextOf(args.TooltipInfo), c, p)
            End If
        End Sub

        Public Sub ShowTooltip(source As Object, screenLocation As Point)
            ShowTooltip(source)
        End Sub

        Public Sub HideTooltip()
            For Each k In _infos.Keys.OfType(Of Control)()
                _tip.Hide(k)
            Next
            _tip.RemoveAll()
            For Each kv In _infos
                Dim c = TryCast(kv.Key, Control)
                If c IsNot Nothing Then _tip.SetToolTip(c, TextOf(kv.Value))
            Next
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _tip.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    ''' <summary>A property grid.</summary>
    Public Class AdvPropertyGrid
        Inherits PropertyGrid
        Implements ISupportInitialize

        Public Property GridLinesColor As Color

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>Event data asking for the text of a localization key.</summary>
    Public Class LocalizeEventArgs
        Inherits EventArgs
        Public Property Key As String = ""
        Public Property LocalizedValue As String
        Public Property Handled As Boolean
    End Class

    Public Delegate Sub DotNetBarManagerLocalizeEventHandler(sender As Object, e As LocalizeEventArgs)

    ''' <summary>The keys of the library's own texts and the hook that lets the application give them.</summary>
    Public Class LocalizationKeys
        Public Const MessageBoxCancelButton As String = "sysMsgBoxCancelButton"
        Public Const MessageBoxCloseButton As String = "sysMsgBoxCloseButton"
        Public Const MessageBoxHelpButton As String = "sysMsgBoxHelpButton"
        Public Const MessageBoxNoButton As String = "sysMsgBoxNoButton"
        Public Const MessageBoxOkButton As String = "sysMsgBoxOkButton"
        Public Const MessageBoxYesButton As String = "sysMsgBoxYesButton"
        Public Const OverlfowDisplayMoreTooltip As String = "sysOverflowMore"

        Public Shared Event LocalizeString As DotNetBarManagerLocalizeEventHandler

    End Class

End Namespace
