' Mirrors a user Phone as a JSON model with a type id, a number and an optional primary flag,
' serialized through Json.NET with WebHookStarterUserId excluded. Equality over those fields lets
' AreEqualPhones decide whether two phone lists hold the same entries in any order.
Imports GartaNia.Fundamentals.Model.Users
Imports Newtonsoft.Json

Public Class Phone
    Inherits GartaNiaJsonModelObject

    Public Property TypeId As Integer

    Public Property Number As String
    Public Property Primary As Boolean?

    <JsonIgnore()>
    Public Overrides Property WebHookStarterUserId As Integer

    Public Shared Function CreateJsonModelObject(phone As GartaNia.Fundamentals.Model.Users.Phone) As Phone
        Return New Phone With {.TypeId = phone.PhoneTypeId, .Number = phone.PhoneNumber, .Primary = phone.Primary}
    End Function

    Public Overrides Function SerializeToJson() As String
        Return JsonConvert.SerializeObject(Me)
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        ' Nothing and objects of other types fail this check and compare unequal.
        If TypeOf obj IsNot Phone Then
            Return False
        End If

        Dim other As Phone = obj

        ' Primary is Boolean?, so it is compared with Nullable.Equals, which treats two Nothing
        ' values as equal and Nothing against a value as unequal.
        If TypeId = other.TypeId AndAlso Number = other.Number AndAlso Nullable.Equals(Primary, other.Primary) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Equal counts are checked first, then each phone in phones1 is searched for in phones2. An
    ''' entry in phones2 may match several times, so duplicates are not counted.
    ''' </summary>
    Public Shared Function AreEqualPhones(phones1 As List(Of Phone), phones2 As List(Of Phone)) As Boolean
        If phones1.Count <> phones2.Count Then
            Return False
        End If

        For Each phone In phones1
            If phones2.FirstOrDefault(Function(p) p.Equals(phone)) Is Nothing Then
                Return False
            End If
        Next

        Return True
    End Function
End Class
