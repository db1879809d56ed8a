
Namespace Model
    ''' <summary>
    ''' PathElement record. Written from its callers and from the providers that load and save it
    ''' (property names and types as those providers read and write them).
    ''' </summary>
    Public Class PathElement
        Inherits GartaNiaObject

        Protected Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Property Id As Integer
        Public Property ParentId As Integer
        Public Property Name As String
        Public Property Type As NodeType
        Public Property ParentType As NodeType

        ''' <summary>The lengths a path element's name may be cut to (the number is the length).</summary>
        Public Enum StringLengthTypes
            Name_50 = 50
        End Enum

        ''' <summary>True for the element of the general archive, the root the document paths start from.</summary>
        Public ReadOnly Property IsGeneralArchive As Boolean
            Get
                Return Type = NodeType.GeneralArchive
            End Get
        End Property

        ''' <summary>The path from the root to the record id of nodeType.</summary>
        Public Shared Function GetPath(ByVal provider As Provider, ByVal id As Integer, ByVal nodeType As NodeType) As GartaNiaObjectList(Of PathElement)
            Return provider.PathElement.GetPath(nodeType, id)
        End Function

        ''' <summary>The path to id of nodeType in the tree of treeType.</summary>
        Public Shared Function GetTreePath(ByVal provider As Provider, ByVal id As Integer, ByVal nodeType As NodeType, ByVal treeType As TreeType) As GartaNiaObjectList(Of PathElement)
            Return provider.PathElement.GetTreePath(id, nodeType, treeType)
        End Function

        Public Shared Function Create(ByVal provider As Provider) As PathElement
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New PathElement(provider)
        End Function

        Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim element As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(element, "id", Id)
            SetAttribute(element, "parentId", ParentId)
            SetAttribute(element, "name", Name)
            SetAttribute(element, "type", CInt(Type))
            SetAttribute(element, "parentType", CInt(ParentType))
            Return element
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As PathElement
            If currentElement Is Nothing Then Throw New ArgumentNullException("currentElement")
            Dim result As New PathElement(provider)
            result.Id = GetInteger(currentElement, "id")
            result.ParentId = GetInteger(currentElement, "parentId")
            result.Name = GetString(currentElement, "name")
            result.Type = CType(GetInteger(currentElement, "type"), NodeType)
            result.ParentType = CType(GetInteger(currentElement, "parentType"), NodeType)
            Return result
        End Function

        Public Shared Function FromXml(ByVal provider As Provider, ByVal parentElement As System.Xml.XmlElement, ByVal name As String) As PathElement
            Dim element As System.Xml.XmlElement = TryCast(parentElement.SelectSingleNode(name), System.Xml.XmlElement)
            If element Is Nothing Then Return Nothing
            Return FromXml(provider, TryCast(element.FirstChild, System.Xml.XmlElement))
        End Function

        Public Shared Function FromUserFriendlyXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement, ByVal version As String) As PathElement
            Return FromXml(provider, currentElement)
        End Function


        ''' <summary>
        ''' The path of the node as its element names, each followed by a backslash ("A\B\").
        ''' formatFileNames formats the names of organisation nodes as file names where the storage
        ''' supports it; withoutLastElement leaves out the node itself.
        ''' </summary>
        Public Shared Function GetPathString(ByVal provider As Provider, ByVal id As Integer, ByVal nodeType As NodeType, Optional ByVal formatFileNames As Boolean = False, Optional ByVal withoutLastElement As Boolean = False) As String
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Dim list As GartaNiaObjectList(Of PathElement)
            Dim databasePathElement As Providers.Database.PathElement = TryCast(provider.PathElement, Providers.Database.PathElement)
            If databasePathElement IsNot Nothing Then
                list = databasePathElement.GetPath(nodeType, id, formatFileNames)
            Else
                list = provider.PathElement.GetPath(nodeType, id)
            End If
            Dim result As New System.Text.StringBuilder
            If list Is Nothing Then Return String.Empty
            Dim count As Integer = list.Count
            If withoutLastElement AndAlso count > 0 Then count -= 1
            For i As Integer = 0 To count - 1
                result.Append(list(i).Name).Append("\")
            Next
            Return result.ToString()
        End Function
    End Class
End Namespace
