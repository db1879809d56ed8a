' Describes one designer field: an id, a base type, a name, a label, a tooltip, and three child
' lists that are created on first access. ToXml and FromXml handle the scalar values as attributes
' after ObjectBase has run. They also carry the Values list as a child element named after its
' type. On reading, the Values list is replaced only when that child element is present.
Option Strict On
Option Explicit On
Option Infer Off

Namespace Objects.Designer
Public Class Field
    Inherits ObjectBase

    Private _Id As Integer
    Private _BaseType As Enums.Designer.BaseFieldType
    Private _Name As String
    Private _Label As String
    Private _ToolTip As String
    ''' <summary>
    ''' Starts as Nothing. The Values getter creates the list when it is first read.
    ''' </summary>
    Private _Values As ValueList
    Private _Properties As PropertySelectionList
    Private _Validators As ValidatorSelectionList

    Public Sub New()
        MyBase.New()

    End Sub

    ''' <summary>
    ''' Chains to the default constructor and then reads the whole field from xml through FromXml.
    ''' </summary>
    Public Sub New(ByVal xml As System.Xml.XmlElement)
        Me.New()

        FromXml(xml)

    End Sub

    ''' <summary>
    ''' Of the three lists, only Values is written here, so Properties and Validators do not appear
    ''' in the output.
    ''' </summary>
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

        SetAttributeValue(currentElement, "id", _Id)
        ' The enum is written as its integer value. FromXml casts it back with CType and does no
        ' range check.
        SetAttributeValue(currentElement, "basetype", CInt(_BaseType))
        SetAttributeValue(currentElement, "name", _Name)
        SetAttributeValue(currentElement, "label", _Label)
        SetAttributeValue(currentElement, "tooltip", _ToolTip)

        ' Goes through the Values property rather than _Values, so the list exists even if it was
        ' never touched. An empty list is still written.
        Values.ToXml(currentElement)
        Return currentElement

    End Function

    Public Overrides Sub FromXml(currentElement As System.Xml.XmlElement)
        MyBase.FromXml(currentElement)

        _Id = GetAttributeValueInteger(currentElement, "id")
        _BaseType = CType(GetAttributeValueInteger(currentElement, "basetype"), Enums.Designer.BaseFieldType)
        ' The strings are read with GetAttributeValue, while the integers use
        ' GetAttributeValueInteger.
        _Name = GetAttributeValue(currentElement, "name")
        _Label = GetAttributeValue(currentElement, "label")
        _ToolTip = GetAttributeValue(currentElement, "tooltip")

        ' The XPath is the bare type name, for example "ValueList", so it finds the first direct
        ' child with that name. TryCast gives Nothing when there is no such child.
        Dim valuesNode As System.Xml.XmlElement = TryCast(currentElement.SelectSingleNode(Values.GetType().Name), System.Xml.XmlElement)

        ' When no such child exists, Values keeps its current contents.
        If Not valuesNode Is Nothing Then
            ' Values is emptied first, so earlier items are not kept alongside those read from
            ' valuesNode.
            Values.Clear()
            Values.FromXml(valuesNode)
        End If

    End Sub

    Public Property Id As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property

    Public Property BaseType As Enums.Designer.BaseFieldType
        Get
            Return _BaseType
        End Get
        Set(ByVal value As Enums.Designer.BaseFieldType)
            _BaseType = value
        End Set
    End Property

    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Public Property Label As String
        Get
            Return _Label
        End Get
        Set(ByVal value As String)
            _Label = value
        End Set
    End Property

    Public Property ToolTip As String
        Get
            Return _ToolTip
        End Get
        Set(ByVal value As String)
            _ToolTip = value
        End Set
    End Property

    ''' <summary>
    ''' The getter never returns Nothing. The setter is Friend, so only code in the same assembly
    ''' can replace the list. If it assigns Nothing, the next read creates a new empty list.
    ''' </summary>
    Public Property Values As ValueList
        Get
            If (_Values Is Nothing) Then
                _Values = New ValueList()
            End If
            Return _Values
        End Get
        Friend Set(ByVal value As ValueList)
            _Values = value
        End Set
    End Property

    Public Property Properties As PropertySelectionList
        Get
            If (_Properties Is Nothing) Then
                _Properties = New PropertySelectionList()
            End If
            Return _Properties
        End Get
        Friend Set(ByVal value As PropertySelectionList)
            _Properties = value
        End Set
    End Property

    Public Property Validators As ValidatorSelectionList
        Get
            If (_Validators Is Nothing) Then
                _Validators = New ValidatorSelectionList()
            End If
            Return _Validators
        End Get
        Friend Set(ByVal value As ValidatorSelectionList)
            _Validators = value
        End Set
    End Property

End Class
End Namespace
