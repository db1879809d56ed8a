' Models a link control whose default is a link path paired with a LinkType. Only the path and the
' numeric type are serialized, and FromXml reads each one back when its attribute exists, casting
' the stored integer to the enum. DefaultValueString joins the path and the type name into one
' text for editing, and its setter splits such a text back into the two properties.
Imports System.Xml
Namespace Model.Designer
Public Class Link
    Inherits XamlControl

    Public Const PROPERTYNAME_DEFAULTVALUELINKPATH As String = "DefaultValueLinkPath"
    Private _DefaultValueLinkPath As String = String.Empty
    Public Const PROPERTYNAME_DEFAULTVALUETYPE As String = "DefaultValueType"
    Private _DefaultValueType As Enums.LinkType
    ''' <summary>
    ''' Marker shown in DefaultValueString in place of an empty path, so that the text still splits
    ''' into two parts.
    ''' </summary>
    Private Const EMPTYVALUE As String = "<Empty>"
    Public Const PROPERTYNAME_DEFAULTVALUESTRING As String = "DefaultValueString"
    ''' <summary>
    ''' Kept as a string array because it is passed to the string-separator overload of
    ''' String.Split; the separator is a semicolon followed by three spaces.
    ''' </summary>
    Public Shared ReadOnly DEFAULTVALUE_DELIMITER() As String = {";   "}
    Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub
    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim xElement = MyBase.ToXml(parentElement)
        ' adding the XamlControl-specific attributes
        Me.BaseToXml(xElement)
        SetAttribute(xElement, PROPERTYNAME_DEFAULTVALUELINKPATH, Me.DefaultValueLinkPath)
        ' The enum is stored as its integer value, not as its name.
        SetAttribute(xElement, PROPERTYNAME_DEFAULTVALUETYPE, CInt(Me.DefaultValueType))
        Return xElement
    End Function
    Public Overloads Shared Function FromXml(provider As Provider, currentElement As XmlElement) As Link

        If currentElement.Name <> GetType(Link).Name Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Link).Name, currentElement.Name))
        End If

        Dim item As New Link(provider)
        XamlControl.BaseFromXml(provider, currentElement, item)
        If currentElement.HasAttribute(PROPERTYNAME_DEFAULTVALUELINKPATH) Then
            item.DefaultValueLinkPath = SerializableObject.GetString(currentElement, PROPERTYNAME_DEFAULTVALUELINKPATH)
        End If
        If currentElement.HasAttribute(PROPERTYNAME_DEFAULTVALUETYPE) Then
            ' CType does not check the integer, so an undefined number becomes an undefined
            ' LinkType value.
            item.DefaultValueType = CType(SerializableObject.GetInteger(currentElement, PROPERTYNAME_DEFAULTVALUETYPE), Enums.LinkType)
        End If
        Return item
    End Function
    Public Overrides Sub Reload()
    End Sub
    Public Overrides ReadOnly Property FieldType As Enums.Designer.BaseFieldType
        Get
            Return Enums.Designer.BaseFieldType.Link
        End Get
    End Property
    Public Overrides ReadOnly Property FieldTypeLabel As String
        Get
            Return Fundamentals.Label.GetLabel("@General_Link")
        End Get
    End Property
    Public Overrides ReadOnly Property TagName As String
        Get
            Return "Link"
        End Get
    End Property


    Public Property DefaultValueLinkPath As String
        Get
            Return _DefaultValueLinkPath
        End Get
        Set(value As String)
            _DefaultValueLinkPath = value
        End Set
    End Property

    Public Property DefaultValueType As Enums.LinkType
        Get
            Return _DefaultValueType
        End Get
        Set(value As Enums.LinkType)
            _DefaultValueType = value
        End Set
    End Property

    Public Property DefaultValueString As String
        Get
            ' An empty or Nothing path gives "<Empty>", then the separator, then the type's name.
            If String.IsNullOrEmpty(Me.DefaultValueLinkPath) Then
                Return EMPTYVALUE & DEFAULTVALUE_DELIMITER(0) & Me.DefaultValueType.ToString
            Else
                Return Me.DefaultValueLinkPath & DEFAULTVALUE_DELIMITER(0) & Me.DefaultValueType.ToString
            End If
        End Get
        Set(value As String)
            ' StringSplitOptions.None keeps empty parts; text without the separator, or with it
            ' more than once, does not give exactly two parts and leaves both properties
            ' unchanged.
            Dim splitValue As String() = value.Split(DEFAULTVALUE_DELIMITER, StringSplitOptions.None)
            If splitValue.Count = 2 Then
                If splitValue(0) = EMPTYVALUE Then
                    Me.DefaultValueLinkPath = String.Empty
                Else
                    Me.DefaultValueLinkPath = splitValue(0)
                End If
                ' Enum.Parse accepts the name the getter writes (and also a numeric string) and
                ' throws for an unknown name.
                Me.DefaultValueType = CType(CInt([Enum].Parse(GetType(Enums.LinkType), splitValue(1))), Enums.LinkType)
            End If
        End Set
    End Property

End Class
End Namespace
