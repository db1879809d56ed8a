' Stores one year of a sequence and moves it to and from XML attributes: its own id, the owning
' sequence's SequenceId, the year, a NextSequence counter and an Active flag. FromXml and ToXml
' each call ObjectBase first, then handle the five attributes in the same order and with the same
' upper-case names. The link to Sequence is only the shared integer, and no lookup or check joins
' the two here. SequenceYearList is the bindable list of these records and can be built from an
' XML element.
Namespace Objects
''' <summary>
''' Per-year state of a sequence, tied to it through SequenceId.
''' </summary>
Public Class SequenceYear
    Inherits ObjectBase
    Private _SequenceYearId As Integer
    Private _SequenceId As Integer
    Private _Year As Integer
    Private _NextSequence As Integer
    Private _Active As Boolean

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Runs the default constructor before FromXml, so ObjectBase setup happens before the
    ''' attributes replace the fields.
    ''' </summary>
    Public Sub New(ByVal currentElement As System.Xml.XmlElement)
        Me.New()
        FromXml(currentElement)
    End Sub

    Public Property SequenceYearId() As Integer
        Get
            Return _SequenceYearId
        End Get
        Set(ByVal Value As Integer)
            _SequenceYearId = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds the SequenceId of the owning Sequence. A value with no matching Sequence is accepted
    ''' without complaint.
    ''' </summary>
    Public Property SequenceId() As Integer
        Get
            Return _SequenceId
        End Get
        Set(ByVal Value As Integer)
            _SequenceId = Value
        End Set
    End Property

    Public Property Year() As Integer
        Get
            Return _Year
        End Get
        Set(ByVal Value As Integer)
            _Year = Value
        End Set
    End Property

    Public Property NextSequence() As Integer
        Get
            Return _NextSequence
        End Get
        Set(ByVal Value As Integer)
            _NextSequence = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing here enforces a single Active year per sequence.
    ''' </summary>
    Public Property Active() As Boolean
        Get
            Return _Active
        End Get
        Set(ByVal Value As Boolean)
            _Active = Value
        End Set
    End Property

    ''' <summary>
    ''' Attribute names here start upper-case, which differs from Sequence's "sequenceId" and
    ''' "name".
    ''' </summary>
    Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
        MyBase.FromXml(currentElement)
        _SequenceYearId = GetAttributeValueInteger(currentElement, "SequenceYearId")
        _SequenceId = GetAttributeValueInteger(currentElement, "SequenceId")
        _Year = GetAttributeValueInteger(currentElement, "Year")
        ' NextSequence is read as stored. Nothing here increments it or checks it against Year.
        _NextSequence = GetAttributeValueInteger(currentElement, "NextSequence")
        _Active = GetAttributeValueBoolean(currentElement, "Active")
    End Sub

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        ' Writes the same five names that FromXml reads, so an element produced here can be read
        ' back. Renaming an attribute on only one side would break loading.
        Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
        SetAttributeValue(currentElement, "SequenceYearId", _SequenceYearId)
        SetAttributeValue(currentElement, "SequenceId", _SequenceId)
        SetAttributeValue(currentElement, "Year", _Year)
        SetAttributeValue(currentElement, "NextSequence", _NextSequence)
        SetAttributeValue(currentElement, "Active", _Active)
        Return currentElement
    End Function

End Class

Public Class SequenceYearList
    Inherits BindingListBase(Of SequenceYear)

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Fills the list from the element once base construction is finished, as SequenceArrayList
    ''' does.
    ''' </summary>
    Public Sub New(ByVal currentElement As System.Xml.XmlElement)
        Me.New()
        FromXml(currentElement)
    End Sub

End Class


End Namespace
