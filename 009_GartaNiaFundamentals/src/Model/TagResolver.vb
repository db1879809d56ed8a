' Replaces each bracketed word tag in a string, such as "[Title]", with a value from a
' FieldExtractor. A name matching a GartaniaBuiltInField member, ignoring case, is resolved by
' GetSystemFieldValue, and any other name by GetCustomFieldValue.
Imports System.Text.RegularExpressions
Imports GartaNia.Fundamentals.Model.MicrosoftOfficeProperty

Namespace Model
Public Class TagResolver
    Private _FieldExtractor As FieldExtractor

    ''' <summary>
    ''' Only word characters may sit between the brackets, so "[Due Date]" with a space stays
    ''' unchanged while "[Due_Date]" is replaced.
    ''' </summary>
    Private Shared TagRegEx As Regex = New Regex("\[(?<Tag>\w+?)\]", RegexOptions.Compiled)

    Public Sub New(provider As GartaNia.Fundamentals.Model.Provider, fieldExtractor As FieldExtractor)
        Me._FieldExtractor = fieldExtractor
        Me._FieldExtractor.Provider = provider
    End Sub

    Public Function Resolve(expression As String) As String
        If (expression Is Nothing) Then
            Return Nothing
        End If

        If (expression = "") Then
            Return expression
        End If

        Return TagRegEx.Replace(expression, New MatchEvaluator(AddressOf EvaluateTagMatch))
    End Function

    Private Function EvaluateTagMatch(match As Match) As String
        Dim tagName = match.Groups("Tag").Value
        Dim systemProperty As GartaniaBuiltInField

        Try
            systemProperty = DirectCast([Enum].Parse(GetType(GartaniaBuiltInField), tagName, True), GartaniaBuiltInField)

        Catch ex As Exception
        End Try

        ' A failed parse leaves the default value 0, so unknown names, and any member whose value
        ' is 0, go to the custom field lookup.
        If systemProperty <> 0 Then
            Return Me._FieldExtractor.GetSystemFieldValue(systemProperty)
        End If

        Return Me._FieldExtractor.GetCustomFieldValue(tagName)
    End Function
End Class
End Namespace
