''' <summary>
''' Cuts a name down to the part after its last dot. When cutPostfix is set, a name ending in a
''' suffix from PostfixList first loses that suffix plus one more character. An empty name returns
''' an empty string.
''' </summary>
Module ActivitySharedMethods
    Dim PostfixList() As String = New String() {"ExecuteCodeActivity"}

    Public Function GetShortName(name As String, Optional cutPostfix As Boolean = False) As String
        If cutPostfix Then
            For Each item As String In PostfixList
                If name.EndsWith(item) Then
                    name = name.Substring(0, name.Length - item.Length - 1)
                End If
            Next
        End If
        If Not String.IsNullOrEmpty(name) Then
            Dim values() As String = name.Split(New Char() {"."c})
            Return values(values.Length - 1)
        Else
            Return ""
        End If
    End Function

End Module
