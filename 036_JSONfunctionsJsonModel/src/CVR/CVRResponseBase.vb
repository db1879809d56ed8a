' Describes a response whose nested classes hold contact data under the field names used in the
' payload, and copies parts of that data onto a Contact. Each of the three shared Fill methods
' takes a contact and one piece of the parsed data. It looks up a business or company type for the
' contact's Provider, creates one record through that provider and appends it to the contact's
' collection. A Fill method adds nothing when its type lookup returns Nothing, and the phone and
' email methods also stop on a null or empty list. The methods share no state beyond the contact
' passed in, so they can run in any order, but that order decides which phone or email becomes
' primary.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.Users
Namespace CVR

  Public Class CVRResponseBase


    Public Class Shards
      Public Property total As Integer?
      Public Property successful As Integer?
      Public Property skipped As Integer?
      Public Property failed As Integer?
    End Class

    ''' <summary>
    ''' gyldigFra and gyldigTil stay as raw strings; nothing here parses them into dates.
    ''' </summary>
    Public Class PeriodeClass
      Public Property gyldigFra As String
      Public Property gyldigTil As String
    End Class

    Public Class TelefonNummer
      Public Property sidstOpdateret As DateTime?
      Public Property hemmelig As Boolean
      Public Property kontaktoplysning As String
      Public Property periode As PeriodeClass
    End Class

    Public Class ElektroniskPostClass
      Public Property sidstOpdateret As DateTime
      Public Property hemmelig As Boolean
      Public Property kontaktoplysning As String
      Public Property periode As PeriodeClass
    End Class

    Public Class LivsforloebClass
      Public Property sidstOpdateret As DateTime
      Public Property periode As PeriodeClass
    End Class

    Public Class Penheder
      Public Property pNummer As Integer?
      Public Property sidstOpdateret As DateTime?
      Public Property periode As PeriodeClass
    End Class

    Public Class NyesteNavnClass
      Public Property navn As String
    End Class

    Public Class KommuneClass
      Public Property sidstOpdateret As DateTime?
      Public Property kommuneNavn As String
      Public Property kommuneKode As Integer?
      Public Property periode As PeriodeClass
    End Class

    ''' <summary>
    ''' Members typed Object take whatever value arrives; FillContactAddress only tests them for
    ''' Nothing and calls ToString on them.
    ''' </summary>
    Public Class NyesteBeliggenhedsadresseClass
      Public Property vejkode As Integer?
      Public Property fritekst As Object
      Public Property adresseId As String
      Public Property vejnavn As String
      Public Property bogstavTil As Object
      Public Property conavn As Object
      Public Property bogstavFra As String
      Public Property periode As PeriodeClass
      Public Property kommune As KommuneClass
      Public Property husnummerFra As Integer?
      Public Property postboks As Object
      Public Property sidstOpdateret As DateTime?
      Public Property postnummer As Integer?
      Public Property etage As Object
      Public Property bynavn As Object
      Public Property husnummerTil As Object
      Public Property sidedoer As Object
      Public Property landekode As String
      Public Property sidstValideret As DateTime?
      Public Property postdistrikt As String
    End Class

    Public Property took As Integer?
    Public Property timed_out As Boolean
    Public Property _shards As Shards
    ''' <summary>
    ''' Overridable, so a derived class can override hits.
    ''' </summary>
    Public Overridable Property hits As Object

    ''' <summary>
    ''' Per-hit metadata; the Fill methods below never read it.
    ''' </summary>
    Public Class HitBase
      Public Property _index As String
      Public Property _type As String
      Public Property _id As String
      Public Property _score As Double
    End Class
    ''' <summary>
    ''' Fills an contact object with address details
    ''' </summary>
    Public Shared Sub FillContactAddress(contact As Contact, address As NyesteBeliggenhedsadresseClass)
      ' If the provider has no business address type for contacts, the whole sub does nothing and
      ' the contact gets no address.
      Dim type As GartaNia.Fundamentals.Model.AddressBook.AddressType = GartaNia.Fundamentals.Model.AddressBook.AddressType.LoadAddressTypeByOutlookAlias(contact.Provider, GartaNia.Fundamentals.Model.AddressBook.AddressType.OutlookAddressType.Business, TableId.Contact)
      If type IsNot Nothing Then
        Dim addr As GartaNia.Fundamentals.Model.Users.Address = GartaNia.Fundamentals.Model.Users.Address.Create(contact.Provider)
        addr.Street = address.vejnavn
        ' husnummerFra is nullable, so when it is Nothing the comparison yields Nothing and the If
        ' skips it. Example: vejnavn "Main", husnummerFra 12, bogstavFra "B", etage "2", other
        ' parts Nothing gives "Main 12B, 2".
        If address.husnummerFra > 0 Then addr.Street &= " " & address.husnummerFra.ToString()
        If address.husnummerTil IsNot Nothing Then addr.Street &= "-" & address.husnummerTil.ToString()
        If Not String.IsNullOrEmpty(address.bogstavFra) Then addr.Street &= address.bogstavFra
        If address.bogstavTil IsNot Nothing Then addr.Street &= "-" & address.bogstavTil.ToString()
        If address.etage IsNot Nothing Then addr.Street &= ", " & address.etage.ToString()
        addr.ZipCode = address.postnummer.ToString()
        addr.AddressTypeId = type.AddressTypeId
        ' Always marked primary, whatever addresses the contact already has, unlike phone and
        ' email below.
        addr.Primary = True
        addr.Country = "Danmark"
        addr.City = address.postdistrikt
        addr.Synced = True
        contact.Addresses.Add(addr)
      End If
    End Sub
    ''' <summary>
    ''' Fills the contact with phone details
    ''' </summary>
    Public Shared Sub FillPhone(contact As Contact, phones As List(Of TelefonNummer))
      ' A null or empty list leaves the contact unchanged.
      If phones Is Nothing OrElse phones.Count = 0 Then Return

      Dim phoneType As PhoneType = PhoneType.LoadPhoneTypeByOutlookAlias(contact.Provider, PhoneType.OutlookPhoneType.Company, TableId.Contact)

      If phoneType IsNot Nothing Then
        Dim phone As GartaNia.Fundamentals.Model.Users.Phone = GartaNia.Fundamentals.Model.Users.Phone.Create(contact.Provider)
        ' Only the first entry is used; any further numbers in the list are ignored.
        phone.PhoneNumber = phones(0).kontaktoplysning
        phone.PhoneTypeId = phoneType.PhoneTypeId
        ' Primary only when the contact has no phones yet, so a second call adds a non-primary
        ' phone.
        phone.Primary = contact.Phones.Count = 0
        phone.Synced = True
        contact.Phones.Add(phone)
      End If
    End Sub
    ''' <summary>
    ''' Fills the contact with email details
    ''' </summary>
    Public Shared Sub FillEmail(contact As Contact, emailAddress As List(Of ElektroniskPostClass))
      If emailAddress Is Nothing OrElse emailAddress.Count = 0 Then Return
      Dim mailAddressType As EmailAddressType = EmailAddressType.LoadEmailAddressTypeByOutlookAlias(contact.Provider, EmailAddressType.OutlookEmailAddressType.Business, TableId.Contact)
      If mailAddressType IsNot Nothing Then
        Dim email As GartaNia.Fundamentals.Model.Users.EmailAddress = GartaNia.Fundamentals.Model.Users.EmailAddress.Create(contact.Provider)
        ' Only the first email entry is copied.
        email.Address = emailAddress(0).kontaktoplysning
        email.EmailAddressTypeId = mailAddressType.EmailAddressTypeId
        ' As with phones, primary only if the contact had no email addresses before this call.
        email.Primary = contact.EmailAddresses.Count = 0
        email.Synced = True
        contact.EmailAddresses.Add(email)
      End If
    End Sub
  End Class
End Namespace
