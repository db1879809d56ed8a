' Outlook last-archived root node, typed NodeType.LastArchivedNode, whose Image is always
' Images.Unknown.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Exceptions
Imports GartaNia.Fundamentals.SharedMethods

Namespace Model.Nodes
    Public Class OutlookLastArchivedRootNode
        Inherits OutlookBase
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
            Me.NodeType = NodeType.LastArchivedNode
        End Sub
        ''' <summary>
        ''' Returns a bare node with only NodeType set; OutlookBase.CreateLastArchivedRoot is the
        ''' factory that also fills in id -3, the label and NodeKind.
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider) As OutlookLastArchivedRootNode
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New OutlookLastArchivedRootNode(provider)
        End Function

        Public Overrides ReadOnly Property Image() As GartaNia.Fundamentals.Enums.Images
            Get
                Return Images.Unknown
            End Get
        End Property
    End Class

End Namespace
