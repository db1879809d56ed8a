' Stand-in for DevComponents.DotNetBar.Controls (TextBoxX, CheckBoxX, ComboBoxEx, GroupPanel, DataGridViewX,
' ListViewEx, ProgressBarX, ReflectionLabel), each derived from the nearest WinForms control.
Namespace DevComponents.DotNetBar.Controls

    ''' <summary>A text box with an optional custom button inside its right edge.</summary>
    Public Class TextBoxX
        Inherits TextBox

        Private ReadOnly _button As New Button With {.Dock = DockStyle.Right, .Width = 20, .Visible = False, .Cursor = Cursors.Default, .FlatStyle = FlatStyle.Flat}
        Private Shared ReadOnly _tips As New ToolTip

        Public Event ButtonCustomClick As EventHandler

        Public Sub New()
            _button.FlatAppearance.BorderSize = 0
            Controls.Add(_button)
            AddHandler _button.Click, Sub(s, e) RaiseEvent ButtonCustomClick(Me, EventArgs.Empty)
            AddHandler ButtonCustom.Changed, Sub(s, e)
                                                 _button.Visible = ButtonCustom.Visible
                                                 _button.Image = ButtonCustom.Image
                                                 _tips.SetToolTip(_button, ButtonCustom.Tooltip)
                                             End Sub
        End Sub

        Public Property Border As New ElementStyle
        Public Property PreventEnterBeep As Boolean
        Public Property WatermarkEnabled As Boolean = True
        Public Property WatermarkText As String = ""
        Public ReadOnly Property ButtonCustom As New InputButtonSettings
        ''' <summary>Back color while disabled; Empty keeps the system's disabled color.</summary>
        Public Property DisabledBackColor As Color
        Private _enabledBackColor As Color

        Protected Overrides Sub OnEnabledChanged(e As EventArgs)
            If Not DisabledBackColor.IsEmpty Then
                If Enabled Then
                    BackColor = _enabledBackColor
                Else
                    _enabledBackColor = BackColor
                    BackColor = DisabledBackColor
                End If
            End If
            MyBase.OnEnabledChanged(e)
        End Sub

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            If PreventEnterBeep AndAlso e.KeyChar = ChrW(13) AndAlso Not Multiline Then e.Handled = True
            MyBase.OnKeyPress(e)
        End Sub
    End Class

    ''' <summary>Settings of a button shown inside an input control.</summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class InputButtonSettings
        Private _visible As Boolean
        Private _image As Image
        Private _tooltip As String = ""
        Friend Event Changed As EventHandler

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Image As Image
            Get
                Return _image
            End Get
            Set(value As Image)
                _image = value
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Tooltip As String
            Get
                Return _tooltip
            End Get
            Set(value As String)
                _tooltip = If(value, "")
                RaiseEvent Changed(Me, EventArgs.Empty)
            End Set
        End Property
    End Class

    ''' <summary>A check box or radio button.</summary>
    Public Class CheckBoxX
        Inherits CheckBox

        Private _checkStyle As eCheckBoxStyle
        Public Property BackgroundStyle As New ElementStyle
        Public Property Style As eDotNetBarStyle
        Public Property FocusCuesEnabled As Boolean = True

        ''' <summary>The check as a value: "Y" when checked, "N" when not.</summary>
        Public Property CheckValue As Object
            Get
                Return If(Checked, "Y", "N")
            End Get
            Set(value As Object)
                Checked = value IsNot Nothing AndAlso (value.Equals("Y") OrElse value.Equals(True))
            End Set
        End Property

        Public Property CheckBoxStyle As eCheckBoxStyle
            Get
                Return _checkStyle
            End Get
            Set(value As eCheckBoxStyle)
                _checkStyle = value
                AutoCheck = (value = eCheckBoxStyle.CheckBox)
            End Set
        End Property

        Protected Overrides Sub OnClick(e As EventArgs)
            If _checkStyle = eCheckBoxStyle.RadioButton Then
                If Not Checked Then Checked = True
            End If
            MyBase.OnClick(e)
        End Sub

        Protected Overrides Sub OnCheckedChanged(e As EventArgs)
            If _checkStyle = eCheckBoxStyle.RadioButton AndAlso Checked AndAlso Parent IsNot Nothing Then
                For Each c In Parent.Controls.OfType(Of CheckBoxX)()
                    If c IsNot Me AndAlso c.CheckBoxStyle = eCheckBoxStyle.RadioButton Then c.Checked = False
                Next
            End If
            MyBase.OnCheckedChanged(e)
        End Sub
    End Class

    ''' <summary>A combo box; when owner drawn it draws the image and text of ComboItem entries.</summary>
    Public Class ComboBoxEx
        Inherits ComboBox

        Public Property Style As eDotNetBarStyle

        Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
            MyBase.OnDrawItem(e)
            If e.Index < 0 OrElse e.Index >= Items.Count Then Return
            e.DrawBackground()
            Dim item = Items(e.Index)
            Dim ci = TryCast(item, DevComponents.Editors.ComboItem)
            Dim x = e.Bounds.X + 2
            If ci IsNot Nothing AndAlso ci.Image IsNot Nothing Then
                Dim h = Math.Min(e.Bounds.Height - 2, ci.Image.Height)
                Dim w = CInt(ci.Image.Width * (h / CDbl(Math.Max(1, ci.Image.Height))))
                e.Graphics.DrawImage(ci.Image, New Rectangle(x, e.Bounds.Y + (e.Bounds.Height - h) \ 2, w, h))
                x += w + 3
            End If
            Dim font = Me.Font
            If ci IsNot Nothing AndAlso ci.FontSize > 0 Then font = New Font(Me.Font.FontFamily, ci.FontSize)
            TextRenderer.DrawText(e.Graphics, GetItemText(item), font, New Rectangle(x, e.Bounds.Y, e.Bounds.Right - x, e.Bounds.Height), e.ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left)
            e.DrawFocusRectangle()
        End Sub

        Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            Dim ci = TryCast(SelectedItem, DevComponents.Editors.ComboItem)
            If ci IsNot Nothing Then ci.RaiseClick()
        End Sub
    End Class

    ''' <summary>A panel with a title; the title is the Text, shown by a GroupBox frame.</summary>
    Public Class GroupPanel
        Inherits GroupBox

        Public Property CanvasColor As Color
        Public Property ColorSchemeStyle As eDotNetBarStyle
        Public Property DisabledBackColor As Color = Color.Empty
        Public Property DrawTitleBox As Boolean = True
        Public Property Style As New ElementStyle
        Public Property StyleMouseDown As New ElementStyle
        Public Property StyleMouseOver As New ElementStyle
    End Class

    ''' <summary>A data grid view.</summary>
    Public Class DataGridViewX
        Inherits DataGridView

        Public Property HighlightSelectedColumnHeaders As Boolean = True
        Public Property PaintEnhancedSelection As Boolean = True

        ''' <summary>
        ''' The grid has the focus of its window: it is focused, or it is where its window keeps the focus while the
        ''' window is not active again after a dialog closed (a click on the grid puts it there, as Windows gives it back).
        ''' </summary>
        Public Overrides ReadOnly Property Focused As Boolean
            Get
                Dim active As Control = FindForm()
                While TypeOf active Is ContainerControl
                    active = DirectCast(active, ContainerControl).ActiveControl
                End While
                Return MyBase.Focused OrElse active Is Me
            End Get
        End Property
    End Class

    ''' <summary>A grid column of buttons. BeforeCellPaint is raised before each of its cells paints.</summary>
    Public Class DataGridViewButtonXColumn
        Inherits DataGridViewButtonColumn

        Public Event BeforeCellPaint As EventHandler(Of BeforeCellPaintEventArgs)

        Public Sub New()
            CellTemplate = New DataGridViewButtonXCell()
        End Sub

        Public Property ColorTable As eButtonColor
        Public Property Image As Image
        Public Property Style As eDotNetBarStyle

        Friend Sub OnBeforeCellPaint(e As BeforeCellPaintEventArgs)
            RaiseEvent BeforeCellPaint(Me, e)
        End Sub
    End Class

    ''' <summary>A cell of a DataGridViewButtonXColumn: tells its column before it paints.</summary>
    Public Class DataGridViewButtonXCell
        Inherits DataGridViewButtonCell

        Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer, elementState As DataGridViewElementStates, value As Object, formattedValue As Object, errorText As String, cellStyle As DataGridViewCellStyle, advancedBorderStyle As DataGridViewAdvancedBorderStyle, paintParts As DataGridViewPaintParts)
            Dim column As DataGridViewButtonXColumn = TryCast(OwningColumn, DataGridViewButtonXColumn)
            If column IsNot Nothing Then column.OnBeforeCellPaint(New BeforeCellPaintEventArgs(rowIndex, ColumnIndex))
            MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, elementState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
        End Sub
    End Class

    ''' <summary>The row and column of the cell about to paint.</summary>
    Public Class BeforeCellPaintEventArgs
        Inherits EventArgs

        Public Sub New(rowIndex As Integer, columnIndex As Integer)
            Me.RowIndex = rowIndex
            Me.ColumnIndex = columnIndex
        End Sub

        Public ReadOnly Property RowIndex As Integer
        Public ReadOnly Property ColumnIndex As Integer
    End Class

    ''' <summary>A list view.</summary>
    Public Class ListViewEx
        Inherits ListView

        Public Property Border As New ElementStyle
        Public Property DisabledBackColor As Color = Color.Empty
    End Class

    ''' <summary>A progress bar.</summary>
    Public Class ProgressBarX
        Inherits ProgressBar

        Public Property BackgroundStyle As New ElementStyle
        Public Property TextVisible As Boolean
    End Class

    ''' <summary>A label (the reflection is not drawn).</summary>
    Public Class ReflectionLabel
        Inherits Label

        Public Property BackgroundStyle As New ElementStyle
        Public Property ReflectionEnabled As Boolean = True
    End Class

End Namespace

