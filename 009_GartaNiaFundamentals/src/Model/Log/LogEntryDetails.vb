' Holds one changed field of a log entry (field name, original value, modified value) and parses a
' packed string into a list of these. Records are separated by Chr(1), and the three values inside
' a record are separated by Chr(2).
Namespace Model.Log
Public Class LogEntryDetails
    ''' <summary>
    ''' Fields start as String.Empty, so parts missing from the parsed data read as empty text
    ''' rather than Nothing.
    ''' </summary>
    Private _FieldName As String = String.Empty
    Private _OriginalValue As String = String.Empty
    Private _ModifiedValue As String = String.Empty

    Public Property FieldName() As String
        Get
            Return _FieldName
        End Get
        Set(ByVal Value As String)
            _FieldName = Value
        End Set
    End Property

    Public Property OriginalValue() As String
        Get
            Return _OriginalValue
        End Get
        Set(ByVal Value As String)
            _OriginalValue = Value
        End Set
    End Property

    Public Property ModifiedValue() As String
        Get
            Return _ModifiedValue
        End Get
        Set(ByVal Value As String)
            _ModifiedValue = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing, not an empty list, when data is null or empty.
    ''' </summary>
    Public Shared Function SplitLogEntryData(ByVal data As String) As List(Of LogEntryDetails)
            'only 1 data stricture with 3 fields: Field name, original value, modified value

            If String.IsNullOrEmpty(data) Then Return Nothing
            Dim datas() As String = data.Split(New Char() {Chr(1)})
            If datas Is Nothing OrElse datas.Count = 0 Then Return Nothing
            Dim result As New List(Of LogEntryDetails)
            For Each item As String In datas
                ' Empty records, such as those left by two adjacent Chr(1) separators, are
                ' skipped.
                If Not String.IsNullOrEmpty(item) Then
                    Dim datafields() As String = item.Split(New Char() {Chr(2)})
                    Dim detailItem As New LogEntryDetails
                    ' Fields beyond the third are ignored. For example, "Name" & Chr(2) & "A"
                    ' gives FieldName "Name", OriginalValue "A" and an empty ModifiedValue.
                    If datafields.Length > 0 Then detailItem.FieldName = datafields(0)
                    If datafields.Length > 1 Then detailItem.OriginalValue = datafields(1)
                    If datafields.Length > 2 Then detailItem.ModifiedValue = datafields(2)
                    result.Add(detailItem)
                End If
            Next
            Return result
    End Function
End Class
End Namespace
