' Represents a role with an id, name, description, type and a list of selected functions, and
' stores it in XML. The scalar fields become lower-case attributes on the role element. The
' function list is written as a nested child element and found again by the list's type name.
' RoleArrayList collects roles in a binding list.
Namespace Objects
Public Class Role
    Inherits ObjectBase

    Private _Id As Integer
    Private _Name As String
    Private _Description As String
    Private _RoleType As Enums.RoleType

    Public Property Id() As Integer
        Get
            Return _Id
        End Get
        Set(ByVal Value As Integer)
            _Id = Value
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

    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(ByVal Value As String)
            _Description = Value
        End Set
    End Property

    Public Property RoleType() As Enums.RoleType
        Get
            Return _RoleType
        End Get
        Set(ByVal value As Enums.RoleType)
            _RoleType = value
        End Set
    End Property

    ''' <summary>
    ''' Created on first read of Functions, so FromXml and ToXml can use it without a null check.
    ''' Setting it to Nothing just makes the next read create a fresh empty list.
    ''' </summary>
    Private _Functions As SelectedFunctionList
    Public Property Functions() As SelectedFunctionList
        Get
            If _Functions Is Nothing Then
                _Functions = New SelectedFunctionList()
            End If
            Return _Functions
        End Get
        Set(ByVal value As SelectedFunctionList)
            _Functions = value
        End Set
    End Property
    Public Sub New()

    End Sub

    Public Sub New(ByVal xmlElement As System.Xml.XmlElement)
        FromXml(xmlElement)
    End Sub

    Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
        MyBase.FromXml(currentElement)
        _Id = GetAttributeValueInteger(currentElement, "id")
        _Name = GetAttributeValue(currentElement, "name")
        _Description = GetAttributeValue(currentElement, "description")
        ' roletype arrives as an integer and is converted implicitly to Enums.RoleType, with no
        ' check that it is a defined member.
        _RoleType = GetAttributeValueInteger(currentElement, "roletype")
        ' Looks up the child element named after the list's runtime type, for example
        ' SelectedFunctionList. If no such child exists, Nothing is passed to the list's FromXml.
        Functions.FromXml(CType(currentElement.SelectSingleNode(Functions.GetType.Name), System.Xml.XmlElement))
    End Sub

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
        SetAttributeValue(currentElement, "id", _Id)
        SetAttributeValue(currentElement, "name", _Name)
        SetAttributeValue(currentElement, "description", _Description)
        SetAttributeValue(currentElement, "roletype", _RoleType)
        ' The list is appended under the role element, which is where FromXml searches for it by
        ' type name.
        Functions.ToXml(currentElement)
        Return currentElement
    End Function

End Class

Public Class RoleArrayList
    Inherits BindingListBase(Of Role)


    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal xmlElement As System.Xml.XmlElement)
        FromXml(xmlElement)
    End Sub
End Class
End Namespace
