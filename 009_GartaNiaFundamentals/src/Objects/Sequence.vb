' Holds a numbering sequence's id, name and a boolean flag, and moves them to and from attributes
' of one XML element. Both directions defer to the base class first: FromXml lets ObjectBase read
' its own part before the three attributes are read, and ToXml takes the element returned by
' ObjectBase.ToXml for the parent and adds the attributes to it. SequenceArrayList is the bindable
' list of these objects and can likewise be filled straight from an XML element.
Namespace Objects
''' <summary>
''' A named numbering sequence.
''' </summary>
Public Class Sequence
    Inherits ObjectBase

    Private _SequenceId As Integer
    Private _Name As String
    Private _ContinueLastYearSequence As Boolean

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Chains to the parameterless constructor first, so base setup is done before FromXml
    ''' overwrites the fields from the element.
    ''' </summary>
    Public Sub New(ByVal currentElement As System.Xml.XmlElement)
        Me.New()
        FromXml(currentElement)
    End Sub

    Public Property SequenceId() As Integer
        Get
            Return _SequenceId
        End Get
        Set(ByVal Value As Integer)
            _SequenceId = Value
        End Set
    End Property

    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property

    Public Property ContinueLastYearSequence() As Boolean
        Get
            Return _ContinueLastYearSequence
        End Get
        Set(ByVal Value As Boolean)
            _ContinueLastYearSequence = Value
        End Set
    End Property

    Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
        MyBase.FromXml(currentElement)
        ' The attribute names start lower-case here ("sequenceId"), but upper-case in SequenceYear
        ' and SequenceRelation. XML names are case-sensitive, so they are not interchangeable.
        _SequenceId = GetAttributeValueInteger(currentElement, "sequenceId")
        _Name = GetAttributeValueString(currentElement, "name")
        _ContinueLastYearSequence = GetAttributeValueBoolean(currentElement, "continueLastYearSequence")
    End Sub

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        ' The attribute names written here must match the ones FromXml reads, or a saved sequence
        ' will not load back.
        Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
        SetAttributeValue(currentElement, "sequenceId", _SequenceId)
        SetAttributeValue(currentElement, "name", _Name)
        SetAttributeValue(currentElement, "continueLastYearSequence", _ContinueLastYearSequence)
        Return currentElement
    End Function

End Class

Public Class SequenceArrayList
    Inherits BindingListBase(Of Sequence)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal currentElement As System.Xml.XmlElement)
        Me.New()
        FromXml(currentElement)
    End Sub
End Class
End Namespace
