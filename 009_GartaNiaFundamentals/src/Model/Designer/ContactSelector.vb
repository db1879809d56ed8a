' Describes a contact-list selector control of the designer model and moves it to and from an XML
' element. ToXml writes the inherited data and then both integer settings. The shared FromXml
' checks that the tag is "ContactSelector", lets BaseFromXml fill the inherited parts, and reads
' each setting only when its attribute is present.
Imports System.Xml
Imports GartaNia.Fundamentals.Interfaces.Designer

Namespace Model.Designer

Public Class ContactSelector : Inherits XamlControl

    ''' <summary>
    ''' Starts at 1, and keeps that value when the XML has no MaxNumberOfSelection attribute.
    ''' </summary>
    Public Property MaxNumberOfSelection As Integer = 1
    Public Const PROPERTYNAME_MAXNUMBEROFSELECTION As String = "MaxNumberOfSelection"

    ''' <summary>
    ''' Starts at 0, and likewise keeps that value when its attribute is missing.
    ''' </summary>
    Public Property RelatedCompanyPickerId As Integer
    Public Const PROPERTYNAME_RELATEDCOMPANYPICKERID As String = "RelatedCompanyPickerId"

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
        Dim thisElement As XmlElement = MyBase.ToXml(parentElement)
        BaseToXml(thisElement)
        ' Both settings are always written, even at their defaults, so a saved element carries
        ' them explicitly.
        SetAttribute(thisElement, Me.PROPERTYNAME_MAXNUMBEROFSELECTION, Me.MaxNumberOfSelection)
        SetAttribute(thisElement, Me.PROPERTYNAME_RELATEDCOMPANYPICKERID, Me.RelatedCompanyPickerId)
        Return thisElement
    End Function

    Public Shared Shadows Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As ContactSelector
        ' A wrong tag name throws an ArgumentException before any control is created.
        If Not (currentElement.Name = GetType(ContactSelector).Name) Then
            Throw New ArgumentException($"The tag name of the current element in the XML is not correct. Expected: {GetType(ContactSelector).Name}. Was {currentElement.Name}.")
        End If

        Dim control As New ContactSelector(provider)
        XamlControl.BaseFromXml(provider, currentElement, control)

        ' Absent attributes are not an error; the property initializers above supply the values
        ' instead.
        If (currentElement.HasAttribute(PROPERTYNAME_MAXNUMBEROFSELECTION)) Then
            control.MaxNumberOfSelection = GetInteger(currentElement, PROPERTYNAME_MAXNUMBEROFSELECTION)
        End If

        If (currentElement.HasAttribute(PROPERTYNAME_RELATEDCOMPANYPICKERID)) Then
            control.RelatedCompanyPickerId = GetInteger(currentElement, PROPERTYNAME_RELATEDCOMPANYPICKERID)
        End If

        Return control
    End Function

    Public Overrides Sub Reload()
    End Sub

#Region "[IControl Implementation]"

    Public Overrides ReadOnly Property FieldType As Enums.Designer.BaseFieldType
        Get
            Return Enums.Designer.BaseFieldType.ContactList
        End Get
    End Property

    Public Overrides ReadOnly Property FieldTypeLabel As String
        Get
            Return GartaNia.Fundamentals.Label.GetLabel("@ContactList_ContactList")
        End Get
    End Property

    Public Overrides ReadOnly Property TagName As String
        Get
            Return "ContactSelector"
        End Get
    End Property

#End Region

End Class

End Namespace
