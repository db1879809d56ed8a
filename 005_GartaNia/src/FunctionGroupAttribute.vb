''' <summary>
''' .TagAttribute to set function group
''' </summary>
''' <remarks>Version 1
'''                   1.1: Namespace conventions</remarks>
Public Class FunctionGroupAttribute
    Inherits Attribute
    ''' <summary>
    ''' The alias is stored as passed, Nothing included, with no validation.
    ''' </summary>
    Private _GroupAlias As String


    ''' <summary>
    '''  Function group ctor
    ''' </summary>
    Public Sub New(groupAlias As String)
        ' The alias is not checked here.
        _GroupAlias = groupAlias
    End Sub


    ''' <summary>
    '''  Return function group right alias
    ''' </summary>
    Public ReadOnly Property GroupAlias() As String
        Get
            Return _GroupAlias
        End Get
    End Property

End Class
