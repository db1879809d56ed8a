' Generic join and split between a delimiter-terminated string and a list of T. Join appends the
' delimiter after every item, so the result ends with a trailing delimiter, and Split drops empty
' pieces so that trailing delimiter round-trips. Enum values, including LogEntry.ActionType, are
' written as their integer numbers, and Split rebuilds ActionType from that number.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Log

Namespace Functions
Public Class [String](Of T)
    ''' <summary>
    ''' Strings are appended as they are, Integer and enum values as their number, other values
    ''' through ToString; e.g. {1, 2} with "|" gives "1|2|".
    ''' </summary>
    Public Shared Function Join(genericArray As Model.GartaNiaObjectList(Of T), delimiter As String) As String
        Dim result As String = String.Empty

        For Each item As Object In genericArray
            If GetType(T).Equals(GetType(String)) Then
                Dim stringItem As String = TryCast(item, String)
                result += stringItem + delimiter
            ElseIf GetType(T).IsValueType Then
                Dim integerItem As String = ""
                If TypeOf item Is Integer OrElse TypeOf item Is System.Enum Then
                    ' CInt yields the enum's underlying number, and assigning it to a String turns
                    ' it back into digits.
                    integerItem = CInt(item)
                Else
                    integerItem = item.ToString()
                End If
                result += integerItem + delimiter
            Else
                result += item.ToString() + delimiter
            End If

        Next

        Return result

    End Function

    ''' <summary>
    ''' Only ActionType is turned into its number here; other enum types go through ToString and are
    ''' written by name.
    ''' </summary>
    Public Shared Function Join(genericArray As List(Of T), delimiter As String) As String
        Dim result As String = String.Empty

        For Each item As Object In genericArray
            If TypeOf item Is GartaNia.Fundamentals.Model.Log.LogEntry.ActionType Then
                result += CInt(item).ToString() + delimiter
            Else
                result += item.ToString() + delimiter
            End If

        Next

        Return result

    End Function

    ''' <summary>
    ''' Splits on the whole delimiter string, not its separate characters, and skips empty pieces;
    ''' e.g. "3|5|" gives {3, 5}. Text Convert.ChangeType cannot parse throws.
    ''' </summary>
    Public Shared Function Split(expression As String, delimiter As String) As List(Of T)
        Dim result As New List(Of T)

        Dim stringList As String() = expression.Split(New String() {delimiter}, StringSplitOptions.None)

        For index As Integer = 0 To stringList.Length - 1
            If Not String.IsNullOrEmpty(stringList(index)) Then
                Dim enumValue As T
                If Not GetType(T).Equals(GetType(GartaNia.Fundamentals.Model.Log.LogEntry.ActionType)) Then
                    enumValue = DirectCast(System.Convert.ChangeType(stringList(index), GetType(T)), T)
                Else
                    ' ActionType is rebuilt from its number because System.Convert.ChangeType cannot turn
                    ' a string into an enum. Non-numeric text makes CInt throw.
                    enumValue = DirectCast(System.Convert.ChangeType(CType(CInt(stringList(index)), GartaNia.Fundamentals.Model.Log.LogEntry.ActionType), GetType(T)), T)
                End If
                result.Add(enumValue)
            End If

        Next

        Return result

    End Function
End Class

End Namespace
