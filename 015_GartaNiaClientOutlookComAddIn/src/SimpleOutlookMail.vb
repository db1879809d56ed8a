' Wraps one Outlook item, held as a late-bound Object, and reads its fields on demand through
' reflection, caching each result in a private field. String getters share GetEmailStringProperty
' and GetEmailProperty, which swallow errors and give an empty string or Nothing. Recipient
' addresses in Exchange "/o=" form are turned into SMTP addresses through GetLdapEmailAddress and
' GetSMTPAddress, which let Outlook resolve a temporary mail item. EmailKey combines sender,
' non-BCC recipients, subject and sent time into two text keys for duplicate checks. COM objects
' obtained along the way are released with Marshal.ReleaseComObject, and Dispose releases the
' wrapped item itself.
Imports System.Runtime.InteropServices
Imports GartaNia.Fundamentals.Enums
Imports Gartania.StringHelperFunctions
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Outlook
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Client.Common
   ''' <summary>
   ''' Outlook mail.
   ''' </summary>
Public Class SimpleOutlookMail
	Implements IDisposable

#Region "Declarations"

	''' <summary>
	''' Late-bound Outlook item; members are read by name through reflection, so mail, report,
	''' appointment and other item types can all be wrapped.
	''' </summary>
	Private _Email As Object
	Private _FullEmailAddress As String
	''' <summary>
	''' Nullable so that ItemKind can tell "not yet computed" apart from a computed Unknown.
	''' </summary>
	Private _ItemKind As OutlookItemKind?

	Private _Subject As String
	Private _SubjectFixed As String
	Private _EntryID As String
	Private _Body As String
	Private _SenderEmailType As String
	Private _SenderEmailAddress As String
	Private _SenderName As String

	''' <summary>
	''' Set after the first Recipients lookup so that an item without a Recipients collection is not
	''' queried again; GetEmailKey resets it together with _Recipients.
	''' </summary>
	Private _TriedToLoadRecipients As Boolean = False
	Private _Recipients As Outlook.Recipients
	Private _RecipientsList As List(Of Common.OutlookRecipient)

	Private disposedValue As Boolean = False ' To detect redundant calls
#End Region

#Region "Constructors"
	''' <summary>
	''' Constructor. Sets the email.
	''' </summary>
	''' <param name="email">Outlook email object.</param>
	''' <remarks></remarks>
	Public Sub New(email As Object)
		Me.Email = email
	End Sub


#End Region

#Region "Base properties and methods#"

	''' <summary>
	''' Gets the specified string property
	''' </summary>
	''' <param name="propertyName">Name of the string property</param>
	''' <returns>string value of the property specified by propertyName</returns>
	''' <remarks>The property value is taken from the EmailObject. If no value exists for the specified property string.empty is returned.</remarks>
	Protected Function GetEmailStringProperty(propertyName As String) As String

		Dim result As String = String.Empty
		' Non-string results, including Nothing from a failed lookup, give an empty string rather
		' than an error.
		Dim propertyValue As Object = GetEmailProperty(propertyName)

		If propertyValue IsNot Nothing AndAlso TypeOf propertyValue Is String Then
			result = CType(propertyValue, String)
		End If

		Return result
	End Function

	''' <summary>
	''' Gets the specified property
	''' </summary>
	''' <param name="propertyName">Name of the property</param>
	''' <returns>value of the property specified by propertyName</returns>
	''' <remarks>The property value is taken from the EmailObject. If no value exists for the specified property then nothing is returned.</remarks>
	Protected Function GetEmailProperty(propertyName As String) As Object
		Dim result As Object = Nothing
		Try
			If Email IsNot Nothing Then
				' Late-bound property read by name; any failure, such as a property this item type
				' lacks, is swallowed below so the caller gets Nothing.
				result = Email.GetType().InvokeMember(propertyName, Reflection.BindingFlags.GetProperty, Nothing, Email, Nothing)
			End If
		Catch generatedExceptionName As Exception
		End Try
		Return result
	End Function
	''' <summary>
	''' Sets the specified property
	''' </summary>
	''' <param name="propertyName">Name of the property</param>
	''' <remarks>The property value is set on the EmailObject.</remarks>
	Protected Sub SetEmailProperty(propertyName As String, newValue As Object)
		If Email IsNot Nothing Then
			Try
				' Same late-bound pattern for writing; a failed set is ignored, so callers cannot
				' tell whether the value was stored.
				Email.GetType().InvokeMember(propertyName, Reflection.BindingFlags.SetProperty, Nothing, Email, New Object() {newValue})
			Catch generatedExceptionName As Exception
			End Try
		End If
	End Sub
