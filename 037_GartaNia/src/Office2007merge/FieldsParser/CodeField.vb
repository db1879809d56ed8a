Namespace Office2007merge.FieldsParser

    ''' <summary>
    ''' A complex (code) field in a Word document: its begin, separate and end field chars, the text
    ''' its \b and \f switches put before and after the value, and its case switches (\* Upper,
    ''' \* Lower, \* FirstCap, \* Caps). SeparateField is Nothing when the field has no result part.
    ''' </summary>
    Public Class CodeField

        Public Property BeginField As DocumentFormat.OpenXml.Wordprocessing.FieldChar
        Public Property SeparateField As DocumentFormat.OpenXml.Wordprocessing.FieldChar
        Public Property EndField As DocumentFormat.OpenXml.Wordprocessing.FieldChar
        Public Property TextBefore As String = String.Empty
        Public Property TextAfter As String = String.Empty
        Public Property IsUpper As Boolean
        Public Property IsLower As Boolean
        Public Property IsFirstCapital As Boolean
        Public Property IsCaps As Boolean
        Public Property FieldName As String = String.Empty
        Public Property FieldValue As String = String.Empty

        Public Sub New(beginField As DocumentFormat.OpenXml.Wordprocessing.FieldChar, separateField As DocumentFormat.OpenXml.Wordprocessing.FieldChar, endField As DocumentFormat.OpenXml.Wordprocessing.FieldChar,
                       textBefore As String, textAfter As String,
                       isUpper As Boolean, isLower As Boolean, isFirstCapital As Boolean, isCaps As Boolean)
            Me.BeginField = beginField
            Me.SeparateField = separateField
            Me.EndField = endField
            Me.TextBefore = textBefore
            Me.TextAfter = textAfter
            Me.IsUpper = isUpper
            Me.IsLower = isLower
            Me.IsFirstCapital = isFirstCapital
            Me.IsCaps = isCaps
        End Sub

        ''' <summary>A field built in place of a simple field: no switches, the given name and last value.</summary>
        Public Sub New(beginField As DocumentFormat.OpenXml.Wordprocessing.FieldChar, separateField As DocumentFormat.OpenXml.Wordprocessing.FieldChar, endField As DocumentFormat.OpenXml.Wordprocessing.FieldChar,
                       fieldName As String, fieldValue As String)
            Me.BeginField = beginField
            Me.SeparateField = separateField
            Me.EndField = endField
            Me.FieldName = fieldName
            Me.FieldValue = fieldValue
        End Sub

    End Class

End Namespace
