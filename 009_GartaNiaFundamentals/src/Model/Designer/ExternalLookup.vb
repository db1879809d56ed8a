' Models a designer lookup field linked to another kind of record, and how it is saved to and
' loaded from XML. The relation kind and the add-rows flag are held as localized label text, which
' string-bound editors use, while RelationType and AllowAddRows convert that text to and from an
' Integer and a Boolean. ToXml writes the typed forms and FromXml reads them back through the
' typed setters, so the XML holds numbers and booleans rather than label text.
Namespace Model.Designer
Public Class ExternalLookup
    Inherits XamlControl

    Public Const EXTERNALLOOKUP_RELATEDTO_PROPERTYNAME As String = "ExternalLookupRelatedTo"
    Private _ExternalLookupRelatedTo As String

    Public Const EXTERNALLOOKUP_RELATIONTYPE_PROPERTYNAME As String = "RelationTypeString"
    ''' <summary>
    ''' Starts as the "none" label, which converts back to RelationType 0; this label, like the
    ''' add-rows text below, is looked up once per instance when it is created.
    ''' </summary>
    Private _RelationTypeString As String = GartaNia.Fundamentals.Label.GetLabel("@custom_none")

    Public Const EXTERNALLOOKUP_ALLOWADDROWS_PROPERTYNAME As String = "AllowAddRowsString"
    Private _AllowAddRowsString As String = ConvertBooleanToString(False)

    Public Sub New(provider As Provider)
        MyBase.New(provider)
    End Sub

    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim element = MyBase.ToXml(parentElement)
        BaseToXml(element)
        ' The relation is written as the number that ConvertStringToRelatedToType derives from the
        ' stored label text.
        SetAttribute(element, "relationType", RelationType)
        SetAttribute(element, "relatedTo", ExternalLookupRelatedTo)
        SetAttribute(element, "allowAddRows", AllowAddRows)
        Return element
    End Function
    Public Shared Shadows Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As ExternalLookup
        If (currentElement.Name <> GetType(ExternalLookup).Name) Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(ExternalLookup).Name, currentElement.Name))
        End If

        Dim contact As New ExternalLookup(provider)
        BaseFromXml(provider, currentElement, contact)
        ' Each attribute is optional; when one is absent the field keeps its initial label text,
        ' so RelationType stays 0 and AllowAddRows stays False.
        If (currentElement.HasAttribute("relationType")) Then contact.RelationType = GetInteger(currentElement, "relationType")
        If (currentElement.HasAttribute("relatedTo")) Then contact.ExternalLookupRelatedTo = GetString(currentElement, "relatedTo")
        If (currentElement.HasAttribute("allowAddRows")) Then contact.AllowAddRows = GetBoolean(currentElement, "allowAddRows")
        Return contact
    End Function
    Public Overrides Sub Reload()
        'NOP
    End Sub

    Public Overrides ReadOnly Property FieldType As Enums.Designer.BaseFieldType
        Get
            Return Enums.Designer.BaseFieldType.ExternalLookup
        End Get
    End Property
    Public Overrides ReadOnly Property FieldTypeLabel As String
        Get
            Return GartaNia.Fundamentals.Label.GetLabel("@General_ExternalLookup")
        End Get
    End Property
    Public Overrides ReadOnly Property TagName As String
        Get
            Return GetType(ExternalLookup).Name
        End Get
    End Property

    ''' <summary>
    ''' The value round-trips through label text: setting 2 stores the persons label, and reading
    ''' compares that label with the labels again, so 2 comes back only while GetLabel returns the
    ''' same text for those keys.
    ''' </summary>
    Public Property RelationType As Integer
        Get
            Return ConvertStringToRelatedToType(RelationTypeString)
        End Get
        Set(value As Integer)
            RelationTypeString = ConvertRelatedToTypeToString(value)
        End Set
    End Property

    Public Property ExternalLookupRelatedTo As String
        Get
            Return _ExternalLookupRelatedTo
        End Get

        Set(value As String)
            _ExternalLookupRelatedTo = value
        End Set
    End Property

    Public Property RelationTypeString As String
        Get
            Return _RelationTypeString
        End Get
        Set(value As String)
            _RelationTypeString = value
        End Set
    End Property

    Public Property AllowAddRowsString As String
        Get
            Return _AllowAddRowsString
        End Get

        Set(value As String)
            _AllowAddRowsString = value
        End Set
    End Property
    Public Property AllowAddRows As Boolean
        Get
            Return ConvertStringToBoolean(AllowAddRowsString)
        End Get

        Set(value As Boolean)
            AllowAddRowsString = ConvertBooleanToString(value)
        End Set
    End Property

    ''' <summary>
    ''' Codes 1 to 3 map to the companies, persons and users labels, and 0 maps to none. Any other
    ''' number also maps to none and therefore reads back as 0.
    ''' </summary>
    Public Function ConvertRelatedToTypeToString(ByVal value As Integer) As String
        Select Case value
            Case 0
                Return GartaNia.Fundamentals.Label.GetLabel("@custom_none")
            Case 1
                Return GartaNia.Fundamentals.Label.GetLabel("@General_Companies")
            Case 2
                Return GartaNia.Fundamentals.Label.GetLabel("@AddressBook_Persons")
            Case 3
                Return GartaNia.Fundamentals.Label.GetLabel("@License_Users")
            Case Else
                Return GartaNia.Fundamentals.Label.GetLabel("@custom_none")
        End Select
    End Function

    Public Function ConvertStringToRelatedToType(ByVal value As String) As Integer
        ' The text is compared with each label in turn. Text that matches none of them reaches End
        ' Function without a Return, so the Integer default 0 is returned, the same as none.
        Select Case value
            Case GartaNia.Fundamentals.Label.GetLabel("@General_Companies")
                Return 1
            Case GartaNia.Fundamentals.Label.GetLabel("@AddressBook_Persons")
                Return 2
            Case GartaNia.Fundamentals.Label.GetLabel("@License_Users")
                Return 3
            Case GartaNia.Fundamentals.Label.GetLabel("@custom_none")
                Return 0
        End Select
    End Function

    Public Shared Function ConvertBooleanToString(ByVal value As Boolean) As String
        If value Then
            Return GartaNia.Fundamentals.Label.GetLabel("@General_Yes")
        Else
            Return GartaNia.Fundamentals.Label.GetLabel("@General_No")
        End If
    End Function
    Public Shared Function ConvertStringToBoolean(ByVal value As String) As Boolean
        ' Only text equal to the Yes label gives True; the No label, empty text or any other
        ' string gives False.
        If value = GartaNia.Fundamentals.Label.GetLabel("@General_Yes") Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
End Namespace
