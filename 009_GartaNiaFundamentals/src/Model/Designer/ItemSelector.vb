' Describes a designer control that lets a user pick items from a field's value list, holding the
' ids of the default picks and two item-count limits. ToXml writes the base control attributes,
' then the default ids joined by a space and the two counts. The shared FromXml checks the tag
' name, builds a new instance and lets BaseFromXml fill the common part, then reads each of its
' own attributes only when it is present, so missing ones keep their field defaults.
' RefreshDefaultValueString turns the stored ids into a display text using the values of the
' attached Field; the DefaultValue setter does not call it, so it must be called again after the
' ids or the Field change.
Imports GartaNia.Fundamentals.Enums.Designer
Imports System.Xml
Imports GartaNia.Fundamentals.Functions.Converter
Namespace Model.Designer
Public Class ItemSelector
    Inherits XamlControl

    Public Const PROPERTYNAME_DEFAULTVALUE As String = "DefaultValue"
    ''' <summary>
    ''' Holds value ids, not texts; an empty list means no default, as DefaultValueNotSet reports.
    ''' </summary>
    Private _DefaultValue As New GartaNiaObjectList(Of Integer) ' list of value ids
    Public Const PROPERTYNAME_DEFAULTVALUESTRING As String = "DefaultValueString"
    ''' <summary>
    ''' Display text built by RefreshDefaultValueString; ToXml does not write it and FromXml does
    ''' not read it.
    ''' </summary>
    Private _DefaultValueString As String = String.Empty
    ''' <summary>
    ''' Passed to both IntegerListToString and StringToIntegerList, so the attribute that is written
    ''' can be split back with the same separator.
    ''' </summary>
    Public Const DEFAULTVALUE_DELIMITER As String = " "

    Public Const PROPERTYNAME_MAXIMUMNUMBEROFITEMS As String = "MaximumNumberOfItems"
    Private _MaximumNumberOfItems As Integer
    Public Const PROPERTYNAME_MANDATORYNUMBEROFITEMS As String = "MandatoryNumberOfItems"
    Private _MandatoryNumberOfItems As Integer


    Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub


    Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
        Dim xElement = MyBase.ToXml(parentElement)
        ' adding the XamlControl-specific attributes
        Me.BaseToXml(xElement)
        SetAttribute(xElement, PROPERTYNAME_DEFAULTVALUE, IntegerListToString(Me.DefaultValue, DEFAULTVALUE_DELIMITER))
        SetAttribute(xElement, PROPERTYNAME_MAXIMUMNUMBEROFITEMS, Me.MaximumNumberOfItems)
        SetAttribute(xElement, PROPERTYNAME_MANDATORYNUMBEROFITEMS, Me.MandatoryNumberOfItems)
        Return xElement
    End Function
    Public Overloads Shared Function FromXml(provider As Provider, currentElement As XmlElement) As ItemSelector

        If currentElement.Name <> GetType(ItemSelector).Name Then
            Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(ItemSelector).Name, currentElement.Name))
        End If

        Dim item As New ItemSelector(provider)
        XamlControl.BaseFromXml(provider, currentElement, item)
        ' Each attribute is optional; an absent one leaves the constructor default, which is an
        ' empty id list and counts of 0.
        If currentElement.HasAttribute(PROPERTYNAME_DEFAULTVALUE) Then
            item.DefaultValue = StringToIntegerList(SerializableObject.GetString(currentElement, PROPERTYNAME_DEFAULTVALUE), DEFAULTVALUE_DELIMITER)
        End If
        If currentElement.HasAttribute(PROPERTYNAME_MAXIMUMNUMBEROFITEMS) Then
            item.MaximumNumberOfItems = SerializableObject.GetInteger(currentElement, PROPERTYNAME_MAXIMUMNUMBEROFITEMS)
        End If
        If currentElement.HasAttribute(PROPERTYNAME_MANDATORYNUMBEROFITEMS) Then
            item.MandatoryNumberOfItems = SerializableObject.GetInteger(currentElement, PROPERTYNAME_MANDATORYNUMBEROFITEMS)
        End If
        Return item
    End Function
    Public Overrides Sub Reload()
    End Sub
    Public Overrides ReadOnly Property FieldType As GartaNia.Fundamentals.Enums.Designer.BaseFieldType
        Get
            Return BaseFieldType.ItemSelector
        End Get
    End Property
    Public Overrides ReadOnly Property FieldTypeLabel As String
        Get
            Return Fundamentals.Label.GetLabel("@ItemSelector_ItemSelector")
        End Get
    End Property
    Public Overrides ReadOnly Property TagName As String
        Get
            Return "ItemSelector"
        End Get
    End Property

    Public Property DefaultValue As GartaNiaObjectList(Of Integer)
        Get
            Return _DefaultValue
        End Get
        Set(value As GartaNiaObjectList(Of Integer))
            _DefaultValue = value
        End Set
    End Property
    Public ReadOnly Property DefaultValueNotSet As Boolean
        Get
            ' True only for an empty list; DefaultValue must not be Nothing here, because Count is
            ' read on it directly.
            Return If(Me.DefaultValue.Count = 0, True, False)
        End Get
    End Property
    Public Property DefaultValueString As String
        Get
            Return _DefaultValueString
        End Get
        Set(value As String)
            _DefaultValueString = value
        End Set
    End Property

    Public Property MaximumNumberOfItems As Integer
        Get
            Return _MaximumNumberOfItems
        End Get
        Set(value As Integer)
            _MaximumNumberOfItems = value
        End Set
    End Property
    Public Property MandatoryNumberOfItems As Integer
        Get
            Return _MandatoryNumberOfItems
        End Get
        Set(value As Integer)
            _MandatoryNumberOfItems = value
        End Set
    End Property

    ''' <summary>
    ''' The text is cleared first, so with no Field it ends up empty rather than keeping an old
    ''' value.
    ''' </summary>
    Public Sub RefreshDefaultValueString()
        Me.DefaultValueString = String.Empty
        If Me.Field Is Nothing Then
            Exit Sub
        End If
        Dim valueIdsArray() As Integer
        ' ReDim to Count - 1 gives an empty array for an empty list, so both loops do nothing and
        ' the text stays empty.
        ReDim valueIdsArray(Me.DefaultValue.Count - 1)
        For i As Integer = 0 To Me.DefaultValue.Count - 1
            valueIdsArray(i) = Me.DefaultValue.Item(i)
        Next
        ' Sorting a copy orders the output by id without reordering DefaultValue itself; for
        ' example, ids 7 and 2 give the text for 2 first, then the text for 7.
        Array.Sort(Of Integer)(valueIdsArray)
        For Each valueId As Integer In valueIdsArray
            ' Finds the Field values whose IDValue matches the id; an id with no match is skipped,
            ' and if several values share an id only the first text is used.
            Dim valueTexts = From MetaFormsValue In Me.Field.Values
                             Where MetaFormsValue.IDValue = valueId
                             Select MetaFormsValue.Text
            If valueTexts.Count > 0 Then
                ' Each found text is localized through the provider and followed by "; ".
                Me.DefaultValueString &= Fundamentals.Label.GetLabel(valueTexts(0), Me.Provider) & "; "
            End If
        Next
        ' Strips the trailing separator, so "Red; Blue; " becomes "Red; Blue"; TrimEnd removes any
        ' run of ';' and ' ' characters at the end, not just one separator.
        Me.DefaultValueString = Me.DefaultValueString.TrimEnd("; ".ToCharArray)
    End Sub

End Class
End Namespace
