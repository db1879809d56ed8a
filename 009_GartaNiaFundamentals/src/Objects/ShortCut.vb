' Describes a shortcut by its own id, the node it sits at and that node's type, and the table and
' record of the object it points to. All of these are stored as integer attributes. ShortCutList
' builds its items itself from an XML element. It chooses a shortcut subtype for each child from
' the child's TableId attribute.
Namespace Objects
Public Class ShortCut
    Inherits ObjectBase

    Private _ShortCutId As Integer
    Private _NodeId As Integer
    Private _NodeType As Enums.NodeType
    Private _TableId As Enums.TableId
    Private _RecordId As Integer

    Public Sub New()
        MyBase.New()
    End Sub

    Public Property ShortCutId() As Integer
        Get
            Return _ShortCutId
        End Get
        Set(ByVal Value As Integer)
            _ShortCutId = Value
        End Set
    End Property
    Public Sub New(ByVal currentElement As System.Xml.XmlElement)
        Me.New()
        FromXml(currentElement)
    End Sub

    Public Property NodeId() As Integer
        Get
            Return _NodeId
        End Get
        Set(ByVal Value As Integer)
            _NodeId = Value
        End Set
    End Property

    Public Property NodeType() As Enums.NodeType
        Get
            Return _NodeType
        End Get
        Set(ByVal Value As Enums.NodeType)
            _NodeType = Value
        End Set
    End Property

    ''' <summary>
    ''' the Id indicating the type of object this shortcut points to. Synonymous with NodeType
    ''' TableId and NodeType should equal but express different things
    ''' </summary>
    Public Property TableId() As Enums.TableId
        Get
            Return _TableId
        End Get
        Set(ByVal Value As Enums.TableId)
            _TableId = Value
        End Set
    End Property

    ''' <summary>
    ''' the Id of the object this shortcut points to. Either a FileId or a DocumentId
    ''' </summary>
    Public Property RecordID() As Integer
        Get
            Return _RecordId
        End Get
        Set(ByVal Value As Integer)
            _RecordId = Value
        End Set
    End Property

    Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
        MyBase.FromXml(currentElement)
        _NodeId = GetAttributeValueInteger(currentElement, "NodeId")
        ' NodeType and TableId arrive as integers and are converted implicitly to their enums, so
        ' undefined numbers pass through unchanged.
        _NodeType = GetAttributeValueInteger(currentElement, "NodeType")
        _TableId = GetAttributeValueInteger(currentElement, "TableId")
        _RecordId = GetAttributeValueInteger(currentElement, "RecordId")
        _ShortCutId = GetAttributeValueInteger(currentElement, "ShortCutId")
    End Sub

    ''' <summary>
    ''' Spelled ToXML, but VB names are case-insensitive, so this still overrides ToXml and is what
    ''' ObjectBase callers reach.
    ''' </summary>
    Public Overrides Function ToXML(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
        SetAttributeValue(currentElement, "ShortCutId", _ShortCutId)
        SetAttributeValue(currentElement, "NodeId", _NodeId)
        SetAttributeValue(currentElement, "NodeType", _NodeType)
        SetAttributeValue(currentElement, "TableId", _TableId)
        SetAttributeValue(currentElement, "RecordId", _RecordId)
        Return currentElement
    End Function

End Class

''' <summary>
''' List of shortcuts. Because Add takes a ShortCut, both subtypes built below are stored as
''' ShortCut.
''' </summary>
Public Class ShortCutList
    Inherits BindingListBase(Of ShortCut)


    Public Sub New()
        MyBase.New()

    End Sub
    ''' <summary>
    ''' Does not call FromXml. Items are created directly from the child elements instead.
    ''' </summary>
    Public Sub New(ByVal xmlElement As System.Xml.XmlElement)
        Me.New()
        If xmlElement.HasChildNodes AndAlso xmlElement.ChildNodes.Count <> 0 Then
            For Each element As System.Xml.XmlElement In xmlElement.ChildNodes
                ' Each child must be an element with a numeric TableId attribute, because both the
                ' cast in For Each and the ItemOf lookup rely on it.
                Select Case CInt(element.Attributes.ItemOf("TableId").Value)


                    ' For example, a TableId equal to Enums.TableId.Document adds a
                    ' DocumentShortCut, while File or Folder add a FileShortCut. Any other table
                    ' id is skipped without error.
                    Case Enums.TableId.Document
                        Add(New DocumentShortCut(element))

                    Case Enums.TableId.File, Enums.TableId.Folder
                        Add(New FileShortCut(element))
                End Select
            Next
        End If
    End Sub
End Class
End Namespace
