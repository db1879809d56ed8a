' Turns text such as "12,3;15,4" into ZipListItem objects: ParseList splits on semicolons, passes
' each piece to Parse and keeps only the pieces Parse accepts, so empty or malformed segments drop
' out silently.
Imports GartaNia.Fundamentals.Enums

Namespace Model.GeneralZIP
Public Class ZipListItem
    Public Id As Integer
    Public NodeType As NodeType

    Public Sub New(ByVal id As Integer, ByVal nodeType As NodeType)
        Me.Id = id
        Me.NodeType = nodeType
    End Sub

    ''' <summary>
    ''' Reads the first two comma fields as Id and NodeType and ignores any further fields. Fewer
    ''' fields or a failed conversion, e.g. "7" or "x,3", yields Nothing. A Nothing nodeString still
    ''' throws, since Split sits outside the Try.
    ''' </summary>
    Public Shared Function Parse(ByVal nodeString As String) As ZipListItem
        Dim parts As String() = nodeString.Split(","c)
        If parts.Length < 2 Then Return Nothing

        Try
            Return New ZipListItem(CType(parts(0), Integer), CType(parts(1), NodeType))
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    Public Shared Function ParseList(ByVal nodesString As String) As List(Of ZipListItem)
        Dim Result As New List(Of ZipListItem)
        Dim parts As String() = nodesString.Split(";"c)
        For Each part As String In parts
            Dim newNode As ZipListItem = ZipListItem.Parse(part)
            If newNode IsNot Nothing Then Result.Add(newNode)
        Next

        Return Result
    End Function

End Class
End Namespace
