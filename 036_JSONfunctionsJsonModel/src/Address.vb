''' <summary>
''' Turns a domain address into a flat object that serializes to JSON, and compares such objects by
''' value. CreateJsonModelObject copies the seven address fields. Equals compares those same fields,
''' and AreEqualAddresss relies on Equals to compare two lists without regard to order.
''' </summary>
Public Class Address
    Inherits JSON_functions.JsonModel.GartaNiaJsonModelObject

    Public Sub New()
        ' TypeId stays -1 until CreateJsonModelObject or a deserializer assigns the real address
        ' type id.
        Me.TypeId = -1
    End Sub
    Public Property TypeId As Integer
    Public Property Street As String
    Public Property Region As String
    Public Property Zip As String
    Public Property City As String
    Public Property Country As String

    Public Property [Primary] As System.Nullable(Of Boolean)

    ''' <summary>
    ''' The ignore attribute keeps WebHookStarterUserId out of the serialized output, whereas
    ''' Company serializes its own value.
    ''' </summary>
    <Newtonsoft.Json.JsonIgnore()>
    Public Overrides Property WebHookStarterUserId As Integer

    Public Shared Function CreateJsonModelObject(address As GartaNia.Fundamentals.Model.Users.Address) As Address
        Dim jsonModelObject As New Address
        jsonModelObject.TypeId = address.AddressTypeId
        jsonModelObject.Street = address.Street
        jsonModelObject.City = address.City
        jsonModelObject.Region = address.Region
        jsonModelObject.Zip = address.ZipCode
        jsonModelObject.Country = address.Country

        jsonModelObject.Primary = address.Primary

        Return jsonModelObject
    End Function

    Public Overrides Function SerializeToJson() As String
        Return Newtonsoft.Json.JsonConvert.SerializeObject(Me)
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean
        Dim objAsAddress As Address = TryCast(obj, Address)
        If objAsAddress Is Nothing Then
            Return False
        Else
            ' String fields use the VB "=" operator, so a Nothing string compares equal to an
            ' empty string here.
            If Me.TypeId = objAsAddress.TypeId AndAlso
            Me.Street = objAsAddress.Street AndAlso
            Me.Region = objAsAddress.Region AndAlso
            Me.Zip = objAsAddress.Zip AndAlso
            Me.City = objAsAddress.City AndAlso
            Me.Country = objAsAddress.Country AndAlso
            Me.Primary = objAsAddress.Primary Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' The lists must have the same count, and each element of addresses1 needs an Equals match
    ''' somewhere in addresses2. For example, [A, B] against [B, A] gives True, while [A] against
    ''' [A, B] stops at the count check with False.
    ''' </summary>
    Public Shared Function AreEqualAddresss(ByVal addresses1 As List(Of Address), ByVal addresses2 As List(Of Address)) As Boolean
        If addresses1.Count <> addresses2.Count Then
            Return False
        End If
        For Each address1 As Address In addresses1
            ' FirstOrDefault yields Nothing when no element matches, which ends the check early
            ' with False.
            If (addresses2.FirstOrDefault(Function(e As Address) e.Equals(address1))) Is Nothing Then
                Return False
            End If
        Next
        Return True
    End Function
End Class
