' Stand-in for DevComponents.Editors: ComboItem, IntegerInput and DateTimeAdv.DateTimeInput.
Namespace DevComponents.Editors

    ''' <summary>An entry of a combo box with text, image and tag; ComboBoxEx draws it.</summary>
    Public Class ComboItem
        Inherits Component

        Public Event Click As EventHandler

        Public Property Text As String = ""
        Public Property Image As Image
        Public Property Tag As Object
        Public Property FontSize As Single
        ''' <summary>The value the entry stands for.</summary>
        Public Property Value As Object

        Public Sub New()
        End Sub

        Public Sub New(text As String)
            Me.Text = text
        End Sub

        Public Sub New(text As String, image As Image)
            Me.Text = text
            Me.Image = image
        End Sub

        Friend Sub RaiseClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ''' <summary>A whole-number input: an up-down box.</summary>
    Public Class IntegerInput
        Inherits NumericUpDown

        Public Sub New()
            Minimum = Integer.MinValue
            Maximum = Integer.MaxValue
        End Sub

        Public Property BackgroundStyle As New DevComponents.DotNetBar.ElementStyle

        Public Shadows Property Value As Integer
            Get
                Return CInt(MyBase.Value)
            End Get
            Set(value As Integer)
                MyBase.Value = Math.Max(Minimum, Math.Min(Maximum, CDec(value)))
            End Set
        End Property

        Public Property MinValue As Integer
            Get
                Return CInt(Minimum)
            End Get
            Set(value As Integer)
                Minimum = value
            End Set
        End Property

        ''' <summary>Shows or hides the up and down arrows.</summary>
        Public Property ShowUpDown As Boolean
            Get
                Return Controls.Count > 0 AndAlso Controls(0).Visible
            End Get
            Set(value As Boolean)
                If Controls.Count > 0 Then Controls(0).Visible = value
            End Set
        End Property
    End Class

End Namespace

Namespace DevComponents.Editors.DateTimeAdv

    ''' <summary>A date and time input; its culture is shared by all inputs.</summary>
    Public Class DateTimeInput
        Inherits DateTimePicker

        Public Shared Property CurrentCulture As Globalization.CultureInfo = Globalization.CultureInfo.CurrentCulture
    End Class

End Namespace
