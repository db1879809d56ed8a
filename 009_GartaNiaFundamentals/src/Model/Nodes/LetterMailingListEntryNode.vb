Namespace Model.Nodes
''' <summary>
''' An entry in a letter mailing list. It has no root loader of its own.
''' </summary>
Public Class LetterMailingListEntryNode
    Inherits NodeBase

#Region "Constuctors"


    Friend Sub New(ByVal provider As Provider)
        MyBase.New(provider)
        Me.NodeType = Enums.NodeType.LetterMailingListEntry
    End Sub

    ''' <summary>
    '''     Create a new mailing list entry
    ''' </summary>
    ''' <param name="provider">The current provider</param>
    ''' <returns>The new created mailing list entry</returns>
    Public Shared Function Create(ByVal provider As Provider) As LetterMailingListEntryNode
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        Return New LetterMailingListEntryNode(provider)
    End Function

#End Region

#Region "NodeBase"

    Public Overrides ReadOnly Property Image() As Enums.Images
        Get
            Return Enums.Images.LetterMailingList
        End Get
    End Property

#End Region

#Region "TreeLevel"

    ''' <summary>
    '''     Load all mailing list entry child nodes
    ''' </summary>
    ''' <param name="provider">The current provider</param>
    ''' <param name="parentId">The id of the parent mailing list entry</param>
    ''' <param name="parentType">The type of the parent mailing list entry</param>
    ''' <returns>A GartaNiaObjectList containing all mailing list entry nodes</returns>
    Public Shared Function LoadTreeLevel(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As Enums.NodeType) As GartaNiaObjectList(Of NodeBase)
        If provider Is Nothing Then
            Throw New ArgumentNullException("provider")
        End If

        ' The child type passed is parentType itself, so the nodes returned are of whatever type
        ' the caller gives for the parent, not LetterMailingListEntry.
        Return provider.NodeBase.LoadTreeLevel(parentId, parentType, parentType, Enums.TreeType.Standard, 0, 0, Enums.NodeType.None, False, "", -2, 0, Enums.NodeType.None, 0, True, True, False, False, "", False, False, False)
    End Function

#End Region
End Class
End Namespace
