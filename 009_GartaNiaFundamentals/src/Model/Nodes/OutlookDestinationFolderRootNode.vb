' Outlook destination-folder root node, typed NodeType.DestinationFolderNode, whose Image is
' always Images.Unknown.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Exceptions
Imports GartaNia.Fundamentals.SharedMethods

Namespace Model.Nodes
    Public Class OutlookDestinationFolderRootNode
        Inherits OutlookBase
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
            Me.NodeType = NodeType.DestinationFolderNode
        End Sub
        ''' <summary>
        ''' Returns a bare node with only NodeType set; OutlookBase.CreateDestinationFolderRoot is
        ''' the factory that also fills in id -5, the label and the hidden visibility.
        ''' </summary>
        Public Shared Function Create(ByVal provider As Provider) As OutlookDestinationFolderRootNode
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New OutlookDestinationFolderRootNode(provider)
        End Function

        Public Overrides ReadOnly Property Image() As GartaNia.Fundamentals.Enums.Images
            Get
                Return Images.Unknown
            End Get
        End Property
    End Class
End Namespace
