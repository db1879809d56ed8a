Imports System.Text.RegularExpressions

Public Class SearchFilterTextHelper

    ''' <summary>
    ''' Returns true if the search text represents a Danish CPR-Number
    ''' </summary>
    ''' <param name="searchText">Searchtext</param>
    ''' <returns></returns>
    Public Shared Function SearchTextLooksLikeCpr(searchText As String) As Boolean
        ' The pattern needs exactly 11 characters, so with the length check the unanchored
        ' regex must cover the whole text. The last four may be letters in either case.
        If (Not String.IsNullOrEmpty(searchText) AndAlso searchText.Length = 11) Then
            Dim pattern = "\d{6}[-][a-z0-9]{4}"
            Dim r As New Regex(pattern, RegexOptions.IgnoreCase)
            Return r.IsMatch(searchText)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    '''     Adds the cpr-number without - to the end of the searchstring with " or " as the link word (spaces included)
    ''' </summary>
    ''' <param name="text"></param>
    ''' <returns></returns>
    Public Shared Function GetFilterTextWithPossibleCpr(text As String) As String
        ' For example, "123456-7890" becomes "123456-7890 or 1234567890". Any other text,
        ' including Nothing, is returned unchanged.
        If SearchTextLooksLikeCpr(text) Then
            text &= " or " & text.Replace("-", "")
        End If

        Return text
    End Function

End Class
