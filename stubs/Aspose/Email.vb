' Stand-in for Aspose.Email (the e-mail library): MailMessage load/save, addresses, attachments,
' load and save options and MapiMessage as the GartaNia parts call them. .eml/.mht messages are read
' and written by MimeKit; Outlook .msg files are read by MsgReader and turned into MIME messages.
' Saving as MHTML writes a multipart/related HTML view of the message (with the header block if asked).

Namespace Aspose.Email

    Public Class License
        Public Sub SetLicense(licenseName As String)
            LicenseCheck.Refuse("Aspose.Email", licenseName)
        End Sub
    End Class

    Public Class MailAddress
        Public ReadOnly Property DisplayName As String
        Public ReadOnly Property Address As String

        Friend Sub New(displayName As String, address As String)
            Me.DisplayName = If(displayName, String.Empty)
            Me.Address = If(address, String.Empty)
        End Sub

        Public Shared Widening Operator CType(address As MailAddress) As MailAddressCollection
            Dim list As New MailAddressCollection()
            If address IsNot Nothing Then list.Add(address)
            Return list
        End Operator

        Public Overrides Function ToString() As String
            Return If(String.IsNullOrEmpty(DisplayName), Address, String.Format("{0} <{1}>", DisplayName, Address))
        End Function
    End Class

    Public Class MailAddressCollection
        Inherits List(Of MailAddress)
    End Class

    Public Class Attachment
        Public ReadOnly Property Name As String
        Public ReadOnly Property ContentType As Net.Mime.ContentType
        Friend ReadOnly Data As Byte()

        Friend Sub New(name As String, mediaType As String, data As Byte())
            Me.Name = If(name, String.Empty)
            Try
                ContentType = New Net.Mime.ContentType(If(String.IsNullOrEmpty(mediaType), "application/octet-stream", mediaType))
            Catch ex As FormatException
                ContentType = New Net.Mime.ContentType("application/octet-stream")
            End Try
            Me.Data = data
        End Sub

        Public Sub Save(fileName As String)
            File.WriteAllBytes(fileName, Data)
        End Sub
    End Class

    Public Class AttachmentCollection
        Inherits List(Of Attachment)
    End Class

    Public MustInherit Class LoadOptions
        Public Property PreferredTextEncoding As Encoding
    End Class

    Public Class MsgLoadOptions
        Inherits LoadOptions
    End Class

    Public Class EmlLoadOptions
        Inherits LoadOptions
    End Class

    Public Class MhtmlLoadOptions
        Inherits LoadOptions
    End Class

    <Flags>
    Public Enum MhtFormatOptions
        None = 0
        WriteHeader = 1
        MoveStyles = 2
        DropCSS = 4
        WrapInMhtCompliantHtml = 8
        [Default] = WriteHeader
    End Enum

    Public MustInherit Class SaveOptions
        Public Shared ReadOnly Property DefaultEml As SaveOptions = New EmlSaveOptions()
        Public Shared ReadOnly Property DefaultMhtml As SaveOptions = New MhtSaveOptions() With {.MhtFormatOptions = MhtFormatOptions.Default}
    End Class

    Friend Class EmlSaveOptions
        Inherits SaveOptions
    End Class

    Public Class MhtSaveOptions
        Inherits SaveOptions
        Public Property MhtFormatOptions As MhtFormatOptions = MhtFormatOptions.None
    End Class

    Public Class MailMessage
        Implements IDisposable

        Friend ReadOnly Mime As MimeKit.MimeMessage
        Public Property TimeZoneOffset As TimeSpan

        Private Sub New(mime As MimeKit.MimeMessage)
            Me.Mime = mime
        End Sub

        Public Shared Function Load(fileName As String) As MailMessage
            Return Load(fileName, Nothing)
        End Function

        Public Shared Function Load(fileName As String, options As LoadOptions) As MailMessage
            Using fs As New FileStream(fileName, FileMode.Open, FileAccess.Read)
                Return Load(fs, options)
            End Using
        End Function

        Public Shared Function Load(stream As Stream) As MailMessage
            Return Load(stream, Nothing)
        End Function

        ''' <summary>An Outlook .msg (compound file) goes through MsgReader, anything else through MimeKit.</summary>
        Public Shared Function Load(stream As Stream, options As LoadOptions) As MailMessage
            Dim bytes = PlainRender.ReadAll(stream)
            If bytes.Length >= 4 AndAlso bytes(0) = &HD0 AndAlso bytes(1) = &HCF AndAlso bytes(2) = &H11 AndAlso bytes(3) = &HE0 Then
                Return New MailMessage(MsgToMime(bytes))
            End If
            Dim parser As New MimeKit.ParserOptions()
            If options IsNot Nothing AndAlso options.PreferredTextEncoding IsNot Nothing Then parser.CharsetEncoding = options.PreferredTextEncoding
            Return New MailMessage(MimeKit.MimeMessage.Load(parser, New MemoryStream(bytes)))
        End Function

        Private Shared Function MsgToMime(bytes As Byte()) As MimeKit.MimeMessage
            Using msg As New MsgReader.Outlook.Storage.Message(New MemoryStream(bytes), FileAccess.Read, False)
                Dim mime As New MimeKit.MimeMessage()
                If msg.Sender IsNot Nothing Then mime.From.Add(New MimeKit.MailboxAddress(msg.Sender.DisplayName, If(msg.Sender.Email, String.Empty)))
                For Each r In msg.Recipients
                    Dim box As New MimeKit.MailboxAddress(r.DisplayName, If(r.Email, String.Empty))
                    Select Case r.Type
                        Case MsgReader.Outlook.RecipientType.Cc : mime.Cc.Add(box)
                        Case MsgReader.Outlook.RecipientType.Bcc : mime.Bcc.Add(box)
                        Case Else : mime.To.Add(box)
                    End Select
                Next
                mime.Subject = If(msg.Subject, String.Empty)
                Dim sent = If(msg.SentOn, msg.ReceivedOn)
                If sent.HasValue Then mime.Date = sent.Value
                Dim builder As New MimeKit.BodyBuilder() With {.TextBody = msg.BodyText, .HtmlBody = msg.BodyHtml}
                For Each item In msg.Attachments
                    Dim a = TryCast(item, MsgReader.Outlook.Storage.Attachment)
                    If a IsNot Nothing AndAlso a.Data IsNot Nothing Then
                        builder.Attachments.Add(If(a.FileName, "attachment"), a.Data, MimeKit.ContentType.Parse(If(String.IsNullOrEmpty(a.MimeType), "application/octet-stream", a.MimeType)))
                    End If
                Next
                mime.Body = builder.ToMessageBody()
                Return mime
            End Using
        End Function

        Public ReadOnly Property Subject As String
            Get
                Return If(Mime.Subject, String.Empty)
            End Get
        End Property

        ''' <summary>The sent date in UTC; DateTime.MinValue when the message has none.</summary>
        Public ReadOnly Property [Date] As DateTime
            Get
                If Mime.Headers.Contains(MimeKit.HeaderId.Date) Then Return Mime.Date.UtcDateTime
                Return DateTime.MinValue
            End Get
        End Property

        Public ReadOnly Property From As MailAddress
            Get
                Dim box = Mime.From.Mailboxes.FirstOrDefault()
                Return If(box Is Nothing, New MailAddress(String.Empty, String.Empty), New MailAddress(box.Name, box.Address))
            End Get
        End Property

        Public ReadOnly Property [To] As MailAddressCollection
            Get
                Return Addresses(Mime.To)
            End Get
        End Property

        Public ReadOnly Property CC As MailAddressCollection
            Get
                Return Addresses(Mime.Cc)
            End Get
        End Property

        Public ReadOnly Property Bcc As MailAddressCollection
            Get
                Return Addresses(Mime.Bcc)
            End Get
        End Property

        Private Shared Function Addresses(list As MimeKit.InternetAddressList) As MailAddressCollection
            Dim result As New MailAddressCollection()
            For Each box In list.Mailboxes
                result.Add(New MailAddress(box.Name, box.Address))
            Next
            Return result
        End Function

        Public ReadOnly Property Attachments As AttachmentCollection
            Get
                Dim result As New AttachmentCollection()
                For Each entity In Mime.Attachments
                    Using ms As New MemoryStream()
                        Dim part = TryCast(entity, MimeKit.MimePart)
                        If part IsNot Nothing Then
                            part.Content?.DecodeTo(ms)
                            result.Add(New Attachment(part.FileName, part.ContentType.MimeType, ms.ToArray()))
                        ElseIf TypeOf entity Is MimeKit.MessagePart Then
                            Dim inner = DirectCast(entity, MimeKit.MessagePart).Message
                            inner.WriteTo(ms)
                            Dim name = If(entity.ContentDisposition?.FileName, If(inner.Subject, "message") & ".eml")
                            result.Add(New Attachment(name, "message/rfc822", ms.ToArray()))
                        End If
                    End Using
                Next
                Return result
            End Get
        End Property

        Public Sub Save(fileName As String, options As SaveOptions)
            Using fs As New FileStream(fileName, FileMode.Create, FileAccess.Write)
                Save(fs, options)
            End Using
        End Sub

        Public Sub Save(stream As Stream, options As SaveOptions)
            Dim mht = TryCast(options, MhtSaveOptions)
            If mht Is Nothing Then
                Mime.WriteTo(stream)
            Else
                ToMhtml((mht.MhtFormatOptions And MhtFormatOptions.WriteHeader) <> 0).WriteTo(stream)
            End If
        End Sub

        ''' <summary>An MHTML page of the message: the header block (when asked) above the body.</summary>
        Private Function ToMhtml(writeHeader As Boolean) As MimeKit.MimeMessage
            Dim html As New StringBuilder("<!DOCTYPE html><html><head><meta charset=""utf-8""></head><body>")
            If writeHeader Then
                Dim sent = If([Date] = DateTime.MinValue, String.Empty, ([Date] + TimeZoneOffset).ToString("dd-MM-yyyy HH:mm"))
                html.Append("<table>")
                For Each row In {Tuple.Create("From", From.ToString()), Tuple.Create("Sent", sent),
                                 Tuple.Create("To", String.Join("; ", [To].Select(Function(a) a.ToString()))),
                                 Tuple.Create("Cc", String.Join("; ", CC.Select(Function(a) a.ToString()))),
                                 Tuple.Create("Subject", Subject),
                                 Tuple.Create("Attachments", String.Join("; ", Attachments.Select(Function(a) a.Name)))}
                    If row.Item2.Length = 0 AndAlso row.Item1 <> "Subject" Then Continue For
                    html.AppendFormat("<tr><td><b>{0}:</b></td><td>{1}</td></tr>", row.Item1, Net.WebUtility.HtmlEncode(row.Item2))
                Next
                html.Append("</table><hr/>")
            End If
            If Not String.IsNullOrEmpty(Mime.HtmlBody) Then
                Dim body = RegularExpressions.Regex.Match(Mime.HtmlBody, "(?is)<body[^>]*>(.*)</body>")
                html.Append(If(body.Success, body.Groups(1).Value, Mime.HtmlBody))
            Else
                html.Append("<pre>").Append(Net.WebUtility.HtmlEncode(If(Mime.TextBody, String.Empty))).Append("</pre>")
            End If
            html.Append("</body></html>")
            Dim page As New MimeKit.TextPart("html") With {.Text = html.ToString()}
            Dim related As New MimeKit.Multipart("related")
            related.Add(page)
            Dim result As New MimeKit.MimeMessage()
            result.Subject = Subject
            If Mime.Headers.Contains(MimeKit.HeaderId.Date) Then result.Date = Mime.Date
            result.Body = related
            Return result
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace

Namespace Aspose.Email.Mapi

    Public Class MapiNamedProperty
        Public ReadOnly Property Oom As String
        Private ReadOnly _Value As String
        Friend Sub New(oom As String, value As String)
            Me.Oom = oom
            _Value = value
        End Sub
        Public Function GetString() As String
            Return _Value
        End Function
    End Class

    ''' <summary>An Outlook .msg read by MsgReader. MsgReader gives no named properties, so that collection stays empty.</summary>
    Public Class MapiMessage
        Implements IDisposable
        Public ReadOnly Property NamedProperties As New Dictionary(Of Long, MapiNamedProperty)

        Private Sub New()
        End Sub

        ''' <summary>Opens the file as an Outlook message, so that a file that is none fails here.</summary>
        Public Shared Function Load(fileName As String) As MapiMessage
            Using msg As New MsgReader.Outlook.Storage.Message(fileName, FileAccess.Read)
                Return New MapiMessage()
            End Using
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
