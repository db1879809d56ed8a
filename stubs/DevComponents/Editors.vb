' Stand-in for DevComponents.Editors: ComboItem, IntegerInput, DoubleInput and DateTimeAdv.DateTimeInput.
Namespace DevComponents.Editors

    ''' <summary>An entry of a combo box with text, image and tag.</summary>
    Public Class ComboItem
        Inherits Component

        Public Event Click As EventHandler

        Public Sub New()
        End Sub

        Public Sub New(text As String)
            Me.Text = text
        End Sub

        Public Sub New(text As String, image As Image)
            Me.Text = text
            Me.Image = image
        End Sub

        Public Property Text As String = ""
        Public Property Image As Image
        Public Property Tag As Object
        Public Property Value As Object
        Public Property FontName As String = ""
        Public Property FontSize As Single
        Public Property FontStyle As FontStyle
        Public Property ForeColor As Color = Color.Empty
        Public Property TextAlignment As StringAlignment
        Public Property TextLineAlignment As StringAlignment
        Public Property ImagePosition As HorizontalAlignment

        Public Sub RaiseClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ''' <summary>Base of the numeric inputs: an up-down box.</summary>
    Public Class NumericInputBase
        Inherits NumericUpDown

        Public Property BackgroundStyle As New DevComponents.DotNetBar.ElementStyle
        Public Property WatermarkText As String = ""

        Public Property ShowUpDown As Boolean
            Get
                Return Controls.Count > 0 AndAlso Controls(0).Visible
            End Get
            Set(value As Boolean)
                If Controls.Count > 0 Then Controls(0).Visible = value
            End Set
        End Property

    End Class

    ''' <summary>A whole-number input.</summary>
    Public Class IntegerInput
        Inherits NumericInputBase

        Public Sub New()
            Minimum = Integer.MinValue
            Maximum = Integer.MaxValue
        End Sub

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

        Public Property MaxValue As Integer
            Get
                Return CInt(Maximum)
            End Get
            Set(value As Integer)
                Maximum = value
            End Set
        End Property
    End Class

    ''' <summary>A decimal-number input.</summary>
    Public Class DoubleInput
        Inherits NumericInputBase

        Public Sub New()
            Minimum = Decimal.MinValue
            Maximum = Decimal.MaxValue
            DecimalPlaces = 2
        End Sub

        Public Shadows Property Value As Double
            Get
                Return CDbl(MyBase.Value)
            End Get
            Set(value As Double)
                MyBase.Value = Math.Max(Minimum, Math.Min(Maximum, CDec(value)))
            End Set
        End Property

        Public Property MinValue As Double
            Get
                Return CDbl(Minimum)
            End Get
            Set(value As Double)
                Minimum = CDec(value)
            End Set
        End Property

        Public Property MaxValue As Double
            Get
                Return CDbl(Maximum)
            End Get
            Set(value As Double)
                Maximum = CDec(value)
            End Set
        End Property
    End Class

End Namespace

Namespace DevComponents.Editors.DateTimeAdv

    ''' <summary>A date and time input.</summary>
    Public Class DateTimeInput
        Inherits DateTimePicker

        Public Property BackgroundStyle As New DevComponents.DotNetBar.ElementStyle
        Public Property WatermarkText As String = ""
        Public Property IsEmpty As Boolean
        Public Property ShowUpDown As Boolean
        Public Property Style As DevComponents.DotNetBar.eDotNetBarStyle

        Public Shared ReadOnly Property CurrentCulture As Globalization.CultureInfo
            Get
                Return Globalization.CultureInfo.CurrentCulture
            End Get
        End Property

    End Class

End Namespace
