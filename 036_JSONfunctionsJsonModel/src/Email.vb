' Represents an e-mail address for JSON with a type id, the address in bh and an optional primary
' flag. It is filled from a user EmailAddress and serialized through Json.NET without
' WebHookStarterUserId. Equals compares those three values, and AreEqualEmails uses it to test two
' lists regardless of order.
Imports GartaNia.Fundamentals.Model.Users
Imports Newtonsoft.Json
Public Class Email
    Inherits GartaNiaJsonModelObject

    Public Property TypeId As Integer

    Public Property bh As String
    Public Property Primary As Boolean?

    <JsonIgnore()>
    Public Overrides Property WebHookStarterUserId As Integer

    Public Shared Function CreateJsonModelObject(email As GartaNia.Fundamentals.Model.Users.EmailAddress) As Email
        Return New Email With {.TypeId = email.EmailAddressTypeId, .bh = email.Address, .Primary = email.Primary}
    End Function

    Public Overrides Function SerializeToJson() As String
        Return JsonConvert.SerializeObject(Me)
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        If TypeOf obj IsNot Email Then
            Return False
        End If

        ' In the comparison below, the VB string = operator treats Nothing and an empty string as
        ' equal, so a missing address matches an empty one.
        Dim other As Email = obj

        ' Primary is Boolean?, so it is compared with Nullable.Equals, which treats two
        ' Nothing values as equal and Nothing against a value as unequal.
        If TypeId = other.TypeId AndAlso bh = other.bh AndAlso System.Nullable.Equals(Primary, other.Primary) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' After the counts match, every entry of emails1 needs some equal entry in emails2. Matches
    ''' are not used up, so [A, A] and [A, B] count as equal.
    ''' </summary>
    Public Shared Function AreEqualEmails(emails1 As List(Of Email), emails2 As List(Of Email)) As Boolean
        If emails1.Count <> emails2.Count Then
            Return False
        End If

        For Each email In emails1
            If emails2.FirstOrDefault(Function(e) e.Equals(email)) Is Nothing Then
                Return False
            End If
        Next

        Return True
    End Function
End Class
