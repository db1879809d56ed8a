''' <summary>
''' Attribute holding a label alias set at construction; HasAttributes reports a "{0}" placeholder
''' and requires a non-Nothing alias.
''' </summary>
Public Class LabelAttribute
    Inherits System.Attribute

    Private _LabelAlias As String

    Public Sub New(ByVal labelAlias As String)
        _LabelAlias = labelAlias
    End Sub

    Public ReadOnly Property LabelAlias() As String
        Get
            Return _LabelAlias
        End Get
    End Property

    Public ReadOnly Property HasAttributes() As Boolean
        Get
            Return _LabelAlias.Contains("{0}")
        End Get
    End Property
End Class
