' Defines the XML-serialisable pieces around a replication profile, plus a binding list of each. A
' relation record and a simple profile view both build on ReplicationProfile, and an hour record
' is tied to a profile id. Each object writes itself as the element produced by its base ToXml
' plus its own attributes. FromXml reads the same attributes back after the base has read its
' part, so ToXml and FromXml must keep matching attribute names. ReplicationHour works its
' attributes by hand rather than through the shared getter and setter helpers.
Namespace Objects
''' <summary>
''' Extends a replication profile with relation and inheritance details. It keeps its own ProfileId
''' field, separate from whatever the base profile stores.
''' </summary>
Public Class ReplicationProfileRelation
    Inherits ReplicationProfile

    Private _isInherited As Boolean
    Private _relationId As Integer
    Private _explicit As Boolean
    Private _inheritedType As Enums.TableId
    Private _inheritedName As String
    Private _allow As Boolean
    Private _profileId As Integer

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal xmlElement As System.Xml.XmlElement)
        Me.New()
        FromXml(xmlElement)
    End Sub

    ''' <summary>
    ''' Writes seven attributes after the base profile's. Allow goes through the property, which
    ''' returns the same field, so the output equals writing _allow directly.
    ''' </summary>
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
        SetAttributeValue(currentElement, "RelationId", _relationId)
        SetAttributeValue(currentElement, "Explicit", _explicit)
        SetAttributeValue(currentElement, "IsInherited", _isInherited)
        SetAttributeValue(currentElement, "InheritedName", _inheritedName)
        SetAttributeValue(currentElement, "InheritedType", _inheritedType)
        SetAttributeValue(currentElement, "Allow", Allow)
        SetAttributeValue(currentElement, "ProfileId", _profileId)
        Return currentElement
    End Function

    Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
        MyBase.FromXml(currentElement)
        _relationId = GetAttributeValueInteger(currentElement, "RelationId")
        _explicit = GetAttributeValueBoolean(currentElement, "Explicit")
        _isInherited = GetAttributeValueBoolean(currentElement, "IsInherited")
        _inheritedName = GetAttributeValue(currentElement, "InheritedName")
        ' The integer attribute is converted to Enums.TableId implicitly, so any integer is
        ' accepted, including values that match no enum member.
        _inheritedType = GetAttributeValueInteger(currentElement, "InheritedType")
        _allow = GetAttributeValueBoolean(currentElement, "Allow")
        _profileId = GetAttributeValueInteger(currentElement, "ProfileId")
    End Sub

    Public Property [IsInherited]() As Boolean
        Get
            Return _isInherited
        End Get
        Set(ByVal value As Boolean)
            _isInherited = value
        End Set
    End Property

    Public Property RelationId() As Integer
        Get
            Return _relationId
        End Get
        Set(ByVal value As Integer)
            _relationId = value
        End Set
    End Property

    Public Property [Explicit]() As Boolean
        Get
            Return _explicit
        End Get
        Set(ByVal value As Boolean)
            _explicit = value
        End Set
    End Property

    Public Property InheritedType() As Enums.TableId
        Get
            Return _inheritedType
        End Get
        Set(ByVal value As Enums.TableId)
            _inheritedType = value
        End Set
    End Property

    Public Property InheritedName() As String
        Get
            Return _inheritedName
        End Get
        Set(ByVal value As String)
            _inheritedName = value
        End Set
    End Property

    Public Property Allow() As Boolean
        Get
            Return _allow
        End Get
        Set(ByVal value As Boolean)
            _allow = value
        End Set
    End Property

    Public Property ProfileId() As Integer
        Get
            Return _profileId
        End Get
        Set(ByVal value As Integer)
            _profileId = value
        End Set
    End Property

End Class


