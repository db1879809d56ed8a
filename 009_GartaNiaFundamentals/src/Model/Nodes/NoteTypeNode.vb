' Represents note types as nodes in the administration tree. The Friend constructor sets
' NodeType.NoteType, so nodes come only from the two Create factories. One factory gives a blank
' node, and the other copies the id and name from a NoteType model object. LoadTreeLevel hands the
' query for a parent's children to provider.NodeBase.LoadTreeLevel. LoadTreeRoot builds the
' labelled virtual node that those levels hang beneath.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Exceptions
Imports GartaNia.Fundamentals.Objects

Namespace Model.Nodes
    Public Class NoteTypeNode
        Inherits NodeBase
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
            Me.NodeType = NodeType.NoteType
        End Sub
        Public Shared Function Create(ByVal provider As Provider) As NoteTypeNode
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New NoteTypeNode(provider)
        End Function

        ''' <summary>
        ''' Only the model object is checked for Nothing here; its Provider is passed to the
        ''' constructor without a check of its own.
        ''' </summary>
        Public Shared Function Create(ByVal noteType As NoteType) As NoteTypeNode
            If noteType Is Nothing Then Throw New ArgumentNullException("noteType")
            Dim node As New NoteTypeNode(noteType.Provider)
            node.Id = noteType.NoteTypeId
            node.Name = noteType.Name
            Return node
        End Function


        Public Overrides ReadOnly Property Image() As GartaNia.Fundamentals.Enums.Images
            Get
                Return Images.NoteType
            End Get
        End Property

        Public Shared Function LoadTreeLevel(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of NodeBase)
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If
            ' Only the parent id, the parent type and the NoteType child type vary; every other
            ' argument is the same fixed default set that the other level loaders in this folder
            ' pass.
            Return provider.NodeBase.LoadTreeLevel(parentId, parentType, NodeType.NoteType, TreeType.None, 0, 0, NodeType.None, False, "", TreeNodeSearchType.All, 0, NodeType.None, 0, True, True, False, False, "", False, False, False)
        End Function

        Public Shared Function LoadTreeRoot(ByVal provider As Provider) As VirtualNode
            Dim root As VirtualNode
            root = New VirtualNode(provider, VirtualNodeType.NoteTypeRoot)
            root.Name = Label.GetLabel("@Note_Types")
            root.HasChildren = True
            ' Places the root under the administration branch, and sets HasChildren above without
            ' checking whether any note types exist.
            root.Parent = VirtualNodeType.AdministrationRoot

            Return root
        End Function
    End Class

End Namespace
