' Describes one variable that a formula refers to by its name in square brackets. Each variable
' carries a label, a type, a currency code and a numeric value held as text formatted for the
' current culture. ParseExpression builds these from a dictionary of metaform fields by checking
' which bracketed names occur in the expression text. The FieldValue setter turns any input into a
' number in the current culture and falls back to "0". Equals and the = and <> operators compare
' only FieldName, so fields with the same name but different labels or values count as equal.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Designer

Namespace Model.Formula
<DebuggerDisplay("FieldName-{FieldName}; FieldValue-{FieldValue}; FieldCurrencyCode-{FieldCurrencyCode}; FieldType-{FieldType}")>
Public Class FormulaField

#Region "Members"

    Private _FieldName As String
    Private _FieldLabel As String
    ''' <summary>
    ''' Starts at "0", the same value the setter stores for blank or unparsable input, so the value
    ''' is never empty.
    ''' </summary>
    Private _FieldValue As String = "0"
    Private _FieldCurrencyCode As String = String.Empty
    Private _FieldType As BaseFieldType

#End Region

#Region "Properties"

    Public Property FieldName As String
        Get
            Return _FieldName
        End Get
        Set(value As String)
            _FieldName = value
        End Set
    End Property

    Public Property FieldLabel As String
        Get
            Return _FieldLabel
        End Get
        Set(value As String)
            _FieldLabel = value
        End Set
    End Property

    Public Property FieldValue As String
        Get
            Return _FieldValue
        End Get
        Set(value As String)
            ' Nothing, empty or whitespace-only input is stored as "0" without attempting a parse.
            If String.IsNullOrWhiteSpace(value) Then
                _FieldValue = "0"
                Return
            End If

            Dim candidate As String = value.Trim()
            Dim decimalSeparator As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
            ' Both comma and period become the culture's decimal separator, so "1,5" and "1.5"
            ' both mean 1.5 in any culture; as a result, with "." as the separator, "1,234.5"
            ' turns into "1.234.5" and fails to parse, storing "0".
            Dim normalized As String = candidate.Replace(",", decimalSeparator).Replace(".", decimalSeparator)
            Dim parsed As Double
            Dim styles As Globalization.NumberStyles =
                Globalization.NumberStyles.AllowDecimalPoint Or
                Globalization.NumberStyles.AllowExponent Or
                Globalization.NumberStyles.AllowLeadingSign Or
                Globalization.NumberStyles.AllowLeadingWhite Or
                Globalization.NumberStyles.AllowThousands Or
                Globalization.NumberStyles.AllowTrailingWhite

            ' The parsed number is written back in current-culture form, so "2.50" is stored as
            ' "2.5" and "1e3" as "1000".
            If Double.TryParse(normalized, styles, Globalization.CultureInfo.CurrentCulture, parsed) Then
                _FieldValue = parsed.ToString(Globalization.CultureInfo.CurrentCulture)
            Else
                _FieldValue = "0"
            End If
        End Set
    End Property

    Public Property FieldCurrencyCode As String
        Get
            Return _FieldCurrencyCode
        End Get
        Set(value As String)
            _FieldCurrencyCode = value
        End Set
    End Property

    Public Property FieldType As BaseFieldType
        Get
            Return _FieldType
        End Get
        Set(value As BaseFieldType)
            _FieldType = value
        End Set
    End Property

    ''' <summary>
    ''' Name and label joined by a backslash, for example "Price \ Unit price".
    ''' </summary>
    Public ReadOnly Property DisplayName As String
        Get
            Return FieldName & " \ " & FieldLabel
        End Get
    End Property

    Public ReadOnly Property Type As String
        Get
            ' Only integer and decimal fields get a label, looked up by key; every other type
            ' yields an empty string.
            Select Case FieldType
                Case BaseFieldType.IntegerNumber
                    Return GartaNia.Fundamentals.Label.GetLabel("@Designer_Integer")
                Case BaseFieldType.DecimalNumber
                    Return GartaNia.Fundamentals.Label.GetLabel("@Designer_Double")
                Case Else
                    Return String.Empty
            End Select
        End Get
    End Property

    Public ReadOnly Property DecimalSeparator As String
        Get
            Return Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        End Get
    End Property

    ''' <summary>
    ''' The same bracketed form that ParseExpression searches for in an expression.
    ''' </summary>
    Public ReadOnly Property FieldExpression As String
        Get
            Return "[" & FieldName & "]"
        End Get
    End Property

