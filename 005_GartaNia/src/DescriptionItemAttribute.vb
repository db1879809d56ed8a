''' <summary>
''' Description attribute
''' </summary>
''' <remarks>Version 1
'''          1.1: Namespace conventions</remarks>
Public Class DescriptionItemAttribute
    Inherits System.Attribute

    ''' <summary>
    ''' Alias text that may contain a "{0}" composite-format placeholder.
    ''' </summary>
    Private _DescriptionAlias As String

    ''' <summary>
    '''  Ctor
    ''' </summary>
    Public Sub New(ByVal descriptionAlias As String)
        _DescriptionAlias = descriptionAlias
    End Sub

    Public ReadOnly Property DescriptionAlias() As String
        Get
            Return _DescriptionAlias
        End Get
    End Property

    Public ReadOnly Property HasAttributes() As Boolean
        Get
            ' Expects a non-Nothing alias; true for an alias such as "Item {0}".
            Return _DescriptionAlias.Contains("{0}")
        End Get
    End Property
End Class
