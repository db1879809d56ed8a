' Produces vCard 2.1 text for an address-book contact. ToString checks that a contact is set,
' writes BEGIN and VERSION and name lines that differ for a Person and any other contact, then
' passes its StringBuilder to the shared helpers, which append ADR, EMAIL and TEL lines from the
' contact's lists. It finishes with a URL line, an optional Base64 PHOTO block and END, each line
' ending in CRLF.
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Users
Imports System.Text

Public Class VCard

    ''' <summary>
    ''' Must be set before ToString, which throws when it is Nothing; the constructor accepts
    ''' Nothing without complaint.
    ''' </summary>
    Public Property Contact() As GartaNia.Fundamentals.Model.AddressBook.Contact


    Public Sub New(ByVal contact As GartaNia.Fundamentals.Model.AddressBook.Contact)
        Me.Contact = contact
    End Sub


    Public Overrides Function ToString() As String

        Dim result As StringBuilder = New StringBuilder()

        If Me.Contact Is Nothing Then
            ' A missing contact is reported as NullReferenceException with the message Contact.
            Throw New NullReferenceException("Contact")
        End If

        result.Append("BEGIN:VCARD").Append(vbCrLf)
        result.Append("VERSION:2.1").Append(vbCrLf)

        ' With LastName "Last" and FirstName "First" this writes "N:Last;;First;" and "FN:First
        ' Last", plus a TITLE line that appears even when Position is empty.
        If (TypeOf (Me.Contact) Is GartaNia.Fundamentals.Model.AddressBook.Person) Then

            Dim p As GartaNia.Fundamentals.Model.AddressBook.Person = CType(Me.Contact, GartaNia.Fundamentals.Model.AddressBook.Person)
            result.Append("N").Append("").Append(":").Append(p.LastName).Append(";").Append(";").Append(p.FirstName).Append(";").Append(vbCrLf)
            result.Append("FN").Append("").Append(":").Append(p.FirstName).Append(" ").Append(p.LastName).Append(vbCrLf)
            result.Append("TITLE").Append("").Append(":").Append(p.Position).Append(vbCrLf)

            ' ORG is written only when a primary company exists, using its DisplayName.
            If p.PrimaryCompany IsNot Nothing Then
                result.Append("ORG").Append("").Append(":").Append(p.PrimaryCompany.DisplayName).Append(vbCrLf)
            End If

        Else
            ' Any contact that is not a Person uses DisplayName for both N and FN, for example
            ' "N:Name;" and "FN:Name".
            result.Append("N").Append("").Append(":").Append(Me.Contact.DisplayName).Append(";").Append(vbCrLf)
            result.Append("FN").Append("").Append(":").Append(Me.Contact.DisplayName).Append(vbCrLf)

        End If


        ' The helpers append straight into result, so this call order is the order of ADR, EMAIL
        ' and TEL lines in the card.
        vCardAddAddresses(result, Me.Contact.Addresses)

        vCardAddEmailAddresses(result, Me.Contact.EmailAddresses)

        vCardAddPhones(result, Me.Contact.Phones)

        ' Always written; an empty UrlAddress gives "URL;WORK:" with no value.
        result.Append("URL;WORK:" & Contact.UrlAddress & vbCrLf)

        ' Any exception while reading or encoding the picture is swallowed, so the card is still
        ' produced, just without PHOTO; a Nothing ThumbPicture makes ToBase64String throw and
        ' lands here.
        Try
            Dim linkedPicture As Model.LinkedPicture = Me.Contact.LinkedPicture

            If linkedPicture IsNot Nothing Then
                Dim result64 As String = System.Convert.ToBase64String(linkedPicture.ThumbPicture)
                ' The Base64 data sits on its own line after the header and is followed by an
                ' empty line, which ends a Base64 value in vCard 2.1; TYPE is always PNG.
                result.Append("PHOTO;TYPE=PNG;ENCODING=BASE64").Append("").Append(":").Append(vbCrLf).Append(result64).Append(vbCrLf).Append(vbCrLf)
            End If

        Catch ex As Exception

        End Try

        result.Append("END:VCARD" & vbCrLf)

        Return result.ToString

    End Function

    ''' <summary>
    ''' Nothing or an empty list adds nothing. Only addresses whose AddressType is set and whose
    ''' OutlookType is Home, Work or Other produce a line, mapped to HOME, WORK and POSTAL; all
    ''' others are skipped.
    ''' </summary>
    Friend Shared Sub vCardAddAddresses(ByRef result As StringBuilder, ByVal addressList As GartaNiaObjectList(Of Address))

        If addressList Is Nothing OrElse addressList.Count = 0 Then
            Exit Sub
        End If

        Dim addressResult As StringBuilder = Nothing

        For Each address As Address In addressList

            If address.AddressType IsNot Nothing Then

                ' This Select only decides whether to emit; addressResult is reset for every typed
                ' address, so a skipped one cannot reuse the previous builder.
                Select Case address.AddressType.OutlookType

                    Case AddressType.OutlookAddressType.Home, AddressType.OutlookAddressType.Work, AddressType.OutlookAddressType.Other
                        'continue
                        addressResult = New StringBuilder

                    Case Else
                        'continue 
                        addressResult = Nothing

                End Select

                If addressResult IsNot Nothing Then
                    addressResult.Append("ADR")

                    Select Case address.AddressType.OutlookType

                        Case AddressType.OutlookAddressType.Home
                            addressResult.Append(";HOME")

                        Case AddressType.OutlookAddressType.Work
                            addressResult.Append(";WORK")

                        Case AddressType.OutlookAddressType.Other
                            addressResult.Append(";POSTAL")

                    End Select

                    If address.Primary Then
                        addressResult.Append(";PREF").Append("")
                    End If

                    ' The two leading empty fields fill the post-office-box and extended-address
                    ' slots of ADR, then street, city, region, zip code and country follow with a
                    ' trailing semicolon. A primary work address yields
                    ' "ADR;WORK;PREF:;;Street;City;Region;Zip;Country;".
                    addressResult.Append(":;;")
                    addressResult.Append(address.Street & ";")
                    addressResult.Append(address.City & ";")
                    addressResult.Append(address.Region & ";")
                    addressResult.Append(address.ZipCode & ";")
                    addressResult.Append(address.Country & ";")
                    addressResult.Append(vbCrLf)

                    result.Append(addressResult)

                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' Every entry is written with no type filter; EmailAddressType is read without a Nothing
    ''' check, so each entry needs one.
    ''' </summary>
    Friend Shared Sub vCardAddEmailAddresses(ByRef result As StringBuilder, ByVal emailAddressList As GartaNiaObjectList(Of EmailAddress))
        If emailAddressList Is Nothing OrElse emailAddressList.Count = 0 Then
            Exit Sub
        End If
        For Each eaddress In emailAddressList
            Dim addressResult As StringBuilder = New StringBuilder

            addressResult.Append("EMAIL")
            ' PREF comes from two independent sources, the Primary flag and a Primary email type,
            ' so an entry with both gets ";PREF;PREF".
            If eaddress.Primary Then
                addressResult.Append(";PREF").Append("")
            End If

            If eaddress.EmailAddressType.OutlookType = AddressBook.EmailAddressType.OutlookEmailAddressType.Primary Then
                addressResult.Append(";PREF").Append("")
            End If

            addressResult.Append(";INTERNET:")
            addressResult.Append(eaddress.Address)
            addressResult.Append(vbCrLf)

            result.Append(addressResult)

        Next
    End Sub

    ''' <summary>
    ''' Each phone's OutlookType picks a line template whose {0} later receives ";PREF" for a
    ''' primary phone; unlisted types fall back to "TEL{0};VOICE:". PhoneType is read without a
    ''' Nothing check.
    ''' </summary>
    Friend Shared Sub vCardAddPhones(ByRef result As StringBuilder, ByVal phoneList As GartaNiaObjectList(Of Phone))
        If phoneList Is Nothing OrElse phoneList.Count = 0 Then
            Exit Sub
        End If
        For Each p In phoneList
            Dim addressResult As StringBuilder = New StringBuilder
            Dim resultString As String

            Select Case p.PhoneType.OutlookType
                Case AddressBook.PhoneType.OutlookPhoneType.Assistant
                    resultString = "X-MS-TEL;VOICE{0};ASSISTANT:"
                Case AddressBook.PhoneType.OutlookPhoneType.Business
                    resultString = "TEL;WORK{0};VOICE:"
                Case AddressBook.PhoneType.OutlookPhoneType.BusinessFax
                    resultString = "TEL;WORK{0};FAX:"
                Case AddressBook.PhoneType.OutlookPhoneType.CallBack
                    resultString = "X-MS-TEL;VOICE{0};CALLBACK:"
                Case AddressBook.PhoneType.OutlookPhoneType.Car
                    resultString = "TEL;CAR{0};VOICE:"
                Case AddressBook.PhoneType.OutlookPhoneType.Company
                    resultString = "X-MS-TEL;VOICE{0};COMPANY:"
                Case AddressBook.PhoneType.OutlookPhoneType.Home
                    resultString = "TEL;HOME{0};VOICE:"
                Case AddressBook.PhoneType.OutlookPhoneType.HomeFax
                    resultString = "TEL;HOME{0};FAX:"
                Case AddressBook.PhoneType.OutlookPhoneType.ISDN
                    resultString = "TEL{0};ISDN:"
                Case AddressBook.PhoneType.OutlookPhoneType.Mobile
                    resultString = "TEL{0};CELL;VOICE:"
                Case AddressBook.PhoneType.OutlookPhoneType.Other
                    resultString = "TEL{0};VOICE:"
                Case AddressBook.PhoneType.OutlookPhoneType.OtherFax
                    resultString = "TEL{0};FAX:"
                Case AddressBook.PhoneType.OutlookPhoneType.Pager
                    resultString = "TEL{0};PAGER;VOICE:"
                Case AddressBook.PhoneType.OutlookPhoneType.Primary
                    resultString = "TEL{0};PREF:"
                Case AddressBook.PhoneType.OutlookPhoneType.Radio
                    resultString = "X-MS-TEL{0};VOICE;RADIO:"
                Case AddressBook.PhoneType.OutlookPhoneType.Telex
                    resultString = "EMAIL{0};TLX:"
                Case AddressBook.PhoneType.OutlookPhoneType.TTYTDD
                    resultString = "X-MS-TEL{0};TTYTDD:"
                Case Else
                    resultString = "TEL{0};VOICE:"
            End Select

            ' String.Format fills the placeholder: a primary mobile gives "TEL;PREF;CELL;VOICE:"
            ' then the number, a non-primary one "TEL;CELL;VOICE:".
            If p.Primary Then
                resultString = String.Format(resultString, ";PREF")
            Else
                resultString = String.Format(resultString, "")
            End If

            addressResult.Append(resultString)
            addressResult.Append(p.PhoneNumber)
            addressResult.Append(vbCrLf)

            result.Append(addressResult)
        Next
    End Sub
End Class
