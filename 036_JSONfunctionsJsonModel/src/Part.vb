' Flattened, JSON-serializable view of a model part with value equality over its four fields.
' FileChange relies on that equality to compare party lists from before and after a change.
Imports GartaNia.Fundamentals
Imports Newtonsoft.Json
Public Class Part
    Inherits GartaNiaJsonModelObject
    Public Property RecordId As Integer
    Public Property TableId As Integer
    Public Property Name As String
    Public Property PartyType As String
    <JsonIgnore()>
    Public Overrides Property WebHookStarterUserId As Integer
    Public Shared Function CreateJsonModelObject(part As Model.Part.Part) As Part
        Dim m As New Part() With {
            .RecordId = part.PartRecordId,
            .TableId = CInt(part.PartTableId),
            .Name = part.DisplayName,
            .PartyType = part.FieldName
            }
        Return m
    End Function
    Public Overrides Function SerializeToJson() As String
        Return JsonConvert.SerializeObject(Me)
    End Function
    Public Overrides Function Equals(obj As Object) As Boolean
        If Not TypeOf obj Is Part Then Return False
        Dim p As Part = DirectCast(obj, Part)
        ' Name and PartyType use VB string =, so Nothing and an empty string count as equal.
        If (Me.RecordId = p.RecordId AndAlso Me.TableId = p.TableId AndAlso Me.Name = p.Name AndAlso Me.PartyType = p.PartyType) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' The check ignores order: the counts must match, and each party in parties1 needs an equal in
    ''' parties2, found by linear search. Matches are not consumed, so [A, A] and [A, B] compare
    ''' equal. Both lists must be non-null, since Count is read first.
    ''' </summary>
    Public Shared Function AreEqualParties(parties1 As List(Of Part), parties2 As List(Of Part)) As Boolean
        If (parties1.Count <> parties2.Count) Then Return False
        For Each p As Part In parties1
            Dim permisionPart = parties2.FirstOrDefault(Function(p1)
                                                            Return p1.Equals(p)
                                                        End Function)
            If (permisionPart Is Nothing) Then Return False
        Next
        Return True
    End Function

End Class
