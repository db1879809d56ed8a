' Attribute carrying an icon name given at construction and read-only afterwards.
Namespace Fundamentals.Model

Public Class IconAttribute
    Inherits Attribute

    Private _IconName As String

    Public Sub New(iconName As String)
        _IconName = iconName
    End Sub
    Public ReadOnly Property IconName As String
        Get
            Return _IconName
        End Get
    End Property

End Class
End Namespace
