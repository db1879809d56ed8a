Imports System.IO
Imports System.Globalization
Imports Aspose.Email
Imports Aspose.Email.Mapi

Public Class EmailPropertiesManager
    ''' <summary>
    ''' Converts an email MailAddressCollection to string.
    ''' </summary>
    ''' <param name="collection">The mail address collection.</param>
    ''' <param name="msgFilePath">Path to the MSG file.</param>
    ''' <param name="includeName">Whether to include mail address display name.</param>
    ''' <param name="outlookEmailAddressAdd">Whether to return Outlook type email addresses (Test User(testuser@testmail.com))</param>
    Public Shared Function MailAddressCollectionToString(collection As MailAddressCollection, Optional msgFilePath As String = "", Optional includeName As Boolean = True, Optional outlookEmailAddressAdd As Boolean = True) As String
        Dim result As String = ""
        For Each mailAddress As MailAddress In collection
            Dim address As String = mailAddress.Address

            ' An address left empty is filled from the InetAcctName named property of the MSG
            ' file. The file is loaded again for each empty address, and every empty address
            ' gets the same value.
            If String.IsNullOrEmpty(address) AndAlso msgFilePath <> "" Then
                Using message As MapiMessage = MapiMessage.Load(msgFilePath)
                For Each namedPropertyVal As MapiNamedProperty In message.NamedProperties.Values
                    If namedPropertyVal.Oom = "InetAcctName" Then
                        address = namedPropertyVal.GetString()
                        Exit For
                    End If
                Next
                End Using
            End If

            ' Name and address give "Name (addr); ", name only gives "Name; ", and address
            ' only gives "addr,". With both flags off the result is empty.
            If includeName Then
                If outlookEmailAddressAdd Then
                    result += String.Format("{0} ({1}); ", mailAddress.DisplayName, address)
                Else
                    result += String.Format("{0}; ", mailAddress.DisplayName)
                End If
            Else
                If outlookEmailAddressAdd Then
                    result += String.Format("{0},", address)
                End If
            End If
        Next

        ' Only the trailing "; " is removed. The address-only form keeps its final comma, e.g.
        ' "a@x,b@y,".
        Return result.TrimEnd().TrimEnd(";"c)
    End Function

    ''' <summary>
    ''' Returns information about the current e-mail.
    ''' </summary>
    ''' <param name="documentPath">The document path.</param>
    ''' <param name="documentBytes">The e-mail bytes.</param>
    ''' <param name="emailSubject">The e-mail subject.</param>
    ''' <param name="emailSender">The e-mail sender.</param>
    ''' <param name="emailRecipient">The e-mail recipient.</param>
    ''' <param name="emailCc">The e-mail copy line.</param>
    ''' <param name="emailBcc">The e-mail blind copy line.</param>
    ''' <param name="emailSentDate">The e-mail sent date.</param>
    ''' <param name="documentStore">The document store.</param>
    ''' <param name="hasAttachment">Whether the e-mail has attachments.</param>
    ''' <param name="attachments">The e-mail attachments.</param>
    ''' <param name="emailKey">The additional e-mail properties that are used to identify the same e-mails in different e-mail accounts.</param>
    Public Shared Sub GetEmailProperties(ByVal documentPath As String, ByVal documentBytes As Byte(), ByRef emailSubject As String, ByRef emailSender As String,
            ByRef emailRecipient As String, ByRef emailCc As String, ByRef emailBcc As String, ByRef emailSentDate As String,
            ByVal documentStore As Gartania.Fundamentals.Model.DocumentStore, ByRef hasAttachment As Boolean, ByRef attachments As AttachmentCollection, ByRef emailKey As String)
        ' Any failure, including Nothing bytes or an unreadable message, is swallowed and
        ' leaves the ByRef outputs with the caller's values.
        Try
            Dim ext As String = String.Empty
            Dim documentEmail As MailMessage

            If Not String.IsNullOrEmpty(documentPath) Then
                ext = Path.GetExtension(documentPath).ToLowerInvariant()
            End If

            'Save and dispose stream so that file is not used
            Using str As New IO.MemoryStream(documentBytes)

                ' The extension chooses the loader. MSG and EML use the system default
                ' encoding as the preferred text encoding, and anything else uses the
                ' library's default loading.
                If ext = ".msg" Then
                    Dim alo As New MsgLoadOptions()
                    alo.PreferredTextEncoding = System.Text.Encoding.Default
                    documentEmail = MailMessage.Load(str, alo)
                ElseIf ext = ".eml" Then
                    Dim alo As New EmlLoadOptions()
                    alo.PreferredTextEncoding = System.Text.Encoding.Default
                    documentEmail = MailMessage.Load(str, alo)
                Else
                    documentEmail = MailMessage.Load(str)
                End If

            End Using

            If documentEmail IsNot Nothing Then
                emailSubject = documentEmail.Subject
                emailSender = MailAddressCollectionToString(documentEmail.From, documentPath)
                emailRecipient = MailAddressCollectionToString(documentEmail.To)
                emailCc = MailAddressCollectionToString(documentEmail.CC)
                emailBcc = MailAddressCollectionToString(documentEmail.Bcc)
                ' The sent time is stored in UTC as an OLE Automation number, whole days plus
                ' a day fraction, so 0.5 is 12 hours. It uses invariant culture so the decimal
                ' point never depends on locale.
                emailSentDate = documentEmail.Date.ToUniversalTime.ToOADate.ToString(CultureInfo.InvariantCulture)
                hasAttachment = documentEmail.Attachments.Count > 0
                attachments = documentEmail.Attachments

                emailKey = GetEmailKey(documentEmail, documentPath)

                documentEmail = Nothing
            End If
        Catch exDirnotFound As DirectoryNotFoundException
        Catch ex As Exception
        End Try
    End Sub

    Private Shared Function GetEmailKey(email As MailMessage, documentPath As String) As String
        Dim key As String = String.Empty
        Try

            Dim sender As String
            sender = MailAddressCollectionToString(email.From, documentPath, False, True)

            key &= sender.Trim()
            key = String.Concat(key.Trim(CChar(",")), ";")
            Dim recipientList As String = MailAddressCollectionToString(email.To, "", False, True)
            Dim cc As String = MailAddressCollectionToString(email.CC, "", False, True)

            key &= recipientList

            key &= cc & ";"
            key &= email.Subject & ";"
            ' Dropping milliseconds lets copies whose times differ by less than a second
            ' produce the same key.
            Dim aa As Date = email.Date.ToUniversalTime
            Dim dt As DateTime = New DateTime(aa.Year, aa.Month, aa.Day,
                                              aa.Hour, aa.Minute, aa.Second, 0, DateTimeKind.Utc)
            ' ToString uses the current culture, so a decimal comma is turned into a dot to
            ' give the same key on every machine.
            key &= dt.ToOADate().ToString().Replace(",", ".")

            If Not String.IsNullOrEmpty(key) Then
                key = key.ToLower()
            End If

        Catch ex As Exception
        End Try

        Return key

    End Function

    ''' <summary>
    ''' Rounds up to the next multiple of n, e.g. 23 and 10 give 30, and -23 and 10 give -20.
    ''' When n is 0 the result is NaN and CInt throws.
    ''' </summary>
    Private Shared Function RoundToN(value As Integer, n As Integer) As Integer
        Return CInt(Math.Ceiling(value / n) * n)
    End Function

End Class
