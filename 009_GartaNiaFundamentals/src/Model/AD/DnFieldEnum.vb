' Lists the fields available for mapping as string constants in "table.column" form, and returns
' them as lists. GetFieldList returns all eighteen constants. GetMandatoryFieldList returns four
' user fields: first name, last name, user name and distinguished name. Both functions build a new
' list on each call, so a caller may add or remove entries without changing what later callers
' receive.
Namespace Model.AD
  Public Class DnFieldEnum

#Region "AD Fields"
    Public Const tblUser_FirstName As String = "tblUser.FirstName"
    Public Const tblUser_LastName As String = "tblUser.LastName"
    Public Const tblUser_UserName As String = "tblUser.UserName"
    Public Const tblUser_Initials As String = "tblUser.Initials"
    Public Const tblUser_Description As String = "tblUser.Description"
    Public Const tblUser_WebPage As String = "tblUser.WebPage"
    Public Const tblUser_Title As String = "tblUser.Title"
    Public Const tblUser_Department As String = "tblUser.Department"
    Public Const tblUser_Company As String = "tblUser.Company"
    Public Const tblUser_DistinguishedName As String = "tblUser.DistinguishedName"
    Public Const tblUser_Office As String = "tblUser.Office"

    Public Const tblAddress_Street As String = "tblAddress.Street"
    Public Const tblAddress_ZipCode As String = "tblAddress.ZipCode"
    Public Const tblAddress_City As String = "tblAddress.City"
    Public Const tblAddress_Region As String = "tblAddress.Region"
    Public Const tblAddress_Country As String = "tblAddress.Country"

    Public Const tblPhone_PhoneNumber As String = "tblPhone.PhoneNumber"

    Public Const tblEmailAddress_Email As String = "tblEmailAddress.Email"
#End Region

    ''' <summary>
    ''' Entries follow declaration order: the eleven tblUser fields, the five tblAddress fields,
    ''' then the phone number and the email address. A new constant must also be added here, or it
    ''' will not appear in the list.
    ''' </summary>
    Public Shared Function GetFieldList() As List(Of String)
      Return New List(Of String) From {
        tblUser_FirstName,
        tblUser_LastName,
        tblUser_UserName,
        tblUser_Initials,
        tblUser_Description,
        tblUser_WebPage,
        tblUser_Title,
        tblUser_Department,
        tblUser_Company,
        tblUser_DistinguishedName,
        tblUser_Office,
        tblAddress_Street,
        tblAddress_ZipCode,
        tblAddress_City,
        tblAddress_Region,
        tblAddress_Country,
        tblPhone_PhoneNumber,
        tblEmailAddress_Email
     }
    End Function

    ''' <summary>
    ''' Every entry here is also in GetFieldList, so this list is always a subset of the full field
    ''' list.
    ''' </summary>
    Public Shared Function GetMandatoryFieldList() As List(Of String)
      Return New List(Of String) From {
        tblUser_FirstName,
        tblUser_LastName,
        tblUser_UserName,
        tblUser_DistinguishedName
     }
    End Function
  End Class
End Namespace
