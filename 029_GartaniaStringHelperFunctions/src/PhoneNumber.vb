Imports System.Text.RegularExpressions

Public Class PhoneNumber

    ''' <summary>
    ''' Separator between numbers in the stored list read by IndexingNumbers.
    ''' </summary>
    Public Const LIST_IDS_DELIMITER As String = ";"
    ''' <summary>
    ''' Returns true for a number made of digits, spaces, parentheses and dashes,
    ''' optionally starting with a single "+".
    ''' </summary>
    ''' <param name="number"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsPhoneNumber(ByVal number As String) As Boolean
        If (String.IsNullOrEmpty(number)) Then
            Return False
        End If

        ' An optional leading "+" and then at least one digit, space, parenthesis or dash. A lone
        ' "+" fails.
        Dim regex As Regex = New Regex("^\+?[\d\s()-]+$")
        Return regex.IsMatch(number)
    End Function

    ''' <summary>
    ''' Convert phone to make indexing by word
    ''' </summary>
    ''' <param name="phoneList">phone numbers list saved by format xxx;xxx;xxxx</param>
    ''' <returns>Variations of phone numbers</returns>
    ''' <remarks></remarks>
    Public Shared Function IndexingNumbers(ByVal phoneList As String) As String
        Dim returnValue As String = ""
        ' phoneList must not be Nothing. Empty entries are skipped, and entries that are not phone
        ' numbers are kept unchanged. For example, "+33 (1) 23-45;abc" gives "+3312345 312345
        ' 12345 2345 abc".
        For Each number As String In phoneList.Split(LIST_IDS_DELIMITER.ToCharArray(), StringSplitOptions.RemoveEmptyEntries)
            returnValue += IndexingNumber(number) + " "
        Next
        Return returnValue.Trim()
    End Function

    Private Shared Function IndexingNumber(ByVal phone As String) As String
        If (Not IsPhoneNumber(phone)) Then
            Return phone
        End If

        ' Removes spaces, parentheses and dashes, which leaves only the optional "+" and the
        ' digits.
        phone = Regex.Replace(phone, "[\s()-]", "")

        Dim returnvalue As String = phone + " "
        If phone.StartsWith("+") Then
            ' Ignoring "+", prefix code from 2 to 4 numbers 
            For k As Integer = 2 To 4
                ' Each variant drops the "+" and 1 to 3 leading digits. Numbers too short for a
                ' given cut get fewer variants, so "+12" yields only "+12 2".
                If phone.Length > k Then

                    returnvalue += phone.Substring(k) + " "
                End If
            Next
        End If

        Return returnvalue.Trim()
    End Function

    ''' <summary>
    ''' Remove non alpha-number charecters
    ''' </summary>
    ''' <param name="phone"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SearchingNumber(ByVal phone As String) As String
        If (Not IsPhoneNumber(phone)) Then
            Return phone
        End If
        ' Uses the same normalisation as IndexingNumber, so a searched number matches the first
        ' indexed variant. Input that is not a phone number, including Nothing, is returned
        ' unchanged.
        Return Regex.Replace(phone, "[\s()-]", "")
    End Function

End Class