#End Region

#Region "Outlook specific properties"

	''' <summary>
	''' Gets the outlook e-mail object.
	''' </summary>
	Public Property Email() As Object
		Get
			Return _Email
		End Get
		Private Set(value As Object)
			_Email = value
		End Set
	End Property
	''' <summary>
	''' Gets or sets the full e-mail address choosen in "To:", "CC:" or "BCC:" box in the mail form.
	''' </summary>
	Public Property FullEmailAddress() As String
		Get
			Return _FullEmailAddress
		End Get
		Set(value As String)
			_FullEmailAddress = value
		End Set
	End Property

	''' <summary>
	''' Gets the type of the outlook mail.
	''' </summary>
	Public ReadOnly Property ItemKind() As OutlookItemKind
		Get
			' Computed once on first access; GetItemKind returns Unknown for unrecognized types,
			' so a value is present after this.
			If Not _ItemKind.HasValue Then
				_ItemKind = GetItemKind(Email)
			End If

			Return _ItemKind.Value
		End Get
	End Property

	''' <summary>
	''' Gets the message subject.
	''' </summary>
	Public ReadOnly Property Subject() As String
		Get
			' The cache test uses IsNullOrEmpty, so an item whose subject really is empty is read
			' again on every access; the same holds for the other cached string properties.
			If String.IsNullOrEmpty(_Subject) Then
				_Subject = GetEmailStringProperty("Subject")
			End If
			Return _Subject
		End Get
	End Property

	Public ReadOnly Property SubjectFixed() As String
		Get
			If String.IsNullOrEmpty(_SubjectFixed) Then
				' Goes through the Subject property, which fills _Subject first if needed, before
				' FixString is applied.
				_SubjectFixed = FixString(Subject)
			End If
			Return _SubjectFixed
		End Get
	End Property

	''' <summary>
	''' Gets the message EntryID.
	''' </summary>
	Public ReadOnly Property EntryID() As String
		Get
			If String.IsNullOrEmpty(_EntryID) Then
				_EntryID = GetEmailStringProperty("EntryID")
			End If
			Return _EntryID
		End Get
	End Property

	Public ReadOnly Property IsSent() As Boolean
		Get
			' Items other than MailItem, such as reports or appointments, report False instead of
			' throwing.
			If TypeOf Email Is Outlook.MailItem Then
				Return DirectCast(Email, Outlook.MailItem).Sent
			Else
				Return False
			End If
		End Get
	End Property

	''' <summary>
	''' Gets the message Body.
	''' </summary>
	Public ReadOnly Property Body() As String
		Get
			If String.IsNullOrEmpty(_Body) Then
				_Body = GetEmailStringProperty("Body")
			End If
			Return _Body
		End Get
	End Property

	''' <summary>
	''' Gets the mail sender e-mail type.
	''' </summary>
	Public ReadOnly Property SenderEmailType() As String
		Get
			If String.IsNullOrEmpty(_SenderEmailType) Then
				_SenderEmailType = GetEmailStringProperty("SenderEmailType")
			End If
			Return _SenderEmailType
		End Get
	End Property


	''' <summary>
	''' Gets the mail sender e-mail address.
	''' </summary>
	Public ReadOnly Property SenderEmailAddress() As String
		Get
			If String.IsNullOrEmpty(_SenderEmailAddress) Then
				_SenderEmailAddress = GetEmailStringProperty("SenderEmailAddress")
			End If
			Return _SenderEmailAddress
		End Get
	End Property


	''' <summary>
	''' Gets the sent date of the outlook mail.
	''' </summary>
	Public ReadOnly Property SentOn() As DateTime
		Get
			' Only the Mail and Sharing kinds are cast to MailItem; every other kind gives
			' DateTime.MinValue.
			If ItemKind = OutlookItemKind.Mail OrElse ItemKind = OutlookItemKind.Sharing Then
				Return DirectCast(Email, Outlook.MailItem).SentOn
			Else
				Return DateTime.MinValue
			End If
		End Get
	End Property

	''' <summary>
	''' Gets the mail sender name.
	''' </summary>
	Public ReadOnly Property SenderName() As String
		Get
			If String.IsNullOrEmpty(_SenderName) Then
				_SenderName = GetEmailStringProperty("SenderName")
			End If
			Return _SenderName
		End Get
	End Property

	''' <summary>
	''' Gets the mail recipients as Outlook.Recipients collection.
	''' </summary>
	Public ReadOnly Property Recipients() As Outlook.Recipients
		Get

			' Both conditions are needed: after a failed lookup _Recipients stays Nothing, and the
			' flag stops a fresh reflection call on each access.
			If _Recipients Is Nothing AndAlso Not _TriedToLoadRecipients Then
				Dim value As Object = GetEmailProperty("Recipients")
				If value IsNot Nothing AndAlso TypeOf value Is Outlook.Recipients Then
					_Recipients = DirectCast(value, Outlook.Recipients)
				Else
					_Recipients = Nothing
				End If
				' Set whether or not a collection was found.
				_TriedToLoadRecipients = True
			End If

			Return _Recipients
		End Get
	End Property

	''' <summary>
	''' Gets or sets the mail recipients.
	''' </summary>
	Public Property RecipientsList() As List(Of Common.OutlookRecipient)
		Get
			' Built once per instance and cached; assigning through the setter replaces the cache,
			' so the getter then returns that list instead of reading Outlook.
			If _RecipientsList Is Nothing Then
				_RecipientsList = New List(Of Common.OutlookRecipient)
				If Email IsNot Nothing Then
					Dim outlookApplication As Outlook.Application = Email.Application
					Dim outlookRecipients As Outlook.Recipients = Nothing
					Dim newMail As Outlook.MailItem = Nothing
					' Read directly instead of through Recipients so this COM reference is owned
					' and released locally, leaving the cached _Recipients untouched.
					Dim value As Object = GetEmailProperty("Recipients")
					If value IsNot Nothing AndAlso TypeOf value Is Outlook.Recipients Then
						outlookRecipients = DirectCast(value, Outlook.Recipients)
					End If

					If outlookApplication IsNot Nothing AndAlso outlookRecipients IsNot Nothing AndAlso outlookRecipients.Count > 0 Then
						newMail = outlookApplication.CreateItem(OlItemType.olMailItem)
						' Outlook collections are 1-based, so the loop runs from 1 to Count
						' inclusive.
						For i As Integer = 1 To outlookRecipients.Count
							Dim recipient As Outlook.Recipient = outlookRecipients.Item(i)
							Dim recipientEMailAddress As String = ""
							Try

								' Addresses starting with "/o=" (compared lowercased) are Exchange
								' addresses and are resolved to SMTP; an empty address falls back
								' to the AddressEntry; anything else is used as is.
								If Not String.IsNullOrEmpty(recipient.Address) AndAlso recipient.Address.ToLower().StartsWith("/o=") Then
									recipientEMailAddress = GetLdapEmailAddress(outlookApplication, recipient.Address, True)
								ElseIf String.IsNullOrEmpty(recipient.Address) Then

									Dim addressEntry As Outlook.AddressEntry = recipient.AddressEntry
									If addressEntry Is Nothing OrElse String.IsNullOrEmpty(addressEntry.Address) Then
										recipientEMailAddress = ""
									ElseIf addressEntry.Address.ToLower().StartsWith("/o=") Then
										recipientEMailAddress = GetLdapEmailAddress(outlookApplication, addressEntry.Address, True)
									Else
										recipientEMailAddress = addressEntry.Address
									End If
									If addressEntry IsNot Nothing Then Marshal.ReleaseComObject(addressEntry)
								Else
									recipientEMailAddress = recipient.Address
								End If
								' If a step above throws, the catch leaves recipientEMailAddress
								' at its last value (empty unless already assigned) and the
								' recipient is still added below.
								recipientEMailAddress = recipientEMailAddress.Trim()
							Catch generatedExceptionName As Exception
							End Try

							' The raw recipient.Address is kept next to the resolved address,
							' together with the name and the recipient type.
							_RecipientsList.Add(New Common.OutlookRecipient(recipient.Name, recipient.Address, recipientEMailAddress, recipient.Type))
							If recipient IsNot Nothing Then Marshal.ReleaseComObject(recipient)
						Next
					End If

                       If newMail IsNot Nothing Then Marshal.ReleaseComObject(newMail)
                       If outlookRecipients IsNot Nothing Then Marshal.ReleaseComObject(outlookRecipients)
                       ' When the cast succeeded, value and outlookRecipients are the same object,
                       ' already released on the line before, so value is released only when they
                       ' differ.
                       If value IsNot Nothing AndAlso value IsNot outlookRecipients Then Marshal.ReleaseComObject(value)
                       If outlookApplication IsNot Nothing Then Marshal.ReleaseComObject(outlookApplication)

                       newMail = Nothing
                   End If
			End If

			Return _RecipientsList
		End Get
		Set
			_RecipientsList = Value
		End Set
	End Property

	''' <summary>
	''' Gets the email receive time.
	''' </summary>
	Public ReadOnly Property ReceivedTime() As DateTime
		Get
			If TypeOf Email Is Outlook.MailItem Then
				Return DirectCast(Email, Outlook.MailItem).ReceivedTime
			Else
				Return DateTime.MinValue
			End If
		End Get
	End Property

	''' <summary>
	''' Function to generate an email key for checking before storing if this email is already in the GartaNia system.
	''' </summary>
	Public ReadOnly Property EmailKey() As GartaNiaObjectList(Of String)
		Get

			' Starts empty so every failure path returns an empty list instead of Nothing.
			Dim Keys As New GartaNiaObjectList(Of String)

			Try

				If Email IsNot Nothing AndAlso TypeOf Email Is Outlook.MailItem Then

					Dim outlookApplication As Outlook.Application = Email.Application

                       Try
                           ' Mail items use the local key builder, which reads SenderEmailAddress,
                           ' Recipients, Subject and SentOn.
                           Keys = GetEmailKey(outlookApplication)
                       Catch ex As Exception
                           MyApplication.Track("SimpleOutlookMail -> Unable to get email key: " & ex.ToString)
                       End Try

                       Marshal.ReleaseComObject(outlookApplication)

				ElseIf Email IsNot Nothing AndAlso TypeOf Email Is Outlook.ReportItem Then

					Dim outlookApplication As Outlook.Application = Email.Application

                       Try
                           ' Report items go to OutlookMail.GetEmailKey with an empty sender, the
                           ' resolved RecipientsList, the subject, and the creation time in UTC in
                           ' place of a sent time.
                           Keys = OutlookMail.GetEmailKey(outlookApplication, String.Empty, False, RecipientsList, Email.Subject, Email.CreationTime.ToUniversalTime)
                           ' Reads the first two keys; if fewer come back, the index error lands
                           ' in the catch below and Keys keeps the list already returned.
                           MyApplication.Track($"SimpleOutlookMail -> KeyNewStyle = {Keys.Item(0)}, KeyOldStyle = {Keys.Item(1)}")
                       Catch ex As Exception
                           MyApplication.Track("SimpleOutlookMail -> Unable to get email key: " & ex.ToString)
                       End Try

                       Marshal.ReleaseComObject(outlookApplication)
                   Else

                       ' Any other item type, or no item, leaves Keys empty.
                       MyApplication.Track("SimpleOutlookMail -> Unable to get email key: no email or wrong type")

                   End If

                   Return Keys

               Catch ex2 As Exception

				MyApplication.Track("SimpleOutlookMail -> EmailKey - exception: " & ex2.ToString)

			End Try

			Return Keys

		End Get
       End Property

