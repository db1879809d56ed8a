' Holds one designer property attached to a field: its own Id, the FieldId of the field it belongs
' to, a PropertyType and a text Value, all kept in plain read/write properties. FieldProperty
' derives from ObjectBase and overrides its XML read and write hooks, and FieldPropertyList is the
' BindingListBase collection of these items.
Imports System.Xml

Namespace Objects.Designer
Public Class FieldProperty
    Inherits ObjectBase

    Private _Id As Integer
    ''' <summary>
    ''' The number of the field that owns this property; nothing here checks that such a field
    ''' exists.
    ''' </summary>
    Private _FieldId As Integer
    Private _PropertyType As Enums.Designer.PropertyType
    Private _Value As String

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Chains to the parameterless constructor so ObjectBase setup runs before FromXml reads the
    ''' element.
    ''' </summary>
    Public Sub New(ByVal currentElement As System.Xml.XmlElement)
        Me.New()
        FromXml(currentElement)
    End Sub

    Public Overrides Sub FromXml(ByVal currentElement As System.Xml.XmlElement)
        MyBase.FromXml(currentElement)
        Throw New NotImplementedException
    End Sub

    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        MyBase.ToXml(parentElement)
        Throw New NotImplementedException
    End Function

    Public Property Id As Integer
        Get
            Return _Id
        End Get
        Set(ByVal value As Integer)
            _Id = value
        End Set
    End Property

    Public Property FieldId As Integer
        Get
            Return _FieldId
        End Get
        Set(ByVal value As Integer)
            _FieldId = value
        End Set
    End Property

    Public Property PropertyType As Enums.Designer.PropertyType
        Get
            Return _PropertyType
        End Get
        Set(ByVal value As Enums.Designer.PropertyType)
            _PropertyType = value
        End Set
    End Property

    Public Property Value As String
        Get
            Return _Value
        End Get
        Set(ByVal value As String)
            _Value = value
        End Set
    End Property


End Class

Public Class FieldPropertyList
    Inherits BindingListBase(Of FieldProperty)

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Runs the parameterless constructor first so the base list is initialised before the
        ''' inherited FromXml fills it from the element.
        ''' </summary>
        Public Sub New(ByVal currentElement As System.Xml.XmlElement)
            Me.New()
            FromXml(currentElement)
        End Sub
    End Class
End Namespace
