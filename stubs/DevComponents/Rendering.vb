' Stand-in for DevComponents.DotNetBar.Rendering (GlobalManager, Office2007Renderer and its colour tables) and
' for RibbonPredefinedColorSchemes and MessageBoxEx. The tables keep the colours set; the plain WinForms
' controls of this stand-in are not painted from them.
Namespace DevComponents.DotNetBar.Rendering

    ''' <summary>Base of the renderers.</summary>
    Public Class BaseRenderer
    End Class

    ''' <summary>Holds the renderer all controls share (an Office2007Renderer from the start).</summary>
    Public NotInheritable Class GlobalManager
        Private Shared _renderer As BaseRenderer = New Office2007Renderer()

        Public Shared Property Renderer As BaseRenderer
            Get
                Return _renderer
            End Get
            Set(value As BaseRenderer)
                _renderer = value
            End Set
        End Property
    End Class

    ''' <summary>The Office 2007 renderer and its colour table.</summary>
    Public Class Office2007Renderer
        Inherits BaseRenderer

        Private _colorTable As New Office2007ColorTable
        Public Event ColorTableChanged As EventHandler

        Public Property ColorTable As Office2007ColorTable
            Get
                Return _colorTable
            End Get
            Set(value As Office2007ColorTable)
                _colorTable = value
                OnColorTableChanged()
            End Set
        End Property

        Friend Sub OnColorTableChanged()
            RaiseEvent ColorTableChanged(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>The colours of the Office 2007 look.</summary>
    Public Class Office2007ColorTable
        Public ReadOnly Property ButtonItemColors As New Office2007ButtonItemColorTableCollection
        Public ReadOnly Property DataGridView As New Office2007DataGridViewColorTable
    End Class

    ''' <summary>Colours of a data grid view.</summary>
    Public Class Office2007DataGridViewColorTable
        Public Property BackgroundColor As Color = SystemColors.AppWorkspace
    End Class

    ''' <summary>The named button colour tables.</summary>
    Public Class Office2007ButtonItemColorTableCollection
        Inherits System.Collections.ObjectModel.KeyedCollection(Of String, Office2007ButtonItemColorTable)

        Protected Overrides Function GetKeyForItem(item As Office2007ButtonItemColorTable) As String
            Return item.Name
        End Function
    End Class

    ''' <summary>The colours of a button in each of its states.</summary>
    Public Class Office2007ButtonItemColorTable
        Public Property Name As String = ""
        Public Property [Default] As Office2007ButtonItemStateColorTable
        Public Property MouseOver As Office2007ButtonItemStateColorTable
        Public Property MouseOverSplitInactive As Office2007ButtonItemStateColorTable
        Public Property Pressed As Office2007ButtonItemStateColorTable
        Public Property Checked As Office2007ButtonItemStateColorTable
        Public Property Expanded As Office2007ButtonItemStateColorTable
        Public Property Disabled As Office2007ButtonItemStateColorTable
    End Class

    ''' <summary>The colours of a button in one state.</summary>
    Public Class Office2007ButtonItemStateColorTable
        Public Property TopBackground As LinearGradientColorTable
        Public Property BottomBackground As LinearGradientColorTable
        Public Property Background As LinearGradientColorTable
        Public Property OuterBorder As LinearGradientColorTable
        Public Property InnerBorder As LinearGradientColorTable
        Public Property Text As Color
    End Class

    ''' <summary>A gradient between two colours.</summary>
    Public Class LinearGradientColorTable
        Public Sub New()
        End Sub

        Public Sub New(color As Color)
            Start = color
            [End] = color
        End Sub

        Public Sub New(start As Color, [end] As Color)
            Me.Start = start
            Me.End = [end]
        End Sub

        Public Sub New(start As Color, [end] As Color, gradientAngle As Integer)
            Me.New(start, [end])
            Me.GradientAngle = gradientAngle
        End Sub

        Public Property Start As Color
        Public Property [End] As Color
        Public Property GradientAngle As Integer = 90
    End Class

End Namespace

Namespace DevComponents.DotNetBar

    ''' <summary>
    ''' Applies the colour table of the global renderer to the controls after it was changed; the
    ''' plain controls of this stand-in are not painted from it, so nothing is to be done (the table
    ''' itself is not changed, so ColorTableChanged is not raised).
    ''' </summary>
    Public NotInheritable Class RibbonPredefinedColorSchemes
        Public Shared Sub ApplyOffice2007ColorTable()
        End Sub
    End Class

    ''' <summary>A message box whose button texts can be localized through LocalizationKeys.</summary>
    Public NotInheritable Class MessageBoxEx
        Public Shared Function Show(text As String) As DialogResult
            Return MessageBox.Show(text)
        End Function

        Public Shared Function Show(text As String, caption As String) As DialogResult
            Return MessageBox.Show(text, caption)
        End Function

        Public Shared Function Show(text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            Return MessageBox.Show(text, caption, buttons, icon)
        End Function
    End Class

End Namespace
