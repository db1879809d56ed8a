' Stores a relation kind and a sequence id as an XML-serialisable object, and SequenceRelationList
' collects them. Both values are attributes named like their properties, read and written after
' the base class part.
Imports GartaNia.Fundamentals.Enums
Namespace Objects
Public Class SequenceRelation
    Inherits ObjectBase
    ''' <summary>
    ''' The enum is qualified as Enums.SequenceRelation because the bare name resolves to this class
    ''' inside its own body.
    ''' </summary>
    Private _RelationId As Enums.SequenceRelation
    Private _SequenceId As Integer

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal currentElement As System.Xml.XmlElement)
        Me.New()
        FromXml(currentElement)
    End Sub

    Public Property RelationId() As Enums.SequenceRelation
        Get
            Return _RelationId
        End Get
        Set(ByVal Value As Enums.SequenceRelation)
            _RelationId = Value
        End Set
    End Property

    Public Property SequenceId() As Integer
        Get
            Return _SequenceId
        End Get
        Set(ByVal Value As Integer)
            _SequenceId = Value
        End Set
    End Property

    Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
        MyBase.FromXml(currentElement)
        ' The integer attribute is converted implicitly to the enum, so numbers with no matching
        ' member are kept as they are.
        _RelationId = GetAttributeValueInteger(currentElement, "RelationId")
        _SequenceId = GetAttributeValueInteger(currentElement, "SequenceId")
    End Sub

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
        SetAttributeValue(currentElement, "RelationId", _RelationId)
        SetAttributeValue(currentElement, "SequenceId", _SequenceId)
        Return currentElement
    End Function

End Class
''' <summary>
''' The XML constructor chains to the parameterless one before loading items through the base
''' FromXml.
''' </summary>
Public Class SequenceRelationList
    Inherits BindingListBase(Of SequenceRelation)
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal currentElement As System.Xml.XmlElement)
        Me.New()
        FromXml(currentElement)
    End Sub
End Class
End Namespace
