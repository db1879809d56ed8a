' Describes a file type by id, name, design id and profile id, with a binding list of such types.
' Each value maps to a camel-case XML attribute: id, name, designId and profileId. FromXml lets
' the base class read first, and ToXml adds the attributes to the element the base class returns.
Imports System.Xml
Imports GartaNia.Fundamentals.Interfaces
Imports GartaNia.Fundamentals.Enums

Namespace Objects
<Obsolete("FileType class has been obsolete in scope of 3886 task", False)>
Public Class FileType
    Inherits ObjectBase

#Region "Properties"
    Public Property Id As Integer
    Public Property Name As String
    Public Property DesignId As Integer
    Public Property ProfileId As Integer
#End Region

    <Obsolete("Constructor of this class has been obsolete in scope of 3886 task", False)>
    Public Sub New()
        MyBase.New()
    End Sub
    <Obsolete("Constructor of this class has been obsolete in scope of 3886 task", False)>
    Public Sub New(xmlElement As XmlElement)
        MyClass.New()
        FromXml(xmlElement)
    End Sub

    <Obsolete("FromXml method has been obsolete in scope of 3886 task", False)>
    Public Overrides Sub FromXml(ByVal currentElement As XmlElement)
        MyBase.FromXml(currentElement)

        Id = GetAttributeValueInteger(currentElement, "id")
        Name = GetAttributeValue(currentElement, "name")
        DesignId = GetAttributeValueInteger(currentElement, "designId")
        ProfileId = GetAttributeValueInteger(currentElement, "profileId")
    End Sub

    <Obsolete("ToXml method has been obsolete in scope of 3886 task", False)>
    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
        Dim currentElement As XmlElement
        currentElement = MyBase.ToXml(parentElement)

        SetAttributeValue(currentElement, "id", Id)
        SetAttributeValue(currentElement, "name", Name)
        SetAttributeValue(currentElement, "designId", DesignId)
        SetAttributeValue(currentElement, "profileId", ProfileId)

        Return currentElement
    End Function

End Class
<Obsolete("FileTypeList class has been obsolete in scope of 3886 task", False)>
Public Class FileTypeList
    Inherits BindingListBase(Of FileType)
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Builds the empty list, then loads it from the element through the FromXml inherited from
    ''' BindingListBase.
    ''' </summary>
    Public Sub New(xmlElement As XmlElement)
        MyClass.New()
        FromXml(xmlElement)
    End Sub

End Class
End Namespace
