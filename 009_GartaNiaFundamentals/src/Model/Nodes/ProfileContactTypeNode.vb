' Declares a tree node typed as ProfileContactType that carries no data of its own and shows no
' image.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Nodes

	Public Class ProfileContactTypeNode
		Inherits NodeBase

#Region "Constructor"

    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
        NodeType = NodeType.ProfileContactType
    End Sub

    ''' <summary>
    ''' The Friend constructor keeps outside code on this path, which rejects a null provider.
    ''' </summary>
    Public Shared Function Create(provider As Provider) As ProfileContactTypeNode
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If
        Dim node As New ProfileContactTypeNode(provider)
        Return node
    End Function
#End Region

#Region "Methods"

		Public Overrides ReadOnly Property Image() As Images
			Get
            Return Images.None
			End Get
        End Property


#End Region

End Class
End Namespace
