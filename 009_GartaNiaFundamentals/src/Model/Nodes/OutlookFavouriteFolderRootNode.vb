' Outlook favourite-folder root node, typed NodeType.FavouriteFolderRoot, whose Image is always
' Images.Unknown.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Exceptions
Imports GartaNia.Fundamentals.SharedMethods

Namespace Model.Nodes
    Public Class OutlookFavouriteFolderRootNode
        Inherits OutlookBase
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
            Me.NodeType = NodeType.FavouriteFolderRoot
        End Sub
        ''' <summary>
        ''' Returns a bare node with only NodeType set; OutlookBase.CreateFavouriteFolderRoot is the
        ''' factory that also fills in id -6, the label and NodeKind.
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider) As OutlookFavouriteFolderRootNode
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New OutlookFavouriteFolderRootNode(provider)
        End Function

        Public Overrides ReadOnly Property Image() As GartaNia.Fundamentals.Enums.Images
            Get
                Return Images.Unknown
            End Get
        End Property
    End Class
End Namespace
