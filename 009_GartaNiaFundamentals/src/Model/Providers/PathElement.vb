' Defines the abstract contract for path lookups that return lists of path elements for a record.
' GetPath looks up by NodeType and record id. GetTreePath looks up within a tree by id, NodeType
' and TreeType. FromXml parses each element through the model's shared FromXml with this
' provider's Provider.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers


    ''' <summary>
    ''' Contract for path lookups. GetPath takes nodeType first, while GetTreePath takes the id
    ''' first.
    ''' </summary>
    Public MustInherit Class PathElement
        Inherits ProviderBase(Of Model.PathElement)

        Public MustOverride Function GetPath(nodeType As NodeType, RecordId As Integer) As GartaNiaObjectList(Of Model.PathElement)
        Public MustOverride Function GetTreePath(id As Integer, nodeType As NodeType, treeType As TreeType) As GartaNiaObjectList(Of Model.PathElement)

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub


        Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As Model.PathElement
            Return Model.PathElement.FromXml(Me.Provider, currentElement)
        End Function
    End Class

End Namespace
