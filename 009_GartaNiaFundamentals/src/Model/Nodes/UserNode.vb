Option Explicit On

Namespace Model.Nodes

  ''' <summary>
  ''' Represents a UserNode object
  ''' </summary>
  Public Class UserNode
    Inherits NodeBase

#Region "Constructor"

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="provider"></param>
    Private Sub New(ByVal provider As Provider)
      ' Private, so instances can only come from Create, which rejects a missing provider.
      MyBase.New(provider)
      'Set the NodeType
      NodeType = Enums.NodeType.UserNode
    End Sub

#End Region

#Region "Shared Functions"
    ''' <summary>
    ''' Creates a new Instance of UserNode
    ''' </summary>
    ''' <param name="provider">Current Provider</param>
    ''' <returns>New Instance of UserNode Class</returns>
    Public Overloads Shared Function Create(ByVal provider As Provider) As UserNode
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      Else
        Return New UserNode(provider)
      End If
    End Function
#End Region

#Region "Overridden Functions/Subs"

    ''' <summary>
    ''' Returns the Image of the object
    ''' </summary>
    ''' <returns>Image</returns>
    Public Overrides ReadOnly Property Image() As Enums.Images
      Get
        ' Every UserNode shows the folder image. This is not the image VirtualNode gives its
        ' UserNode virtual type.
        Return Enums.Images.Folder
      End Get
    End Property

#End Region

  End Class
End Namespace
