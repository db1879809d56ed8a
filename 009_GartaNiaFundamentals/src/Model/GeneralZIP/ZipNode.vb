
Namespace Model.GeneralZIP
    ''' <summary>
    ''' One node (folder, file or document) of the tree a structure is zipped into: its name, the
    ''' record and node type it stands for, and its child nodes. Written from its callers, the file
    ''' providers' GetPathToZIP, which return the tree as XML.
    ''' </summary>
    Public Class ZipNode
        Inherits GartaNiaObject

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Property Name As String
        Public Property NodeId As Integer
        Public Property NodeType As Enums.NodeType
        Public Property Children As New GartaNiaObjectList(Of ZipNode)

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim element As System.Xml.XmlElement = parentElement.OwnerDocument.CreateElement(GetType(ZipNode).Name)
            parentElement.AppendChild(element)
            SetAttribute(element, "name", Name)
            SetAttribute(element, "nodeId", NodeId)
            SetAttribute(element, "nodeType", CInt(NodeType))
            For Each child As ZipNode In Children
                child.ToXml(element)
            Next
            Return element
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As ZipNode
            If currentElement Is Nothing Then Return Nothing
            Dim result As New ZipNode(provider)
            result.Name = GetString(currentElement, "name")
            result.NodeId = GetInteger(currentElement, "nodeId")
            result.NodeType = CType(GetInteger(currentElement, "nodeType"), Enums.NodeType)
            For Each child As System.Xml.XmlNode In currentElement.ChildNodes
                Dim childElement As System.Xml.XmlElement = TryCast(child, System.Xml.XmlElement)
                If childElement IsNot Nothing AndAlso childElement.Name = GetType(ZipNode).Name Then result.Children.Add(FromXml(provider, childElement))
            Next
            Return result
        End Function
    End Class
End Namespace
