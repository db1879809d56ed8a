' Describes a combo-box control of the designer model and moves it to and from an XML element.
' ToXml writes the inherited data and then DefaultValue. FromXml checks the tag name, lets
' BaseFromXml fill the inherited parts, and then reads the default from the current or the older
' attribute name. GetRelatedValueIdList parses a field property that links one value id to a list
' of other value ids. The class also reports a single-value binding mode for a super grid cell.
Imports System.Xml
Imports GartaNia.Fundamentals.Interfaces.Designer

Namespace Model.Designer

Public Class ComboBox : Inherits XamlControl : Implements ISuperGridCellBinding

    Public Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    Public Overrides Function ToXml(ByVal parentElement As XmlElement) As XmlElement
        Dim thisElement As XmlElement = MyBase.ToXml(parentElement)
        BaseToXml(thisElement)
        SetAttribute(thisElement, Me.PROPERTYNAME_DEFAULTVALUE, Me.DefaultValue)
        Return thisElement
    End Function

    Public Shared Shadows Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As ComboBox
        ' The element name must equal the class name, "ComboBox". Otherwise an ArgumentException
        ' is thrown before a control is created.
        If Not (currentElement.Name = GetType(ComboBox).Name) Then
            Throw New ArgumentException($"The tag name of the current element in the XML is not correct. Expected: {GetType(ComboBox).Name}. Was {currentElement.Name}.")
        End If

        Dim control As New ComboBox(provider)
        XamlControl.BaseFromXml(provider, currentElement, control)

        ' The current attribute name takes precedence. Older documents that carry only
        ' DefaultComboBoxValue still load, and because ToXml writes only DefaultValue, saving such
        ' a control again stores the value under the new name. With neither attribute the default
        ' is 0.
        If (currentElement.HasAttribute(ComboBox.PROPERTYNAME_DEFAULTVALUE)) Then
            control.DefaultValue = GetInteger(currentElement, ComboBox.PROPERTYNAME_DEFAULTVALUE)
        ElseIf currentElement.HasAttribute(ComboBox.PROPERTYNAME_DEFAULTCOMBOBOXVALUE) Then
            control.DefaultValue = GetInteger(currentElement, ComboBox.PROPERTYNAME_DEFAULTCOMBOBOXVALUE)
        Else
            control.DefaultValue = 0
        End If

        Return control
    End Function

    Public Overrides Sub Reload()
    End Sub

    ''' <summary>
    ''' Reads the property as entries separated by ";", each of the form "id-id,id,...". For
    ''' example, "1-2,3;4-5" with valueId 4 skips the first entry because 1 differs from 4, then
    ''' returns the list {5}. If the property is empty or no entry matches, the result is empty. A
    ''' part that is not a number makes CInt throw.
    ''' </summary>
    Public Function GetRelatedValueIdList(valueId As Integer) As GartaNiaObjectList(Of Integer)
        Dim valueIdList As New GartaNiaObjectList(Of Integer)

        Dim propertyValue As String = Field.GetFieldPropertyValue(Enums.Designer.PropertyType.ComboBoxValueRelatedValueList)
        If String.IsNullOrEmpty(propertyValue) = False Then
            Dim relatedValueList As List(Of String) = propertyValue.Split(";".ToCharArray(), StringSplitOptions.RemoveEmptyEntries).ToList()
            For Each relatedValue In relatedValueList
                Dim relatedValueArray As List(Of String) = relatedValue.Split("-".ToCharArray(), StringSplitOptions.RemoveEmptyEntries).ToList()
                If relatedValueArray.Count >= 1 Then
                    ' The list is replaced for every entry inspected, so the result holds only the
                    ' ids of the matching entry and never ids gathered from earlier entries.
                    valueIdList = New GartaNiaObjectList(Of Integer)

                    ' An entry with nothing after the dash, such as "4-", splits into a single
                    ' part and is skipped here, as is an entry with more than one dash.
                    If relatedValueArray.Count = 2 AndAlso CInt(relatedValueArray(0)) = valueId Then

                        Dim valueIdStringList = relatedValueArray(1).Split(",".ToCharArray(), StringSplitOptions.RemoveEmptyEntries)
                        For Each valueIdString In valueIdStringList
                            valueIdList.Add(CInt(valueIdString))
                        Next

                        ' The first matching entry ends the search, and later entries with the
                        ' same id are ignored.
                        Exit For
                    End If
                End If
            Next
        End If

        Return valueIdList
    End Function

#Region "[IControl Implementation]"

    Public Overrides ReadOnly Property FieldType As Enums.Designer.BaseFieldType
        Get
            Return Enums.Designer.BaseFieldType.ComboBox
        End Get
    End Property

    Public Overrides ReadOnly Property FieldTypeLabel As String
        Get
            Return GartaNia.Fundamentals.Label.GetLabel("@designer_combobox")
        End Get
    End Property

    Public Overrides ReadOnly Property TagName As String
        Get
            Return "ComboBox"
        End Get
    End Property

#End Region

    Public Property DefaultValue() As Integer

    <Obsolete("Only for backward compatibility")>
    Public Const PROPERTYNAME_DEFAULTCOMBOBOXVALUE As String = "DefaultComboBoxValue"
    Public Const PROPERTYNAME_DEFAULTVALUE As String = "DefaultValue"

    Private _DefaultValueString As String = String.Empty
    Public Const PROPERTYNAME_DEFAULTVALUESTRING As String = "DefaultValueString"
    Public Property DefaultValueString() As String
        Set(ByVal value As String)
            Me._DefaultValueString = value
        End Set
        Get
            Return Me._DefaultValueString
        End Get
    End Property

#Region "[Interface Implementation: ISuperGridCellBinding]"

    Public Property SuperGridName As String = "" Implements ISuperGridCellBinding.SuperGridName
    Public ReadOnly Property SuperGridModeSupport As Enums.Designer.SuperGrid.Mode Implements ISuperGridCellBinding.SuperGridModeSupport
        Get
            Return Enums.Designer.SuperGrid.Mode.Binding_SingleValue
        End Get
    End Property
    Public Property ColumnName As String = "" Implements ISuperGridCellBinding.ColumnName
    Public Property RowIndex As Integer Implements Interfaces.Designer.ISuperGridCellBinding.RowIndex

#End Region

End Class

End Namespace