#End Region

#Region "Constructor"

    Public Sub New()

    End Sub

    Public Sub New(fieldName As String, fieldLabel As String, fieldType As BaseFieldType)
        Me.New()

        Me.FieldName = fieldName
        Me.FieldLabel = fieldLabel
        Me.FieldType = fieldType
    End Sub

#End Region

#Region "Methods"

#Region "Equality"

    ''' <summary>
    ''' Determines whether the specified object is equal to the current object.
    ''' </summary>
    ''' <param name="o"></param>
    ''' <returns></returns>
    Public Overrides Function Equals(o As Object) As Boolean
        ' A Nothing argument fails this type test and returns False.
        If Not TypeOf o Is FormulaField Then
            Return False
        End If

        Dim objCriteria As FormulaField = DirectCast(o, FormulaField)

        ' Label, value, type and currency code play no part in the comparison.
        If FieldName = objCriteria.FieldName Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Defines equal operator (==).
    ''' </summary>
    ''' <param name="item1">Criteria 1.</param>
    ''' <param name="item2">Criteria 2.</param>
    ''' <returns>Flag to indicate whether or not the criteria are equal.</returns>
    Public Overloads Shared Operator =(item1 As FormulaField, item2 As FormulaField) As Boolean
        ' With a Nothing left operand the result is True only when the right operand is also
        ' Nothing; otherwise the comparison goes through Equals.
        Return If(item1 Is Nothing, item2 Is Nothing, item1.Equals(item2))
    End Operator

    ''' <summary>
    ''' Defines not equal operator (!=).
    ''' </summary>
    ''' <param name="item1">Criteria 1.</param>
    ''' <param name="item2">Criteria 2.</param>
    ''' <returns>Flag to indicate whether or the criteria are not equal.</returns>
    Public Overloads Shared Operator <>(item1 As FormulaField, item2 As FormulaField) As Boolean
        Return Not If(item1 Is Nothing, item2 Is Nothing, item1.Equals(item2))
    End Operator

#End Region

#Region "Parse"

    ''' <summary>
    ''' Parse formula result.
    ''' </summary>
    ''' <param name="expression">Formula expression</param>
    ''' <param name="customFields">Custom fields (key=metaform id)</param>
    ''' <returns>List of formula fields.</returns>
    Public Shared Function ParseExpression(expression As String, customFields As GartaNiaDictionary(Of Integer, GartaNia.Fundamentals.Model.MetaForms.Field)) As GartaNiaObjectList(Of FormulaField)
        Dim result As New GartaNiaObjectList(Of FormulaField)
        ' A Nothing or empty dictionary returns an empty list without reading the expression.
        If (customFields Is Nothing) OrElse (customFields.Count = 0) Then Return result

        For Each metaFormsField As Fundamentals.Model.MetaForms.Field In customFields.Values
            ' The brackets are part of the search text, so the name "A" matches "[A]" but not
            ' "[AB]"; a plain substring test adds each field at most once, however often it
            ' occurs, in the dictionary's value order.
            Dim tmpSearchExpression As String = "[" & metaFormsField.Name & "]"

            If expression.Contains(tmpSearchExpression) Then
                '
                ' Add formula field
                '
                Dim obj As New FormulaField
                obj.FieldName = metaFormsField.Name
                obj.FieldLabel = metaFormsField.Label
                ' The new field keeps FieldValue "0" and an empty currency code, since only name,
                ' label and type are copied.
                obj.FieldType = metaFormsField.Type

                result.Add(obj)
            End If
        Next

        Return result
    End Function

#End Region

#End Region

End Class
End Namespace
