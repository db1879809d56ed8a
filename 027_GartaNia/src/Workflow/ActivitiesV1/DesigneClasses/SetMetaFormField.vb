' Stores three combo selections as strings and converts between them and live objects.
' SetValueMemberObject writes an action, a field name and a value into Combo0, Combo1 and Combo2,
' storing ComboItem objects as their XML text and numbers or text as plain text.
' GetValueMemberObject reads Combo2 back as a ComboItem where it parses as one, otherwise as a
' number or string chosen by the field type.
Imports System.Xml.Serialization
Imports System.Runtime.Serialization
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.SharedControls

Namespace Workflow.ActivitiesV1.DesigneClasses
    <Serializable()>
    <XmlRoot("SetMetaFormField")>
    <DataContract(Name:="SetMetaFormField")>
    Public Class SetMetaFormField
#Region "Constructors"
        Public Sub New()
        End Sub
#End Region

#Region "Public properties"
        ''' <summary>
        ''' Without an XmlElement attribute, the XML serializer still writes this as an element
        ''' named Combo0, after the property.
        ''' </summary>
        Private _Combo0 As String
        <DataMember(Name:="Combo0")>
        Public Property Combo0 As String
            Get
                Return _Combo0
            End Get
            Set(value As String)
                _Combo0 = value
            End Set
        End Property

        Private _Combo1 As String
        <XmlElement("Combo1")>
        <DataMember(Name:="Combo1")>
        Public Property Combo1 As String
            Get
                Return _Combo1
            End Get
            Set(value As String)
                _Combo1 = value
            End Set
        End Property

        Private _Combo2 As String
        <DataMember(Name:="Combo2")>
        <XmlElement("Combo2")>
        Public Property Combo2 As String
            Get
                Return _Combo2
            End Get
            Set(value As String)
                _Combo2 = value
            End Set
        End Property
#End Region

#Region "Public methods"
        ''' <summary>
        ''' Returns Nothing when Combo2 is Nothing or empty. When Combo2 parses as ComboItem XML,
        ''' the result is whatever TryFromXMLString put into value; otherwise Numeric gives a
        ''' Double, Integer gives an Integer, and any other type gives the raw text.
        ''' </summary>
        Public Shared Function GetValueMemberObject(setMetaFormField As SetMetaFormField, baseFieldType As BaseFieldType) As Object

            Dim value As Object = Nothing ' value of combo2 Member

            If Not String.IsNullOrEmpty(setMetaFormField.Combo2) AndAlso Not ComboItem.TryFromXMLString(setMetaFormField.Combo2, value) Then
                If setMetaFormField.Combo2 IsNot Nothing Then
                    Select Case baseFieldType
                        Case BaseFieldType.Numeric
                            ' Both dot and comma become the current culture's decimal separator,
                            ' so 3,5 and 3.5 both give 3.5 whichever culture stored or reads the
                            ' text; text with both marks, such as 1,234.5, becomes 1.234.5 under a
                            ' dot culture and CDbl throws.
                            value = CDbl(setMetaFormField.Combo2.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator).Replace(",", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))

                        Case BaseFieldType.Integer
                            value = CInt(setMetaFormField.Combo2)
                        Case Else
                            value = setMetaFormField.Combo2
                    End Select
                End If
            End If

            Return value
        End Function

        ''' <summary>
        ''' Combo0 changes only when an action is given. A Nothing name returns at once and leaves
        ''' Combo1 and Combo2 as they were. Arguments that are not ComboItem make DirectCast throw.
        ''' </summary>
        Public Shared Sub SetValueMemberObject(SetMetaFormField As SetMetaFormField, metaFieldAction As Object, metaFieldName As Object, metaFieldValue As Object, Optional supportEmptyValue As Boolean = False)

            If metaFieldAction IsNot Nothing Then
                SetMetaFormField.Combo0 = DirectCast(metaFieldAction, ComboItem).ToXMLString
            End If

            If metaFieldName IsNot Nothing Then
                SetMetaFormField.Combo1 = DirectCast(metaFieldName, ComboItem).ToXMLString
            Else
                Return
            End If


            If TypeOf metaFieldValue Is ComboItem Then
                SetMetaFormField.Combo2 = DirectCast(metaFieldValue, ComboItem).ToXMLString
            ElseIf TypeOf metaFieldValue Is String Then
                SetMetaFormField.Combo2 = CStr(metaFieldValue)
            ElseIf TypeOf metaFieldValue Is Integer Then
                SetMetaFormField.Combo2 = CStr(metaFieldValue)
            ElseIf TypeOf metaFieldValue Is Double Then
                SetMetaFormField.Combo2 = CStr(metaFieldValue)
            ElseIf Not (metaFieldValue Is Nothing OrElse Convert.IsDBNull(metaFieldValue)) Then
                Throw New NotImplementedException(String.Format("{0} type is not supported as  SetMetaFormField.Combo2 value", metaFieldValue.GetType.FullName))
            Else
                ' Nothing and DBNull clear Combo2 only when the caller allows an empty value;
                ' otherwise they throw.
                If supportEmptyValue Then
                    SetMetaFormField.Combo2 = Nothing
                Else
                    Throw New NotImplementedException("Nothing is not supported as SetMetaFormField.Combo2 value")
                End If
            End If
        End Sub

#End Region
    End Class
End Namespace