#End Region


#Region "Functions"


       ''' <summary>
       ''' Each test overwrites result, so if an item matched several checks the last one would win;
       ''' no match leaves Unknown.
       ''' </summary>
       Public Function GetItemKind(item As Object) As OutlookItemKind
           Dim result As OutlookItemKind = OutlookItemKind.Unknown

           If TypeOf item Is Outlook.MailItem Then result = OutlookItemKind.Mail
           If TypeOf item Is Outlook.AppointmentItem Then result = OutlookItemKind.Appointment
           If TypeOf item Is Outlook.MeetingItem Then result = OutlookItemKind.Meeting
           If TypeOf item Is Outlook.TaskItem Then result = OutlookItemKind.Task
           If TypeOf item Is Outlook.PostItem Then result = OutlookItemKind.Post
           If TypeOf item Is Outlook.ReportItem Then result = OutlookItemKind.Report

           Return result
       End Function

#Region "Ldap addresses"

       ''' <summary>
       ''' Resolves an Exchange address to SMTP by letting Outlook resolve it as the To line of a
       ''' new, unsent mail item and reading the first recipient's address entry.
       ''' </summary>
       Public Function GetSMTPAddress(outlookApplication As Outlook.Application, ExchangeMailAddress As String) As String

           Dim SMTPAddress As String
           Dim mailItem As Outlook.MailItem
           Dim Recipients As Outlook.Recipients
           Dim Recipient As Outlook.Recipient
           Dim AddressEntry As Outlook.AddressEntry
           Dim ExchangeUser As Object

           Try

               mailItem = outlookApplication.CreateItem(OlItemType.olMailItem)
               mailItem.To = ExchangeMailAddress
               Recipients = mailItem.Recipients
               Recipients.ResolveAll()

               Recipient = Recipients(1)
               AddressEntry = Recipient.AddressEntry

               ' Called late-bound because ExchangeUser is Object; when it gives Nothing, the
               ' entry's own Address is used instead.
               ExchangeUser = AddressEntry.GetExchangeUser

               If ExchangeUser IsNot Nothing Then
                   SMTPAddress = ExchangeUser.PrimarySmtpAddress
               Else
                   SMTPAddress = AddressEntry.Address
               End If

           Catch ex As Exception

               GartaNia.Fundamentals.Model.Log.LogException.LogFromOutlook(Engine.Provider, ex.ToString, True)

               ' COM failures become an empty string after being logged; any other exception is
               ' logged and rethrown to the caller.
               If TypeOf ex Is System.Runtime.InteropServices.COMException Then
                   SMTPAddress = ""
               Else
                   Throw
               End If

           Finally

               ' Releases each COM object obtained above, in reverse order of acquisition, whether
               ' or not resolution succeeded.
               If ExchangeUser IsNot Nothing Then Marshal.ReleaseComObject(ExchangeUser)
               ExchangeUser = Nothing

               If AddressEntry IsNot Nothing Then Marshal.ReleaseComObject(AddressEntry)
               AddressEntry = Nothing

               If Recipient IsNot Nothing Then Marshal.ReleaseComObject(Recipient)
               Recipient = Nothing

               Marshal.ReleaseComObject(Recipients)
               Recipients = Nothing

               Marshal.ReleaseComObject(mailItem)
               mailItem = Nothing

           End Try

           Return SMTPAddress

       End Function

       ''' <summary>
       ''' Returns "" for empty input; a first failure of GetSMTPAddress triggers one retry, and a
       ''' second failure also gives "", so resolution errors yield an empty string.
       ''' </summary>
       Private Function GetLdapEmailAddress(outlookApplication As Outlook.Application, ldapFilter As String, checkWithLDAP As Boolean) As String

           If String.IsNullOrEmpty(ldapFilter) Then
               Return ""
           End If

           Dim emailAddress As String = ""
           Try
               emailAddress = GetSMTPAddress(outlookApplication, ldapFilter)
           Catch ex As Exception
               Try
                   emailAddress = GetSMTPAddress(outlookApplication, ldapFilter)
               Catch ex2 As Exception
                   emailAddress = ""
               End Try
           End Try
           Return emailAddress
       End Function

       ''' <summary>
       ''' Key layout is "sender;recipient1,recipient2,;subject;" followed by the time as an OLE
       ''' Automation date, e.g. sender a@x, recipients b@x and c@x, subject Hi give
       ''' "a@x;b@x,c@x,;Hi;" plus the date.
       ''' </summary>
       Private Function GetEmailKey(outlookApplication As Outlook.Application) As GartaNiaObjectList(Of String)

           Dim listReturn As New GartaNiaObjectList(Of String)

           'Loop through recepients.
           'Generate key with 5 minuteprecission format in add and never key

           Dim checkWithLDAP As Boolean = True
           Dim mailAddresses As String = String.Empty


           Dim senderAddress As String = ""
           ' An Exchange sender address is resolved to SMTP; otherwise the stored address is used
           ' unchanged.
           If Not String.IsNullOrEmpty(SenderEmailAddress) AndAlso SenderEmailAddress.ToLower.StartsWith("/o=") Then
               senderAddress = GetLdapEmailAddress(outlookApplication, SenderEmailAddress, checkWithLDAP)
           Else
               senderAddress = SenderEmailAddress
           End If

           ' With no usable sender address, the current Outlook user's address is resolved and
           ' used instead.
           If String.IsNullOrEmpty(senderAddress) Then
               senderAddress = GetLdapEmailAddress(outlookApplication, outlookApplication.Session.CurrentUser.Address, checkWithLDAP)
           End If

           If String.IsNullOrEmpty(senderAddress) AndAlso Not IsSent Then
               senderAddress = String.Empty
           End If

           mailAddresses = mailAddresses & senderAddress.Trim & ";"

           ' Uses the cached collection; the Finally below releases it and clears the cache so a
           ' later Recipients call loads it afresh.
           Dim Recipients As Outlook.Recipients = Me.Recipients

           If Recipients IsNot Nothing Then
               Try
                   For indexRecipient As Integer = 1 To Recipients.Count
                       Dim recipient As Outlook.Recipient = Recipients.Item(indexRecipient)

                       If recipient IsNot Nothing Then
                           ' BCC recipients are left out of the key.
                           If recipient.Type = OlMailRecipientType.olBCC Then
                               Continue For
                           End If

                           Dim recipientEMailAddress As String = ""

                           If Not String.IsNullOrEmpty(recipient.Address) AndAlso recipient.Address.ToLower.StartsWith("/o=") Then
                               recipientEMailAddress = GetLdapEmailAddress(outlookApplication, recipient.Address, checkWithLDAP)
                           ElseIf String.IsNullOrEmpty(recipient.Address) Then

                               Dim addressEntry As Outlook.AddressEntry = recipient.AddressEntry
                               If addressEntry Is Nothing OrElse String.IsNullOrEmpty(addressEntry.Address) Then
                                   recipientEMailAddress = ""
                               ElseIf addressEntry.Address.ToLower.StartsWith("/o=") Then
                                   recipientEMailAddress = GetLdapEmailAddress(outlookApplication, addressEntry.Address, checkWithLDAP)
                               Else
                                   recipientEMailAddress = addressEntry.Address
                               End If
                               If addressEntry IsNot Nothing Then Marshal.ReleaseComObject(addressEntry)

                           Else
                               recipientEMailAddress = recipient.Address
                           End If

                           recipientEMailAddress = recipientEMailAddress.Trim
                           ' Each recipient address is followed by a comma, so the list ends with
                           ' a trailing comma even for a single recipient.
                           mailAddresses = mailAddresses & recipientEMailAddress & ","
                       End If

                       If recipient IsNot Nothing Then Marshal.ReleaseComObject(recipient)
                   Next
               Finally
                   Marshal.ReleaseComObject(Recipients)
                   _Recipients = Nothing
                   _TriedToLoadRecipients = False
               End Try
           End If

           mailAddresses &= ";"
           mailAddresses = mailAddresses & Me.Subject & ";"

           ' SentOn is converted to UTC so the key does not depend on the local time zone.
           Dim dt As Date = (Me.SentOn).ToUniversalTime
           ' First key time: the sent time truncated to whole seconds.
           Dim date1 As New DateTime(dt.Year, dt.Month, dt.Day, dt.Hour, dt.Minute, dt.Second, 0, DateTimeKind.Utc)

           ' Minutes are rounded up to a multiple of five, e.g. 7 becomes 10 and 57 becomes 60; a
           ' result of 60 wraps to 0 and increments date2hour.
           Dim date2minute As Integer = RoundToN(dt.Minute, 5)
           Dim date2hour As Integer = dt.Hour
           If date2minute >= 60 Then
               date2hour += 1
               date2minute = 0
           End If

           ' Second key time keeps the date and dt.Hour with the rounded minute and zero seconds,
           ' so 10:07:42 gives 10:10:00; mails with otherwise equal fields sent within the same
           ' five-minute step share this key.
           Dim date2 As New DateTime(dt.Year, dt.Month, dt.Day, dt.Hour, date2minute, 0, 0, DateTimeKind.Utc)

           ' The culture's decimal comma is replaced by a period so the key text matches across
           ' regional settings; the first entry uses the exact time, the second the rounded time.
           listReturn.Add(mailAddresses & (date1.ToOADate).ToString.Replace(",", ".").ToLower)
           listReturn.Add(mailAddresses & (date2.ToOADate).ToString.Replace(",", ".").ToLower)

           Return listReturn

       End Function

#End Region

	Private Function RoundToN(value As Integer, n As Integer) As Integer
		' The / operator divides in floating point, so Math.Ceiling rounds any remainder up: 0
		' stays 0, and 1 to 5 all give 5.
		Return CInt(Math.Ceiling(value / n) * n)
	End Function

#End Region

#Region "Dispose"
       ''' <summary>
       ''' ClearMemory runs at most once; its exceptions are ignored and the instance is marked
       ''' disposed either way.
       ''' </summary>
       Protected Overridable Sub Dispose(disposing As Boolean)
           If Not Me.disposedValue Then
               Try
                   ClearMemory()
               Catch generatedExceptionName As Exception
               End Try
           End If
           Me.disposedValue = True
       End Sub

       Protected Overridable Sub ClearMemory()
           If Email IsNot Nothing Then
               ' Releases the wrapped Outlook item; clearing Email afterwards makes later reads
               ' through GetEmailProperty return Nothing.
               Marshal.ReleaseComObject(Email)
               Email = Nothing
           End If

       End Sub

	' This code added by Visual Basic to correctly implement the disposable pattern.
	Public Sub Dispose() Implements IDisposable.Dispose
		' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
		Dispose(True)
		GC.SuppressFinalize(Me)
	End Sub
#End Region


End Class
