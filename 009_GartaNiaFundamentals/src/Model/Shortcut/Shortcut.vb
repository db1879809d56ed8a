' Shortcut is a data object that links a node, given by its id and node type, to a record, given
' by its table id and record id, and carries a shortcut type. The shared functions check their
' arguments and then hand the work to provider.Shortcut, while the instance methods use the
' object's own Provider. ToXml and FromXml write and read the same attribute names, so a shortcut
' can make a round trip through XML. Save stores the id the provider returns, and later calls such
' as Move and Exists work from that state.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Nodes

Namespace Model.Shortcut

    Public Class Shortcut
        Inherits GartaNia.Fundamentals.Model.GartaNiaObject

#Region "Public Enum"

        ''' <summary>
        ''' These are the outcomes that SaveMultiple passes back from provider.Shortcut.SaveMultiple
        ''' when it creates shortcuts for a list of records.
        ''' </summary>
        Public Enum ResultCretingShortcuts
            Unknown
            AllCreatedSuccess
            PartOfIDsAlreadyExists
            AllShortcutsAlreadyExists
            ExceptionOnServer
            IncorrectRecordIdList
        End Enum
#End Region

#Region "Private Members"
        ''' <summary>
        ''' This field holds 0 until Save or FromXml sets it, and Move sends whatever value it
        ''' holds.
        ''' </summary>
        Private _ShortCutId As Integer
        Private _NodeId As Integer
        Private _NodeType As NodeType
        Private _TableId As TableId
        Private _RecordId As Integer
        ''' <summary>
        ''' The field starts as Unknown, and FromXml leaves it there when the XML element has no
        ''' "type" attribute.
        ''' </summary>
        Private _Type As ShortCutType = ShortCutType.Unknown
#End Region

#Region "Constructor(s)"
        ''' <summary>
        ''' The constructor does not check provider for Nothing. Code outside the assembly must go
        ''' through Create, which does.
        ''' </summary>
        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region "Property(ies)"
        Public Property ShortCutId As Integer
            Get
                Return _ShortCutId
            End Get
            Set(value As Integer)
                _ShortCutId = value
            End Set
        End Property

        Public Property NodeId As Integer
            Get
                Return _NodeId
            End Get
            Set(value As Integer)
                _NodeId = value
            End Set
        End Property

        Public Property NodeType As NodeType
            Get
                Return _NodeType
            End Get
            Set(value As NodeType)
                _NodeType = value
            End Set
        End Property

        Public Property TableId As TableId
            Get
                Return _TableId
            End Get
            Set(value As TableId)
                _TableId = value
            End Set
        End Property

        Public Property RecordId As Integer
            Get
                Return _RecordId
            End Get
            Set(value As Integer)
                _RecordId = value
            End Set
        End Property

        Public Property Type As ShortCutType
            Get
                Return _Type
            End Get
            Set(value As ShortCutType)
                _Type = value
            End Set
        End Property

#End Region

