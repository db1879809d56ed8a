Namespace Functions
Public Class Converter
    ''' <summary>
    ''' Every item, the last one included, is followed by the delimiter, so {3,5} with "|" gives
    ''' "3|5|". An empty list gives an empty string.
    ''' </summary>
    Public Shared Function IntegerListToString(value As Model.GartaNiaObjectList(Of Integer), valueDelimiter As String) As String

        Dim integerListString As String = String.Empty
        For Each integerItem As Integer In value
            integerListString += integerItem.ToString() + valueDelimiter
        Next

        Return integerListString
    End Function

    Public Shared Function StringToIntegerList(value As String, valueDelimiter As String) As Model.GartaNiaObjectList(Of Integer)

        Dim gartaNiaObjectList As New Model.GartaNiaObjectList(Of Integer)
        With gartaNiaObjectList
            ' Each character of valueDelimiter is a separator on its own. Empty entries are
            ' dropped, so a trailing delimiter adds nothing. A non-numeric item makes
            ' System.Convert.ToInt32 throw.
            .AddRange((From item In value.Split(valueDelimiter.ToCharArray(), StringSplitOptions.RemoveEmptyEntries) Select System.Convert.ToInt32(item)))
        End With

        Return gartaNiaObjectList
    End Function

    ''' <summary>
    ''' Sorts a valueDelimiter-joined IDs string (e.g. "18|5|3|7|" becomes "3|5|7|18|").
    ''' Short-circuits: returns the original string unchanged when the input is null/empty
    ''' or when splitting yields less than 2 items.
    ''' </summary>
    Public Shared Function SortJoinedIDsString(sourceIdsString As String, valueDelimiter As String) As String
        If String.IsNullOrEmpty(sourceIdsString) Then Return sourceIdsString
        Dim parts = sourceIdsString.Split(valueDelimiter.ToCharArray(), StringSplitOptions.RemoveEmptyEntries)
        If (parts.Length <= 1) Then Return sourceIdsString

        Dim intList As New List(Of Integer)
        For Each part In parts
            Dim parsed As Integer
            ' Non-integer parts are skipped without notice, so the result can hold fewer IDs than
            ' the input.
            If Integer.TryParse(part, parsed) Then
                intList.Add(parsed)
            End If
        Next

        If intList.Count > 0 Then
            intList.Sort()
        End If

        ' The result always ends with the delimiter, even when the input did not.
        Dim sortedIdsString As String = String.Empty
        For Each item In intList
            sortedIdsString += item.ToString() + valueDelimiter
        Next
        Return sortedIdsString
    End Function
End Class
End Namespace