''' <summary>
''' A profile view whose own attributes are only id, Name and Immediate, written on top of the base
''' element.
''' </summary>
Public Class ReplicationProfileSimple
    Inherits ReplicationProfile

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal xmlElement As System.Xml.XmlElement)
        Me.New()
        FromXml(xmlElement)
    End Sub

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
        SetAttributeValue(currentElement, "id", Id)
        SetAttributeValue(currentElement, "Name", Name)
        ' CInt of a VB Boolean True is -1, so Math.Abs writes 1 for True and 0 for False, giving a
        ' 0/1 flag in the XML.
        SetAttributeValue(currentElement, "Immediate", Math.Abs(CInt(Immediate)))
        Return currentElement
    End Function

    Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
        MyBase.FromXml(currentElement)
        Id = GetAttributeValueInteger(currentElement, "id")
        Name = GetAttributeValue(currentElement, "Name")
        Immediate = GetAttributeValueBoolean(currentElement, "Immediate")
    End Sub


End Class

''' <summary>
''' Holds one hour entry for a profile. Both values are plain integers, and nothing here checks the
''' range of Hour.
''' </summary>
Public Class ReplicationHour
    Inherits ObjectBase
    Private _profileId As Integer
    Private _hour As Integer

    Public Property Hour() As Integer
        Get
            Return _hour
        End Get
        Set(ByVal Value As Integer)
            _hour = Value
        End Set
    End Property

    Public Property ProfileId() As Integer
        Get
            Return _profileId
        End Get
        Set(ByVal Value As Integer)
            _profileId = Value
        End Set
    End Property

    ''' <summary>
    ''' Empty, but VB still calls the base parameterless constructor implicitly, as the other
    ''' classes here do explicitly.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal xmlElement As System.Xml.XmlElement)
        Me.New()
        FromXml(xmlElement)
    End Sub

    Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
        MyBase.FromXml(currentElement)
        ' Reads the attributes directly. A missing ProfileId or Hour leaves that property
        ' unchanged, which is 0 on a fresh object.
        Dim xmlAttribute As Xml.XmlAttribute = TryCast(currentElement.Attributes.GetNamedItem("ProfileId"), Xml.XmlAttribute)
        If Not xmlAttribute Is Nothing Then
            ' CType on the attribute text throws InvalidCastException when the text is not
            ' numeric. For example, "7" gives 7.
            ProfileId = CType(xmlAttribute.Value, Integer)
        End If
        xmlAttribute = TryCast(currentElement.Attributes.GetNamedItem("Hour"), Xml.XmlAttribute)
        If Not xmlAttribute Is Nothing Then
            Hour = CType(xmlAttribute.Value, Integer)
        End If
    End Sub

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
        ' Append returns the new attribute, so its Value is set in the same statement, and
        ' ProfileId 3 becomes ProfileId="3". If the element already had an attribute of that name,
        ' Append replaces it.
        currentElement.Attributes.Append(currentElement.OwnerDocument.CreateAttribute("ProfileId")).Value = ProfileId.ToString
        currentElement.Attributes.Append(currentElement.OwnerDocument.CreateAttribute("Hour")).Value = Hour.ToString
        Return currentElement
    End Function

End Class

''' <summary>
''' This list and the two below differ only in item type. Each XML constructor chains to the
''' parameterless one and then loads through the base FromXml.
''' </summary>
Public Class ReplicationHourArrayList
    Inherits BindingListBase(Of ReplicationHour)
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal xmlElement As System.Xml.XmlElement)
        Me.New()
        FromXml(xmlElement)
    End Sub
End Class



Public Class ReplicationProfileSimpleArrayList
    Inherits BindingListBase(Of ReplicationProfileSimple)
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal xmlElement As System.Xml.XmlElement)
        Me.New()
        FromXml(xmlElement)
    End Sub
End Class

Public Class ReplicationProfileRelationArrayList
    Inherits BindingListBase(Of ReplicationProfileRelation)
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal xmlElement As System.Xml.XmlElement)
        Me.New()
        FromXml(xmlElement)
    End Sub
End Class


End Namespace
