' Models an icon record as a tree node. Create checks the provider, and the Friend constructor
' fixes the node type to IconRecord.
Namespace Model.Nodes
Public Class IconNode
    Inherits NodeBase

#Region "Constuctors"


    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
        Me.NodeType = Enums.NodeType.IconRecord
    End Sub

    ''' <summary>
    '''     Create a new icon
    ''' </summary>
    ''' <param name="provider">The current provider</param>
    ''' <returns>The new created icon</returns>
    Public Shared Function Create(ByVal provider As Provider) As IconNode
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        Return New IconNode(provider)
    End Function

#End Region

#Region "NodeBase"

    Public Overrides ReadOnly Property Image() As Enums.Images
        Get
            ' Icons return Images.None, so this type supplies no fixed image.
            Return Enums.Images.None
        End Get
    End Property

#End Region
End Class
End Namespace