#Region "Public Shared Function(s)"
        ''' <summary>
        ''' The enum values are written as their integer values. FromXml reads these same attribute
        ''' names back, so a name changed here must also be changed there.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim currentElement = MyBase.ToXml(parentElement)
            Me.SetAttribute(currentElement, "shortCutId", Me.ShortCutId)
            Me.SetAttribute(currentElement, "nodeId", Me.NodeId)
            Me.SetAttribute(currentElement, "nodeType", CInt(Me.NodeType))
            Me.SetAttribute(currentElement, "tableId", CInt(Me.TableId))
            Me.SetAttribute(currentElement, "recordId", Me.RecordId)
            Me.SetAttribute(currentElement, "type", CInt(Me.Type))
            Return currentElement
        End Function

        Public Shared Function FromXml(provider As Provider, currentElement As XmlElement) As Shortcut
            ' The element name must equal the class name, "Shortcut". Any other tag is rejected
            ' before an object is built.
            If currentElement.Name <> GetType(Shortcut).Name Then
                Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Shortcut).Name, currentElement.Name))
            End If
            Dim shortcutItem As New Shortcut(provider)
            With shortcutItem
                .ShortCutId = GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "shortCutId")
                .NodeId = GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "nodeId")
                ' CType from Integer to an enum does not check the value, so a number with no
                ' matching member is stored as it is, with no error.
                .NodeType = CType(GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "nodeType"), NodeType)
                .RecordId = GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "recordId")
                .TableId = CType(GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "tableId"), TableId)
                ' The "type" attribute is optional. When it is missing, Type keeps its default of
                ' Unknown instead of failing the read.
                If currentElement.HasAttribute("type") Then .Type = CType(GartaNia.Fundamentals.SerializableObject.GetInteger(currentElement, "type"), ShortCutType)
            End With
            Return shortcutItem
        End Function

        Public Shared Function Create(provider As Provider) As Shortcut
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return New Shortcut(provider)
        End Function

        Public Shared Function LoadById(provider As Provider, shortCutId As Integer) As Shortcut
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' Ids must be positive. A value of 0 or -1 throws here and never reaches the provider.
            If shortCutId <= 0 Then Throw New ArgumentOutOfRangeException("shortCutId", shortCutId, "The parameter has the value of 0 or below")
            Return provider.Shortcut.LoadById(shortCutId)
        End Function

        Public Shared Function LoadAll(provider As Provider) As Model.GartaNiaObjectList(Of Shortcut)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.Shortcut.LoadAll()
        End Function

        ''' <summary>
        ''' Only recordId is range-checked, and tableId is passed through unchecked.
        ''' </summary>
        Public Shared Function LoadByParent(provider As Provider, tableId As Enums.TableId, recordId As Integer) As Model.GartaNiaObjectList(Of Shortcut)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            If recordId <= 0 Then Throw New ArgumentOutOfRangeException("recordId", recordId, "The parameter has the value of 0 or below")
            Return provider.Shortcut.LoadByParent(tableId, recordId)
        End Function

        ''' <summary>
        ''' Both id and parentId must be positive, and nodeType is not checked.
        ''' </summary>
        Public Shared Function LoadByNode(provider As Provider, id As Integer, nodeType As NodeType, parentId As Integer) As Shortcut
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            If id <= 0 Then Throw New ArgumentOutOfRangeException("id", id, "The parameter has the value of 0 or below")
            If parentId <= 0 Then Throw New ArgumentOutOfRangeException("parentId", parentId, "The parameter has the value of 0 or below")
            Return provider.Shortcut.LoadByNode(id, nodeType, parentId)
        End Function


        ''' <summary>
        ''' A null parentNode returns Nothing instead of throwing. A null provider is caught only by
        ''' the overload called at the end.
        ''' </summary>
        Public Shared Function LoadAllByParent(provider As Provider, parentNode As NodeBase) As Model.GartaNiaObjectList(Of Shortcut)
            If parentNode Is Nothing Then
                Return Nothing
            End If
            Dim parentNodeId As Integer = parentNode.Id
            Dim parentNodeType As GartaNia.Fundamentals.Enums.NodeType = parentNode.NodeType
            'shortcut for random document
            If TypeOf parentNode Is Model.Nodes.Document AndAlso DirectCast(parentNode, Model.Nodes.Document).IsShortCut Then
                parentNodeId = DirectCast(parentNode, Model.Nodes.Document).ShortCutId
                parentNodeType = GartaNia.Fundamentals.Enums.NodeType.ShortCut
            End If
            Return LoadAllByParent(provider, parentNodeId, parentNodeType)
        End Function

        Public Shared Function LoadAllByParent(provider As Provider, nodeId As Integer, nodeType As Enums.NodeType) As Model.GartaNiaObjectList(Of Shortcut)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.Shortcut.LoadAllByParent(nodeId, nodeType)
        End Function


        ''' <summary>
        ''' The whole object goes to the provider, which decides which of its fields to compare.
        ''' </summary>
        Public Function Exists() As Boolean
            Return Me.Provider.Shortcut.Exists(Me)
        End Function

        Public Shared Function Exists(provider As Provider, nodeId As Integer, nodeType As Enums.NodeType, recordId As Integer, tableId As Enums.TableId) As Boolean
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.Shortcut.Exists(nodeId, nodeType, recordId, tableId)
        End Function

        ''' <summary>
        ''' Unlike LoadById, this method does not range-check the id.
        ''' </summary>
        Public Shared Sub Delete(provider As Provider, shortCutId As Integer)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.Shortcut.Delete(shortCutId)
        End Sub

        ''' <summary>
        ''' A null provider throws even when the list is empty, because that check comes first. A
        ''' Nothing or empty list then returns without calling the provider.
        ''' </summary>
        Public Shared Sub DeleteByNodeList(provider As Provider, nodeList As GartaNiaObjectList(Of NodeBase))
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            If nodeList Is Nothing OrElse nodeList.Count = 0 Then Return
            provider.Shortcut.DeleteByNodeList(nodeList)
        End Sub

        ''' <summary>
        ''' The returned id is written back into ShortCutId, so the object and the caller hold the
        ''' same value after the call.
        ''' </summary>
        Public Function Save() As Integer
            Me.ShortCutId = Me.Provider.Shortcut.Save(Me)
            Return Me.ShortCutId
        End Function

        Public Shared Function SaveMultiple(provider As Provider, destNodeType As Enums.NodeType, destNodeId As Integer, tableId As Enums.TableId, recordIdList As String, ByRef notCreatedRecordIdList As String) As ResultCretingShortcuts
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            ' A string that is empty or only whitespace also throws ArgumentNullException, not
            ' just Nothing. Ids that could not be created come back through the ByRef
            ' notCreatedRecordIdList, and the enum result sums up the outcome.
            If String.IsNullOrWhiteSpace(recordIdList) Then Throw New ArgumentNullException("recordIdList")
            Return provider.Shortcut.SaveMultiple(destNodeType, destNodeId, tableId, recordIdList, notCreatedRecordIdList)
        End Function

        ''' <summary>
        ''' The move uses the current ShortCutId, so the object must have been saved or loaded first
        ''' for the id to be set.
        ''' </summary>
        Public Sub Move(moveToId As Integer, moveToNodeType As Enums.NodeType)
            Me.Provider.Shortcut.Move(Me.ShortCutId, moveToId, moveToNodeType)
        End Sub

        Public Shared Sub Move(provider As Provider, shortCutId As Integer, moveToId As Integer, moveToNodeType As Enums.NodeType)
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            provider.Shortcut.Move(shortCutId, moveToId, moveToNodeType)
        End Sub

        ''' <summary>
        ''' This returns the id the provider finds for the node and record pair, and passes its
        ''' arguments through without range checks.
        ''' </summary>
        Public Shared Function LoadShortCutId(provider As Provider, nodeId As Integer, nodeType As Enums.NodeType, recordId As Integer, tableId As Enums.TableId) As Integer
            If provider Is Nothing Then Throw New ArgumentNullException("provider")
            Return provider.Shortcut.LoadShortCutId(nodeId, nodeType, recordId, tableId)
        End Function

        Public Overrides Sub Reload()
        End Sub

#End Region

    End Class

End Namespace
