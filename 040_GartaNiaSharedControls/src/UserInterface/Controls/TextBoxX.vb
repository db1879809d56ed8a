' Text box that raises a parameterless ValueChanged on every text change, whether typed or set in
' code. It also carries two optional strings, Expression and ExpressionSample, that read as empty
' when unset.
Namespace UserInterface.Controls
Public Class TextBoxX
    Public Event ValueChanged()
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Public Sub New(ByVal maxLength As Integer, ByVal [readOnly] As Boolean)
        ' Chaining to the default constructor runs InitializeComponent first, so these values
        ' override the designer settings.
        Me.New
        Me.MaxLength = maxLength
        Me.ReadOnly = [readOnly]
    End Sub

    Private Sub TextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.TextChanged
        RaiseEvent ValueChanged()
    End Sub

    Private _Expression As String
    Public Property Expression() As String
        Get
            ' Both getters turn Nothing into String.Empty, so callers never receive Nothing.
            If _Expression Is Nothing Then
                Return String.Empty
            Else
                Return _Expression
            End If
        End Get
        Set(ByVal value As String)
            _Expression = value
        End Set
    End Property

    Private _ExpressionSample As String
    Public Property ExpressionSample() As String
        Get
            If _ExpressionSample Is Nothing Then
                Return String.Empty
            Else
                Return _ExpressionSample
            End If
        End Get
        Set(ByVal value As String)
            _ExpressionSample = value
        End Set
    End Property
End Class
End Namespace
