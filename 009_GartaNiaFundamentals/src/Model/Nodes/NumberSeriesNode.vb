' Presents number series as nodes in the administration tree. The Friend constructor fixes
' NodeType.NumberSeries, and Create rejects a missing provider. LoadTreeLevel delegates the
' loading of a parent's children to provider.NodeBase.LoadTreeLevel. LoadTreeRoot builds the
' labelled virtual root under AdministrationRoot.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Interfaces
Imports System.Drawing
Imports GartaNia.Fundamentals.SharedMethods
Imports GartaNia.Fundamentals.Exceptions
Imports GartaNia.Fundamentals.IO

Namespace Model.Nodes
    Public Class NumberSeriesNode
        Inherits NodeBase
        Friend Sub New(ByVal provider As Provider)
            MyBase.New(provider)
            Me.NodeType = NodeType.NumberSeries
        End Sub
        Public Shared Function Create(ByVal provider As Provider) As NumberSeriesNode
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New NumberSeriesNode(provider)
        End Function


        Public Overrides ReadOnly Property Image() As GartaNia.Fundamentals.Enums.Images
            Get
                Return Images.NumberSeries
            End Get
        End Property

        Public Shared Function LoadTreeLevel(ByVal provider As Provider, ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of NodeBase)
            If (provider Is Nothing) Then
                Throw New ArgumentNullException("provider")
            End If
            ' Only parentId, parentType and the NumberSeries child type vary; the remaining
            ' arguments are fixed defaults.
            Return provider.NodeBase.LoadTreeLevel(parentId, parentType, NodeType.NumberSeries, TreeType.None, 0, 0, NodeType.None, False, "", TreeNodeSearchType.All, 0, NodeType.None, 0, True, True, False, False, "", False, False, False)
        End Function

        Public Shared Function LoadTreeRoot(ByVal provider As Provider) As VirtualNode
            Dim root As VirtualNode
            root = New VirtualNode(provider, VirtualNodeType.NumberSeriesRoot)
            root.Name = Label.GetLabel("@NumberSeries_NumberSeries")
            ' Set without checking whether any number series exist.
            root.HasChildren = True
            root.Parent = VirtualNodeType.AdministrationRoot

            Return root
        End Function
    End Class

End Namespace
