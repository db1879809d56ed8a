' Collects the Active Directory attribute names used by the AD mapping code as string constants,
' and pairs each one with a readable label or a blank mapping row. GetAdLabelForField turns an
' attribute name into a display label by lowercasing both sides, so lookups ignore case.
' AdMappingItem.AdLabel calls it for every row. GetAdFieldFullList builds one AdMappingItem per
' listed attribute with an empty DnField, giving the list of selectable attributes that have no
' column assigned yet. No state is shared: every member is a constant or a Shared function.
Imports GartaNia.Fundamentals.Model.AddressBook

Namespace Model.AD
    ''' <summary>
    ''' Holds only constants and Shared functions; in VB a Const is implicitly Shared, so callers
    ''' write AdFieldEnum.mail rather than using an instance.
    ''' </summary>
    Public Class AdFieldEnum

        ''' <summary>
        ''' Public parameterless constructor; the class declares no instance fields, so an instance
        ''' carries no state that any member below reads.
        ''' </summary>
        Public Sub New()
        End Sub


        ''' <summary>
        ''' Each value is the attribute name that GetAdFieldFullList stores in
        ''' AdMappingItem.AdField, so editing a value changes what is stored and later matched; the
        ''' label lookup ignores case but GetDefaultMappingForField compares the exact string.
        ''' </summary>
        Public Const CN As String = "CN"
        Public Const description As String = "description"
        Public Const displayName As String = "displayName"
        Public Const distinguishedName As String = "distinguishedName"
        Public Const givenName As String = "givenName"
        Public Const homeDrive As String = "homeDrive"
        Public Const name As String = "name"
        Public Const objectCategory As String = "objectCategory"
        Public Const objectClass As String = "objectClass"
        Public Const physicalDeliveryOfficeName As String = "physicalDeliveryOfficeName"
        Public Const profilePath As String = "profilePath"
        Public Const sAMAccountName As String = "sAMAccountName"
        Public Const sn As String = "sn"
        Public Const userAccountControl As String = "userAccountControl"
        Public Const userPrincipalName As String = "userPrincipalName"
        Public Const homeMDB As String = "homeMDB"
        Public Const legacyExchangeDN As String = "legacyExchangeDN"
        Public Const mail As String = "mail"
        Public Const mailNickname As String = "mailNickname"
        Public Const msExchHomeServerName As String = "msExchHomeServerName"
        Public Const proxyAddresses As String = "proxyAddresses"
        Public Const showInAddressBook As String = "showInAddressBook"
        Public Const co As String = "co"
        Public Const company As String = "company"
        Public Const department As String = "department"
        ''' <summary>
        ''' The constant name is all lowercase but its value is "homePhone", the exact spelling that
        ''' GetDefaultMappingForField matches.
        ''' </summary>
        Public Const homephone As String = "homePhone"
        ''' <summary>
        ''' Value "l"; GetAdLabelForField labels it "City" and GetDefaultMappingForField maps it to
        ''' the address city column.
        ''' </summary>
        Public Const l As String = "l"
        Public Const location As String = "location"
        Public Const mobile As String = "mobile"
        Public Const pwdLastSet As String = "pwdLastSet"
        Public Const postalCode As String = "postalCode"
        Public Const st As String = "st"
        Public Const streetAddress As String = "streetAddress"
        Public Const telephoneNumber As String = "telephoneNumber"
        Public Const wWWHomePage As String = "wWWHomePage"
        Public Const facsimileTelephoneNumber As String = "facsimileTelephoneNumber"
        ''' <summary>
        ''' The capitalised value "Title" doubles as its own label in GetAdLabelForField and equals
        ''' the "Title" case in GetDefaultMappingForField.
        ''' </summary>
        Public Const Title As String = "Title"
        Public Const initials As String = "initials"
        Public Const division As String = "division"
        Public Const ExtensionAttribute2 As String = "ExtensionAttribute2"
        Public Const Info As String = "Info"
        Public Const OtherHomePhone As String = "OtherHomePhone"
        Public Const OtherIpPhone As String = "OtherIpPhone"
        Public Const OtherMobile As String = "OtherMobile"
        Public Const OtherPager As String = "OtherPager"
        ''' <summary>
        ''' objectSid has no case in GetAdLabelForField and is not added by GetAdFieldFullList, so
        ''' its label comes back as an empty string.
        ''' </summary>
        Public Const ObjectSid As String = "objectSid"
        Public Const Comment As String = "comment"
        Public Const CountryCode As String = "countryCode"
        Public Const EmployeeID As String = "employeeID"
        Public Const PersonalTitle As String = "personalTitle"
        Public Const MiddleName As String = "middleName"
        Public Const Url As String = "url"

        ''' <summary>
        ''' Returns the display label for an attribute name, or String.Empty when no case matches.
        ''' AdField must not be Nothing, because ToLower is called on it first and would throw
        ''' NullReferenceException. For example "SAMAccountName" lowercases to "samaccountname",
        ''' which equals sAMAccountName.ToLower and yields "The old NT 4.0 logon name".
        ''' </summary>
        Public Shared Function GetAdLabelForField(ByVal AdField As String) As String
            Dim retval As String = String.Empty

            ' The input and every case value are lowercased, so the comparison ignores case
            ' whatever Option Compare is in force; the first matching case wins, and no two
            ' constants lowercase to the same text.
            Select Case AdField.ToLower
                Case CN.ToLower
                    retval = "Common Name"
                Case description.ToLower
                    retval = "Description"
                Case displayName.ToLower
                    retval = "Display Name"
                Case distinguishedName.ToLower
                    retval = "Distinguished Name"
                Case givenName.ToLower
                    retval = "Given Name"
                Case homeDrive.ToLower
                    retval = "Home Drive"
                Case name.ToLower
                    retval = "Name"
                Case objectCategory.ToLower
                    retval = "Object Category"
                Case objectClass.ToLower
                    retval = "Object Class"
                Case physicalDeliveryOfficeName.ToLower
                    retval = "Physical Delivery Office Name"
                Case profilePath.ToLower
                    retval = "Profile Path"
                Case sAMAccountName.ToLower
                    retval = "The old NT 4.0 logon name"
                Case sn.ToLower
                    retval = "Surname"
                Case userAccountControl.ToLower
                    retval = "Used to disable an account"
                Case userPrincipalName.ToLower
                    retval = "User Principal Name"
                Case homeMDB.ToLower
                    retval = "Home MDB"
                Case legacyExchangeDN.ToLower
                    retval = "Legacy distinguished name for creating Contacts"
                Case mail.ToLower
                    retval = "Mail"
                Case mailNickname.ToLower
                    retval = "Mail Nickname"
                Case msExchHomeServerName.ToLower
                    retval = "Exchange server name"
                Case proxyAddresses.ToLower
                    retval = "Proxy Addresses"
                Case showInAddressBook.ToLower
                    retval = "Displays the contact in the Global Address List"
                Case co.ToLower
                    retval = "Country/region"
                Case company.ToLower
                    retval = "Company"
                Case department.ToLower
                    retval = "Department"
                Case homephone.ToLower
                    retval = "Home Phone"
                ' Uses the literal "l" instead of the constant; both hold the same text, so the
                ' result is identical.
                Case "l".ToLower
                    retval = "City"
                Case location.ToLower
                    retval = "Location"
                Case mobile.ToLower
                    retval = "Mobile"
                Case pwdLastSet.ToLower
                    retval = "Password Last Set"
                Case postalCode.ToLower
                    retval = "Postal code"
                Case st.ToLower
                    retval = "State/province"
                Case streetAddress.ToLower
                    retval = "Street Address"
                Case telephoneNumber.ToLower
                    retval = "Telephone Number"
                Case wWWHomePage.ToLower
                    retval = "Web page"
                Case facsimileTelephoneNumber.ToLower
                    retval = "Fax"
                ' Returns the constant itself, so the label is "Title" with its capital rather
                ' than a separately written string.
                Case Title.ToLower
                    retval = Title
                Case initials.ToLower
                    retval = "Initials"
                Case division.ToLower
                    retval = "Division"
                Case ExtensionAttribute2.ToLower
                    retval = "Extension Attribute 2"

                Case Info.ToLower
                    retval = "Info"
                Case OtherHomePhone.ToLower
                    retval = "Other Home Phone"
                Case OtherIpPhone.ToLower
                    retval = "Other IP Phone"
                Case OtherMobile.ToLower
                    retval = "Other Mobile"
                Case OtherPager.ToLower
                    retval = "Other Pager"
                Case Comment.ToLower
                    retval = "Comment"
                Case CountryCode.ToLower
                    retval = "Country Code"
                Case EmployeeID.ToLower
                    retval = "Employee ID"
                Case PersonalTitle.ToLower
                    retval = "Personal Title"
                Case MiddleName.ToLower
                    retval = "Middle Name"
                Case Url.ToLower
                    retval = "Web Page Address (Others)"
            End Select

            ' retval starts as String.Empty and there is no Case Else, so unknown names such as
            ' "objectSid" fall through to the empty string.
            Return retval
        End Function

        ''' <summary>
        ''' Builds a fresh list with one AdMappingItem per attribute, each with DnField set to an
        ''' empty string and the other properties at their defaults (AdMappingId 0, Enabled and
        ''' Primary False). Each Create call throws ArgumentNullException when provider is Nothing,
        ''' so a null provider fails on the first Add.
        ''' </summary>
        Public Shared Function GetAdFieldFullList(ByVal provider As Provider) As GartaNiaObjectList(Of AdMappingItem)
            Dim retval As New GartaNiaObjectList(Of AdMappingItem)

            ' The order of the Add calls is the order of the returned list, which differs from the
            ' declaration order above: Title and initials follow distinguishedName, and sn comes
            ' before givenName.
            retval.Add(AdMappingItem.Create(provider, CN, ""))
            retval.Add(AdMappingItem.Create(provider, description, ""))
            retval.Add(AdMappingItem.Create(provider, displayName, ""))
            retval.Add(AdMappingItem.Create(provider, distinguishedName, ""))
            retval.Add(AdMappingItem.Create(provider, Title, ""))
            retval.Add(AdMappingItem.Create(provider, initials, ""))

            retval.Add(AdMappingItem.Create(provider, sn, ""))
            retval.Add(AdMappingItem.Create(provider, givenName, ""))
            retval.Add(AdMappingItem.Create(provider, homeDrive, ""))
            retval.Add(AdMappingItem.Create(provider, name, ""))
            retval.Add(AdMappingItem.Create(provider, objectCategory, ""))
            retval.Add(AdMappingItem.Create(provider, objectClass, ""))
            retval.Add(AdMappingItem.Create(provider, physicalDeliveryOfficeName, ""))
            retval.Add(AdMappingItem.Create(provider, profilePath, ""))
            retval.Add(AdMappingItem.Create(provider, sAMAccountName, ""))
            retval.Add(AdMappingItem.Create(provider, userAccountControl, ""))
            retval.Add(AdMappingItem.Create(provider, userPrincipalName, ""))
            retval.Add(AdMappingItem.Create(provider, homeMDB, ""))
            retval.Add(AdMappingItem.Create(provider, legacyExchangeDN, ""))
            retval.Add(AdMappingItem.Create(provider, mail, ""))
            retval.Add(AdMappingItem.Create(provider, mailNickname, ""))
            retval.Add(AdMappingItem.Create(provider, msExchHomeServerName, ""))
            retval.Add(AdMappingItem.Create(provider, proxyAddresses, ""))
            retval.Add(AdMappingItem.Create(provider, showInAddressBook, ""))
            retval.Add(AdMappingItem.Create(provider, co, ""))
            retval.Add(AdMappingItem.Create(provider, company, ""))
            retval.Add(AdMappingItem.Create(provider, department, ""))
            retval.Add(AdMappingItem.Create(provider, homephone, ""))
            ' Literal "l" again, equal to the l constant.
            retval.Add(AdMappingItem.Create(provider, "l", ""))
            retval.Add(AdMappingItem.Create(provider, location, ""))
            retval.Add(AdMappingItem.Create(provider, mobile, ""))
            retval.Add(AdMappingItem.Create(provider, pwdLastSet, ""))
            retval.Add(AdMappingItem.Create(provider, postalCode, ""))
            retval.Add(AdMappingItem.Create(provider, st, ""))
            retval.Add(AdMappingItem.Create(provider, streetAddress, ""))
            retval.Add(AdMappingItem.Create(provider, telephoneNumber, ""))
            retval.Add(AdMappingItem.Create(provider, wWWHomePage, ""))
            retval.Add(AdMappingItem.Create(provider, facsimileTelephoneNumber, ""))

            retval.Add(AdMappingItem.Create(provider, division, ""))
            retval.Add(AdMappingItem.Create(provider, ExtensionAttribute2, ""))

            retval.Add(AdMappingItem.Create(provider, Info, ""))
            retval.Add(AdMappingItem.Create(provider, OtherHomePhone, ""))
            retval.Add(AdMappingItem.Create(provider, OtherIpPhone, ""))
            retval.Add(AdMappingItem.Create(provider, OtherMobile, ""))
            retval.Add(AdMappingItem.Create(provider, OtherPager, ""))
            retval.Add(AdMappingItem.Create(provider, Comment, ""))
            retval.Add(AdMappingItem.Create(provider, CountryCode, ""))
            retval.Add(AdMappingItem.Create(provider, EmployeeID, ""))
            retval.Add(AdMappingItem.Create(provider, PersonalTitle, ""))
            retval.Add(AdMappingItem.Create(provider, MiddleName, ""))
            retval.Add(AdMappingItem.Create(provider, Url, ""))

            ' The list holds 51 items, every constant except objectSid, and each has a non-empty
            ' AdLabel because every added attribute has a case in GetAdLabelForField.
            Return retval
        End Function

    End Class

End Namespace
