' Wraps one Outlook item (mail, appointment, meeting, task, post or report) that is held as a
' late-bound COM object, and derives from it the sender, recipients, dates, attachments and lookup
' keys the add-in stores. Most properties read the item once through the base class's
' GetEmailProperty/GetEmailStringProperty helpers and cache the value in a backing field, so later
' reads do not go back to COM. SaveMail is the main consumer: it reads these cached properties and
' fills DisplayName, EmailAddress, From, ToFrom and SentReceivedDate from the sender's or the
' recipients' point of view. Exchange-style "/o=" addresses are turned into SMTP addresses through
' GetSMTPAddress, which needs a scratch mail item and keeps a process-wide cache. COM objects
' obtained along the way are released with Marshal.ReleaseComObject as soon as their data has been
' copied.
Imports System.Net.Mail
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.Xml
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports GartaNia.Functions.File
Imports GartaNia.Functions.ZipForge
Imports Gartania.StringHelperFunctions.ExtensionHelper
Imports GartaNia.Client.Common
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Log

Partial Public Class OutlookMail
    Inherits Common.ImportOutlookMessages.Mail
    ''' <summary>
    ''' The item is handed unchanged to the base class, which exposes it as Email; the flag is only
    ''' stored here.
    ''' </summary>
    Public Sub New(ByVal email As Object, ByVal isSentByAddIn As Boolean)
        MyBase.New(email)
        Me.IsSentByAddIn = isSentByAddIn
    End Sub
    ''' <summary>
    ''' Numbered values for where an item was opened from, carried by OpenedOrigin.
    ''' </summary>
    Public Enum [Origin]
        NewInspector = 1
        ExistingInspector = 2
        ExistingExplorer = 3
    End Enum
    ''' <summary>
    ''' Raised by GetFirstExternalRecipient and GetFirstInternalRecipient before they scan
    ''' Recipients, so a host can refresh the explorer view.
    ''' </summary>
    Public Event NeedRefreshOutlookExplorer()
    Public Event OnLdapException()
    Private Property IsSentByAddIn As Boolean
    Private Property CheckWithLDAP As Boolean
    Public Property OpenedOrigin As Origin

    Private Const UnicodeCharset As Integer = 65001
#Region "Properties over email element"
    ''' <summary>
    ''' Nullable so that "not computed yet" differs from any real kind; it is filled lazily by
    ''' ItemKind or forced by SetItemKind.
    ''' </summary>
    Private _ItemKind As Fundamentals.Enums.OutlookItemKind?

    ''' <summary>
    ''' GetItemKind runs only on the first read; after that the cached kind is returned, including
    ''' one set through SetItemKind.
    ''' </summary>
    Public Overrides ReadOnly Property ItemKind As GartaNia.Fundamentals.Enums.OutlookItemKind ' does  not support custom item kind
        Get
            If Not _ItemKind.HasValue Then
                _ItemKind = GetItemKind(Email)
            End If
            Return _ItemKind.Value
        End Get
    End Property
    ''' <summary>
    ''' Overrides the detected kind for every later read of ItemKind and of the properties that
    ''' branch on it (To, CC, BCC, Body, ItemKindName, IsEmpty, Send).
    ''' </summary>
    Public Overrides Sub SetItemKind(itemKind As Fundamentals.Enums.OutlookItemKind)
        _ItemKind = itemKind
    End Sub
    ''' <summary>
    ''' Maps the kind to a localized label that SaveMail uses as a last-resort DisplayName. Meeting
    ''' requests, all meeting responses and reports share the report label, and any unlisted kind
    ''' gives an empty string.
    ''' </summary>
    Public Overrides ReadOnly Property ItemKindName As String
        Get
            Dim outputText As String
            Select Case Me.ItemKind
                Case OutlookItemKind.E_Mail, OutlookItemKind.SentEmail
                    outputText = Label.GetLabel("@General_Mail")
                Case OutlookItemKind.Appointment
                    outputText = Label.GetLabel("@General_Appointment")
                Case OutlookItemKind.Meeting
                    outputText = Label.GetLabel("@General_Meeting")
                Case OutlookItemKind.Task
                    outputText = Label.GetLabel("@Task_Task")
                Case OutlookItemKind.Post
                    outputText = Label.GetLabel("@General_Post")
                Case OutlookItemKind.MeetingRequest, OutlookItemKind.MeetingResponsePositive, OutlookItemKind.MeetingResponseNegative, OutlookItemKind.MeetingResponseTentative, OutlookItemKind.Report
                    outputText = Label.GetLabel("@General_Report")
                Case Else
                    outputText = ""
            End Select
            Return outputText
        End Get
    End Property
    ''' <summary>
    ''' Only appointments can count as empty, and only when they have no recipients, no subject and
    ''' no body; every other kind returns False. Reading Recipients, Subject and Body here also
    ''' fills their caches.
    ''' </summary>
    Public ReadOnly Property IsEmpty As Boolean
        Get
            Select Case Me.ItemKind
                Case OutlookItemKind.Appointment
                    Return (Recipients Is Nothing OrElse Recipients.Count = 0) AndAlso
                           String.IsNullOrEmpty(Subject) AndAlso String.IsNullOrEmpty(Body)
                Case Else
                    Return False
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Joins the resolved address of each recipient with a trailing semicolon and skips recipients
    ''' whose address could not be resolved; two resolved recipients give "x;y;" and none gives an
    ''' empty string. Not cached, so it reflects the current Recipients list.
    ''' </summary>
    Public ReadOnly Property RecipientsAddresses As String
        Get
            Dim value As String = String.Empty
            For Each recipient In Me.Recipients
                If Not String.IsNullOrEmpty(recipient.ParsedAddress) Then
                    value &= recipient.ParsedAddress & ";"
                End If
            Next
            Return value
        End Get
    End Property

    ''' <summary>
    ''' Nullable cache: once any value is stored, including the True set by a failure, Deleted never
    ''' asks Outlook again.
    ''' </summary>
    Private _Deleted As Boolean?
    Public Overrides ReadOnly Property Deleted As Boolean
        Get
            If _Deleted.HasValue Then
                Return _Deleted.Value
            Else
                Try
                    ' The item counts as deleted when its parent folder has the same EntryID as
                    ' the session's default Deleted Items folder. A parent that is not a MAPI
                    ' folder gives False.
                    Dim mapiFolder = GetEmailProperty("Parent")
                    If mapiFolder IsNot Nothing AndAlso TypeOf mapiFolder Is Outlook.MAPIFolder Then
                        Dim parent As Outlook.MAPIFolder = mapiFolder
                        Dim app As Outlook.Application = Email.Application
                        Dim outlookNameSpace As Outlook.NameSpace = app.Session
                        Dim deleteFolder As Outlook.MAPIFolder = outlookNameSpace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderDeletedItems)

                        _Deleted = deleteFolder.EntryID = parent.EntryID

                        ' The application, namespace, folders are released after the comparison
                        ' because each access above created a COM reference that would otherwise
                        ' stay alive.
                        If deleteFolder IsNot Nothing Then
                            Marshal.ReleaseComObject(deleteFolder)
                        End If

                        If parent IsNot Nothing Then
                            Marshal.ReleaseComObject(parent)
                        End If
                        If outlookNameSpace IsNot Nothing Then
                            Marshal.ReleaseComObject(outlookNameSpace)
                        End If
                        If app IsNot Nothing Then
                            Marshal.ReleaseComObject(app)
                        End If

                        Return _Deleted
                    Else
                        _Deleted = False
                    End If
                Catch
                    ' Any COM failure while reading the parent or the default folder is treated as
                    ' "deleted", and that answer is cached.
                    _Deleted = True
                End Try
                Return _Deleted
            End If
        End Get
    End Property

    ''' <summary>
    ''' Nothing means "not read yet"; the getter replaces it with an empty string, so the lookup is
    ''' attempted only once.
    ''' </summary>
    Private _BCC As String = Nothing
    Public Overrides ReadOnly Property BCC As String
        Get
            If _BCC Is Nothing Then
                ' BCC is built only for mail kinds, from recipients whose Type is 3, which is the
                ' Outlook BCC recipient type. Each entry has the form "Name (address);", or
                ' "Name;" when no address was resolved.
                If Me.ItemKind = OutlookItemKind.E_Mail OrElse Me.ItemKind = OutlookItemKind.SentEmail Then
                    If Me.Recipients IsNot Nothing AndAlso Me.Recipients.Count > 0 Then
                        _BCC = ExtractEmailFromRecipients(ExtractedEmailFormat.Both, 3)
                    End If
                End If
            End If
            If _BCC Is Nothing Then _BCC = String.Empty
            Return _BCC
        End Get

    End Property

    Private _CC As String = Nothing
    Public Overrides ReadOnly Property CC As String
        Get
            If _CC Is Nothing Then

                ' Same pattern as BCC, selecting recipients of Type 2 (Outlook CC recipients);
                ' non-mail kinds always get an empty string.
                If Me.ItemKind = OutlookItemKind.E_Mail OrElse Me.ItemKind = OutlookItemKind.SentEmail Then
                    If Me.Recipients IsNot Nothing AndAlso Me.Recipients.Count > 0 Then

                        _CC = ExtractEmailFromRecipients(ExtractedEmailFormat.Both, 2)
                    End If
                End If
            End If
            If _CC Is Nothing Then _CC = String.Empty

            Return _CC
        End Get

    End Property

    Private _To As String = Nothing
    Public Overrides ReadOnly Property [To] As String
        Get
            If _To Is Nothing Then
                If Me.Recipients IsNot Nothing AndAlso Me.Recipients.Count > 0 Then

                    ' For mail kinds only Type 1 (To) recipients are listed; for any other kind
                    ' the type filter 0 makes ExtractEmailFromRecipients take every recipient, so
                    ' an appointment's To lists all attendees.
                    _To = ExtractEmailFromRecipients(ExtractedEmailFormat.Both, If(Me.ItemKind = OutlookItemKind.E_Mail OrElse Me.ItemKind = OutlookItemKind.SentEmail, 1, 0))

                End If
            End If

            If _To Is Nothing Then _To = String.Empty

            Return _To
        End Get

    End Property
    Private _Subject As String = Nothing
    Public Overrides ReadOnly Property Subject As String
        Get
            If _Subject Is Nothing Then
                _Subject = GetEmailStringProperty("Subject")
            End If
            If _Subject Is Nothing Then
                _Subject = String.Empty
            End If
            Return _Subject
        End Get
    End Property
    Private _EntryID As String
    Public Overrides ReadOnly Property EntryID As String
        Get
            ' Checked with IsNullOrEmpty rather than Is Nothing, so an item whose EntryID comes
            ' back empty is asked again on the next read.
            If String.IsNullOrEmpty(_EntryID) Then
                _EntryID = GetEmailStringProperty("EntryID")
            End If
            Return _EntryID
        End Get
    End Property
    Private _Body As String = Nothing
    Public Overrides ReadOnly Property Body As String
        Get
            If _Body Is Nothing Then
                ' Report items never read their body from Outlook; their Body is always an empty
                ' string.
                If Me.ItemKind = OutlookItemKind.Report Then
                    _Body = String.Empty
                Else
                    _Body = GetEmailStringProperty("Body")
                End If
            End If
            If _Body Is Nothing Then
                _Body = String.Empty
            End If
            Return _Body
        End Get
    End Property
    Public Overrides ReadOnly Property Sent As Boolean
        Get
            Return OutlookMail.IsSent(Email)
        End Get
    End Property
    Private _SaveSentMessageFolder As Outlook.MAPIFolder
    ''' <summary>
    ''' Only a real MAPIFolder is cached. When the item has none, the field stays Nothing and the
    ''' next read asks Outlook again.
    ''' </summary>
    Public Overrides ReadOnly Property SaveSentMessageFolder As Outlook.MAPIFolder
        Get
            If _SaveSentMessageFolder Is Nothing Then
                Dim mapiFolder = GetEmailProperty("SaveSentMessageFolder")
                If mapiFolder IsNot Nothing AndAlso TypeOf mapiFolder Is Outlook.MAPIFolder Then
                    _SaveSentMessageFolder = mapiFolder
                Else
                    _SaveSentMessageFolder = Nothing
                End If
            End If

            Return _SaveSentMessageFolder
        End Get
    End Property
    Private _SenderEmailType As String = Nothing
    Public Overrides ReadOnly Property SenderEmailType As String
        Get
            If _SenderEmailType Is Nothing Then
                _SenderEmailType = GetEmailStringProperty("SenderEmailType")
            End If
            If _SenderEmailType Is Nothing Then
                _SenderEmailType = String.Empty
            End If
            Return _SenderEmailType
        End Get
    End Property
    'Sender's email address
    Private _SenderEmailAddress As String = Nothing
    Public Overrides ReadOnly Property SenderEmailAddress As String
        Get
            If _SenderEmailAddress Is Nothing Then
                _SenderEmailAddress = GetEmailStringProperty("SenderEmailAddress")
            End If
            If _SenderEmailAddress Is Nothing Then
                _SenderEmailAddress = String.Empty
            End If
            Return _SenderEmailAddress
        End Get
    End Property
    'Sender's display name
    Private _SenderName As String = Nothing
    Public Overrides ReadOnly Property SenderName As String
        Get
            If _SenderName Is Nothing Then
                _SenderName = GetEmailStringProperty("SenderName")
            End If
            If _SenderName Is Nothing Then
                _SenderName = String.Empty
            End If
            Return _SenderName
        End Get
    End Property
    ''' <summary>
    ''' Cache for the instance Recipients property; it can also be replaced from outside through the
    ''' property's setter.
    ''' </summary>
    Private _Recipients As List(Of Common.OutlookRecipient)
    ''' <summary>
    ''' Shared version of the Recipients getter for an item that has no OutlookMail wrapper. It
    ''' takes the application from the caller and, unlike the getter, does not release it. One
    ''' scratch mail item is created for the whole loop and reused by every "/o=" lookup.
    ''' </summary>
    Public Shared Function ParseRecipients(ByVal email As Object, outlookApplication As Outlook.Application) As List(Of Common.OutlookRecipient)
        Dim parsedRecipients As New List(Of Common.OutlookRecipient)
        If email IsNot Nothing Then
            Dim recipientsEmail As Outlook.Recipients = Nothing
            Dim mailItem As Outlook.MailItem = Nothing
            Dim recipientsProperty = Common.ImportOutlookMessages.Mail.GetEmailProperty(email, "Recipients")
            If recipientsProperty IsNot Nothing AndAlso TypeOf recipientsProperty Is Outlook.Recipients Then
                recipientsEmail = recipientsProperty
            End If
            If outlookApplication IsNot Nothing AndAlso recipientsEmail IsNot Nothing AndAlso recipientsEmail.Count > 0 Then
                mailItem = outlookApplication.CreateItem(0)

                ' Outlook's Recipients collection is 1-based, hence the loop from 1 to Count.
                For i As Integer = 1 To recipientsEmail.Count

                    Dim recipient As Outlook.Recipient = recipientsEmail.Item(i)
                    Dim recipientAddress = ""

                    Try
                        ' Exchange-style addresses beginning with "/o=" are resolved to SMTP; when
                        ' Address is empty the AddressEntry address is used instead, resolved the
                        ' same way if it is also Exchange-style; otherwise the address is kept as
                        ' is.
                        If Not String.IsNullOrEmpty(recipient.Address) AndAlso recipient.Address.ToLower.StartsWith("/o=") Then
                            recipientAddress = GetLdapEmailAddress(mailItem, recipient.Address)
                        ElseIf String.IsNullOrEmpty(recipient.Address) Then
                            If recipient.AddressEntry Is Nothing OrElse String.IsNullOrEmpty(recipient.AddressEntry.Address) Then
                                recipientAddress = ""
                            Else
                                If recipient.AddressEntry.Address.ToLower.StartsWith("/o=") Then
                                    recipientAddress = GetLdapEmailAddress(mailItem, recipient.AddressEntry.Address)
                                Else
                                    recipientAddress = recipient.AddressEntry.Address
                                End If
                            End If
                        Else
                            recipientAddress = recipient.Address
                        End If
                        recipientAddress = recipientAddress.Trim
                    Catch
                    End Try
                    parsedRecipients.Add(New Common.OutlookRecipient(recipient.Name, recipient.Address, recipientAddress, recipient.Type))

                    ' Each Recipient is released once its name, raw address and type have been
                    ' copied into the managed OutlookRecipient.
                    Marshal.ReleaseComObject(recipient)
                Next
            End If
            If mailItem IsNot Nothing Then
                Marshal.ReleaseComObject(mailItem)
            End If
            If recipientsEmail IsNot Nothing Then
                Marshal.ReleaseComObject(recipientsEmail)
            End If
            If recipientsProperty IsNot Nothing Then
                Marshal.ReleaseComObject(recipientsProperty)
            End If
            mailItem = Nothing
        End If

        Return parsedRecipients
    End Function
    ''' <summary>
    ''' Built once from the COM Recipients collection with the same resolution rules as
    ''' ParseRecipients. Because the result is cached, To, CC, BCC and the recipient helpers all see
    ''' the same list, and Outlook is not walked again.
    ''' </summary>
    Public Overrides Property Recipients As List(Of Common.OutlookRecipient)
        Get
            If _Recipients Is Nothing Then
                _Recipients = New List(Of Common.OutlookRecipient)
                If Me.Email IsNot Nothing Then

                    Dim outlookApplication As Outlook.Application = Email.Application

                    Dim recipientsEmail As Outlook.Recipients = Nothing
                    Dim mailItem As Outlook.MailItem = Nothing
                    Dim recipientsProperty = GetEmailProperty("Recipients")
                    If recipientsProperty IsNot Nothing AndAlso TypeOf recipientsProperty Is Outlook.Recipients Then
                        recipientsEmail = recipientsProperty
                    End If
                    If outlookApplication IsNot Nothing AndAlso recipientsEmail IsNot Nothing AndAlso recipientsEmail.Count > 0 Then
                        mailItem = outlookApplication.CreateItem(0)

                        For i As Integer = 1 To recipientsEmail.Count

                            Dim recipient As Outlook.Recipient = recipientsEmail.Item(i)
                            Dim recipientAddress = ""

                            Try
                                If Not String.IsNullOrEmpty(recipient.Address) AndAlso recipient.Address.ToLower.StartsWith("/o=") Then
                                    recipientAddress = GetLdapEmailAddress(mailItem, recipient.Address)
                                ElseIf String.IsNullOrEmpty(recipient.Address) Then
                                    If recipient.AddressEntry Is Nothing OrElse String.IsNullOrEmpty(recipient.AddressEntry.Address) Then
                                        recipientAddress = ""
                                    Else
                                        If recipient.AddressEntry.Address.ToLower.StartsWith("/o=") Then
                                            recipientAddress = GetLdapEmailAddress(mailItem, recipient.AddressEntry.Address)
                                        Else
                                            recipientAddress = recipient.AddressEntry.Address
                                        End If
                                    End If
                                Else
                                    recipientAddress = recipient.Address
                                End If
                                recipientAddress = recipientAddress.Trim
                            Catch
                            End Try

                            _Recipients.Add(New Common.OutlookRecipient(recipient.Name, recipient.Address, recipientAddress, recipient.Type))

                            Marshal.ReleaseComObject(recipient)

                        Next
                    End If
                    If mailItem IsNot Nothing Then
                        Marshal.ReleaseComObject(mailItem)
                    End If
                    If recipientsEmail IsNot Nothing Then
                        Marshal.ReleaseComObject(recipientsEmail)
                    End If
                    If recipientsProperty IsNot Nothing Then
                        Marshal.ReleaseComObject(recipientsProperty)
                    End If
                    ' The application reference here came from Email.Application inside this
                    ' getter, so it is released here along with the other COM objects.
                    If outlookApplication IsNot Nothing Then
                        Marshal.ReleaseComObject(outlookApplication)
                    End If
                    mailItem = Nothing
                End If
            End If
            Return _Recipients
        End Get
        Set(value As List(Of Common.OutlookRecipient))
            _Recipients = value
        End Set
    End Property
    ''' <summary>
    ''' Not cached: every get and set goes straight to the item, so MarkAsSavedInGartaNia appends to
    ''' the value currently stored in Outlook.
    ''' </summary>
    Public Property Categories As String
        Get
            Return GetEmailStringProperty("Categories")
        End Get
        Set(value As String)
            SetEmailProperty("Categories", value)

        End Set
    End Property
    Private _UserProperties As Outlook.UserProperties
    ''' <summary>
    ''' Cached COM collection used by MarkAsSavedInGartaNia to find or add the "DN" property; it
    ''' stays Nothing when the item exposes no user properties.
    ''' </summary>
    Public ReadOnly Property UserProperties As Outlook.UserProperties
        Get
            If _UserProperties Is Nothing Then
                Dim userPropertiesValue = GetEmailProperty("UserProperties")
                If userPropertiesValue IsNot Nothing AndAlso TypeOf userPropertiesValue Is Outlook.UserProperties Then
                    _UserProperties = userPropertiesValue
                Else
                    _UserProperties = Nothing
                End If
            End If
            Return _UserProperties
        End Get
    End Property
    ''' <summary>
    ''' The received time counts as filled only when it lies strictly between Date.MinValue and the
    ''' upper bound built on the next line; SaveMail falls back to SentOn and then CreationTime
    ''' otherwise.
    ''' </summary>
    Public ReadOnly Property ReceivedTimeIsFilled As Boolean
        Get
            Dim minDate As Date = New Date(4501, 1, 1, 0, 0, 0)
            Return (ReceivedTime > Date.MinValue AndAlso ReceivedTime < minDate)
        End Get
    End Property
    Private _IsSentByCurrentUser As Boolean?
    ''' <summary>
    ''' Default, parameterized property whose answer is cached after the first call, so later calls
    ''' ignore the application they pass. An empty sender address counts as sent by the current
    ''' user; otherwise the current user's and the sender's addresses are both resolved through
    ''' GetLdapEmailAddress and compared as strings.
    ''' </summary>
    Default Public ReadOnly Property IsSentByCurrentUser(outlookApplication As Outlook.Application) As Object
        Get
            If Not _IsSentByCurrentUser.HasValue Then
                _IsSentByCurrentUser = False
                Dim mailItem As Outlook.MailItem
                Try

                    mailItem = outlookApplication.CreateItem(0)
                    Dim currentUserLdap As String = GetLdapEmailAddress(mailItem, outlookApplication.Session.CurrentUser.Address)
                    Dim senderItemKindLdap As String = GetLdapEmailAddress(mailItem, SenderEmailAddress)
                    _IsSentByCurrentUser = String.IsNullOrEmpty(SenderEmailAddress) OrElse currentUserLdap = senderItemKindLdap
                Catch
                    _IsSentByCurrentUser = False
                Finally
                    If mailItem IsNot Nothing Then
                        Marshal.ReleaseComObject(mailItem)
                    End If
                End Try
            End If
            Return _IsSentByCurrentUser.Value
        End Get
    End Property

    Private _DefaultSentFolder As Outlook.MAPIFolder
    Public ReadOnly Property DefaultSentFolder As Outlook.MAPIFolder
        Get
            ' Only mail items get a default Sent Items folder; any failure is swallowed and leaves
            ' the field Nothing, so a later read tries again.
            If _DefaultSentFolder Is Nothing AndAlso Email IsNot Nothing AndAlso TypeOf Email Is Outlook.MailItem Then
                Dim namespaceSession As Outlook.NameSpace = Nothing
                Dim outlookApplication
                Try
                    outlookApplication = GetEmailProperty("Application")
                    If outlookApplication IsNot Nothing AndAlso TypeOf outlookApplication Is Outlook.Application Then

                        namespaceSession = CType(outlookApplication, Outlook.Application).GetNamespace("MAPI")

                        If namespaceSession IsNot Nothing Then
                            _DefaultSentFolder = namespaceSession.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderSentMail)
                        End If
                    End If
                Catch
                Finally
                    ' The namespace and application are released in Finally, but the folder itself
                    ' stays cached until ClearMemory releases it.
                    If namespaceSession IsNot Nothing Then
                        Marshal.ReleaseComObject(namespaceSession)
                    End If
                    If outlookApplication IsNot Nothing Then
                        Marshal.ReleaseComObject(outlookApplication)
                    End If
                End Try

            End If
            Return _DefaultSentFolder
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Builds a fresh key list on every read. Mail items use sender, sent flag, recipients, subject
    ''' and SentOn in UTC; report items pass an empty sender, a False sent flag and CreationTime in
    ''' UTC, so GetEmailKey falls back to the current user's address for them. Any failure ends in
    ''' an empty list rather than an exception.
    ''' </summary>
    Public Overrides ReadOnly Property EmailKey As Fundamentals.Model.GartaNiaObjectList(Of String)
        Get
            Try
                MyApplication.Track("OutlookMail.EmailKey - Enter")
                Dim newEmailKey = New Fundamentals.Model.GartaNiaObjectList(Of String)
                If Email IsNot Nothing AndAlso TypeOf Email Is Outlook.MailItem Then
                    Dim outlookApplication As Outlook.Application = Email.Application
                    Try
                        newEmailKey = GetEmailKey(outlookApplication, Email)
                        If newEmailKey IsNot Nothing Then
                            ' When GetEmailKey succeeds its list holds the exact-time key first
                            ' and the rounded-time key second; the trace shows both.
                            MyApplication.Track($"OutlookMail.EmailKey - _EmailKeyNewStyle = {newEmailKey(0)}, _EmailKeyOldStyle = {newEmailKey(1)}")
                        End If
                    Catch ex As Exception
                        MyApplication.Track("Unable to get email key: " & ex.ToString)
                        newEmailKey = New Fundamentals.Model.GartaNiaObjectList(Of String)
                    End Try
                    Marshal.ReleaseComObject(outlookApplication)
                ElseIf Email IsNot Nothing AndAlso TypeOf Email Is Outlook.ReportItem Then
                    Dim outlookApplication As Outlook.Application = Email.Application
                    Try
                        newEmailKey = GetEmailKey(outlookApplication, String.Empty, False, Recipients, Email.Subject, Email.CreationTime.ToUniversalTime)
                        If newEmailKey IsNot Nothing Then
                            MyApplication.Track($"OutlookMail.EmailKey - _EmailKeyNewStyle = {newEmailKey(0)}, _EmailKeyOldStyle = {newEmailKey(1)}")
                        End If
                    Catch ex As Exception
                        MyApplication.Track("Unable to get email key: " & ex.ToString)
                        newEmailKey = New Fundamentals.Model.GartaNiaObjectList(Of String)
                    End Try
                    Marshal.ReleaseComObject(outlookApplication)
                Else
                    MyApplication.Track("Unable to get email key: no email or wrong type")
                End If
                Return newEmailKey
            Catch ex As Exception
                MyApplication.Track($"OutlookMail.EmailKey - exception: {ex.ToString}")
            End Try
            Return New Fundamentals.Model.GartaNiaObjectList(Of String)
        End Get
    End Property

    ''' <summary>
    ''' Appends the localized "saved" label to the categories with a "; " separator even when there
    ''' were none, so empty categories become "; " plus the label. It then stores documentId as text
    ''' in the "DN" user property, adding that property first if missing, and saves the item.
    ''' Failures are only logged.
    ''' </summary>
    Public Overrides Sub MarkAsSavedInGartaNia(ByVal documentId As Integer)
        Try

            Me.Categories = Me.Categories & "; " & Label.GetLabel("@ski_savedingartania")
            If Me.UserProperties.Find("DN") Is Nothing Then
                Me.UserProperties.Add("DN", Outlook.OlUserPropertyType.olText)
            End If
            Me.UserProperties.Find("DN").Value = documentId.ToString()
            Me.Save()
        Catch ex As Exception
            LogException.LogFromOutlook(Engine.Provider, ex.ToString(), True)
        End Try
    End Sub

    '//***************************************************
    '//***************************************************
    '//***** Change state of email                  *****
    '//***************************************************
    '//***************************************************
    Public Overrides Sub MoveToDeletedFolder()
        ' Order matters below: the item is flagged and saved before the move, so the flag travels
        ' with it into Deleted Items.
        If Email Is Nothing Then Return

        Dim app As Outlook.Application
        Dim folder As Outlook.MAPIFolder

        Try
            app = TryCast(GetEmailProperty("Application"), Outlook.Application)
            folder = app.Session.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderDeletedItems)

            Dim props As Outlook.UserProperties = Email.UserProperties
            If props IsNot Nothing Then

                Dim prop As Outlook.UserProperty
                ' A yes/no user property named DeletePermanently is added to the item and set to
                ' Yes before the move.
                prop = props.Add("DeletePermanently", Outlook.OlUserPropertyType.olYesNo)

                If prop IsNot Nothing Then
                    prop.Value = 1 'Set Yes into the property: After it, Move the MailItem into the Deleted Items Folder
                    Email.Save()

                    If prop IsNot Nothing Then
                        Marshal.ReleaseComObject(prop)
                    End If
                End If
                If props IsNot Nothing Then
                    Marshal.ReleaseComObject(props)
                End If
            End If
            ' The move goes through the late-bound InvokeEmailMethod overload that takes one
            ' argument, with the Deleted Items folder as that argument.
            InvokeEmailMethod("Move", folder)

        Catch
            ' A failure before the move, for example no application or no session, tells the user
            ' to delete the item by hand.
            MyApplication.MsgBox(Label.GetLabel("@General_ItemManualyDelete"), MsgBoxStyle.Critical, Label.GetLabel("@General_Gartania"))
        Finally
            If folder IsNot Nothing Then
                Marshal.ReleaseComObject(folder)
            End If
            If app IsNot Nothing Then
                Marshal.ReleaseComObject(app)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Accepts exactly six Outlook item interfaces: mail, appointment, meeting, task, post and
    ''' report; anything else, including Nothing, gives False.
    ''' </summary>
    Public Shared Function IsTypeOfItemValid(ByVal item As Object) As Boolean
        If item Is Nothing Then
            Return False
        End If

        Dim result As Boolean = False

        If TypeOf item Is Outlook.MailItem Then
            result = True
        End If
        If TypeOf item Is Outlook.AppointmentItem Then
            result = True
        End If

        If TypeOf item Is Outlook.MeetingItem Then
            result = True
        End If

        If TypeOf item Is Outlook.TaskItem Then result = True

        If TypeOf item Is Outlook.PostItem Then
            result = True
        End If

        If TypeOf item Is Outlook.ReportItem Then
            result = True
        End If

        Return result
    End Function

    ''' <summary>
    ''' Only a MailItem can report True here; its Sent flag is returned and every other type is
    ''' treated as not sent.
    ''' </summary>
    Public Shared Function IsSent(ByVal item As Object) As Boolean
        If item Is Nothing Then Return False

        If TypeOf item Is Outlook.MailItem Then
            Dim mailItem As Outlook.MailItem = item
            Return mailItem.Sent
        End If
        Return False
    End Function
    ''' <summary>
    ''' Only mail items can be sent; this matches Send, which ignores every other kind.
    ''' </summary>
    Public Shared Function CanBeSent(ByVal item As Object) As Boolean
        If item Is Nothing Then
            Return False
        End If
        Dim result As Boolean = False
        If TypeOf item Is Outlook.MailItem Then
            result = True
        End If
        Return result
    End Function
    '//**************************************************************
    '//**************************************************************
    '//* Send an item or and email                          *
    '//**************************************************************
    '//**************************************************************
    Public Overrides Sub Send()
        ' Only the two mail kinds call Outlook's Send; any other kind returns without doing
        ' anything.
        Select Case ItemKind()
            Case GartaNia.Fundamentals.Enums.OutlookItemKind.E_Mail, GartaNia.Fundamentals.Enums.OutlookItemKind.SentEmail
                CType(Email, Outlook.MailItem).Send()
        End Select
    End Sub
    '//**************************************************************
    '//**************************************************************
    '//* Usefull functions                  *
    '//**************************************************************
    '//**************************************************************
    Public Sub GetDisplayNameAndEmailAddressRecipient(outlookApplication As Outlook.Application)

        ' FullEmailAddress is filled only when empty, with every recipient's resolved address (or
        ' its name when unresolved) joined by semicolons.
        Try
            If String.IsNullOrEmpty(FullEmailAddress) Then
                FullEmailAddress = ExtractEmailFromRecipients(ExtractedEmailFormat.Email)
            End If
        Catch ex As Exception
            LogException.LogFromOutlook(Engine.Provider, ex.ToString(), True)
        End Try

        Dim [recipient] As Common.OutlookRecipient = Nothing
        ' Recipients whose address is not Exchange-style ("/o=") are preferred; the first one
        ' found sets DisplayName and EmailAddress, falling back to its name when it has no
        ' address, and the method stops there.
        Try
            [recipient] = GetFirstExternalRecipient()
        Catch ex As Exception
            LogException.LogFromOutlook(Engine.Provider, ex.ToString(), True)
        End Try
        If [recipient] IsNot Nothing Then
            DisplayName = [recipient].Name
            If Not [recipient].Address Is Nothing Then
                EmailAddress = [recipient].Address
            Else
                EmailAddress = [recipient].Name
            End If
            Exit Sub
        End If

        Dim internopRecipient As Common.OutlookRecipient = Nothing
        ' With no external recipient, the first "/o=" recipient supplies the display name, and its
        ' address is resolved to SMTP only when EmailAddress is still empty.
        Try
            internopRecipient = GetFirstInternalRecipient()
        Catch ex As Exception
            LogException.LogFromOutlook(Engine.Provider, ex.ToString(), True)
        End Try
        If internopRecipient IsNot Nothing Then
            DisplayName = internopRecipient.Name
            If String.IsNullOrEmpty(EmailAddress) Then

                Dim mailItem As Outlook.MailItem
                Try
                    mailItem = outlookApplication.CreateItem(0)
                    EmailAddress = GetLdapEmailAddress(mailItem, internopRecipient.Address)
                Catch
                    EmailAddress = String.Empty
                Finally
                    If mailItem IsNot Nothing Then
                        Marshal.ReleaseComObject(mailItem)
                    End If
                End Try
            End If
        Else
            If Not String.IsNullOrEmpty([To]) Then
                'extract first to
                Dim patern As String = "^([^\s\;]*)[\s\;]"
                If Regex.IsMatch([To], patern) Then
                    DisplayName = Regex.Match([To], patern).Groups(1).Value
                    EmailAddress = DisplayName
                Else
                    DisplayName = [To]
                    EmailAddress = DisplayName
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Fills the storage fields with no application, so SaveMail starts its own
    ''' Outlook.Application.
    ''' </summary>
    Public Overrides Sub FillEmailProperties(ByRef errorMessage As String)
        SaveMail(Nothing, CheckWithLDAP, errorMessage)
    End Sub
    ''' <summary>
    ''' Fills DisplayName, EmailAddress, FullEmailAddress, From, ToFrom, ToFromAddressString and
    ''' SentReceivedDate. Received items take the sender's side, items sent by the current user take
    ''' the recipients' side, and Exchange ("EX") senders go through a separate branch. Errors are
    ''' written to errorMessage and logged rather than thrown, and DisplayName falls back to
    ''' ItemKindName even after an error.
    ''' </summary>
    Public Sub SaveMail(outlookApplication As Outlook.Application, ByVal checkWithLDAP As Boolean, ByRef errorMessage As String)
        ' One scratch mail item is created lazily and shared by every address lookup in this
        ' method, then released in Finally.
        Dim mailItem As Outlook.MailItem = Nothing
        Try
            If outlookApplication Is Nothing Then
                outlookApplication = New Outlook.Application
            End If

            '//If you send an email as signature, when recieved, the email contains SenderName as Email address, and SenderEmailAddress as DisplayName!!!!!!!!
            DisplayName = String.Empty

            If SenderEmailType = "EX" Then
                'This is a known problem in Exchange 5.5 and Exchange 2000. The fields are named incorrectly by Outlook. 
                'The Exchange servers insert the proper email address into the Sender Email Address field. 
                'If the sent item is viewed from the sender's Sent Items folder in Exchange, the proper email address is 
                'displayed. If a copy of the email is sent to a mail-enabled active directory account, it displays correctly 
                'since it just displays the address. Microsoft submitted a bug report to the Exchange team regarding the 
                'swapped fields. 
                '
                '//In this case, senderaddress:
                '// displayName = SenderName
                '// EmailAddress = SenderEmailAddress

                DisplayName = SenderName
                ' The Exchange sender address is resolved to SMTP only when EmailAddress has not
                ' already been set, and From only when it is still empty.
                If String.IsNullOrEmpty(EmailAddress) Then
                    If mailItem Is Nothing Then
                        mailItem = outlookApplication.CreateItem(0)
                    End If
                    EmailAddress = GetLdapEmailAddress(mailItem, SenderEmailAddress)
                End If
                If String.IsNullOrEmpty(From) Then
                    If Not String.IsNullOrEmpty(EmailAddress) Then
                        ' With a resolved address From becomes "Name (address)"; without one, the
                        ' display name fills both From and EmailAddress.
                        From = $"{DisplayName} ({EmailAddress})"
                    Else
                        From = DisplayName
                        EmailAddress = DisplayName
                    End If
                End If

                FullEmailAddress = EmailAddress
                ' CC and BCC each end in ";", so with From "A (a)", CC "B (b);" and an empty BCC
                ' this gives "A (a);B (b);" before RemoveUnusedMails runs.
                ToFrom = RemoveUnusedMails($"{From};{CC}{BCC}")
                ToFromAddressString = EmailAddress
                SentReceivedDate = Me.ReceivedTime

                ' For Exchange mail sent by the current user, the sender values just set are
                ' overwritten with the recipients' view: name and address from recipients,
                ' To/CC/BCC as ToFrom, and SentOn as the date.
                If (SenderEmailType Is Nothing OrElse Me.IsSentByCurrentUser(outlookApplication)) Then

                    '//change if sent by currentUser
                    'This items are created by the current useraccount.

                    GetDisplayNameAndEmailAddressRecipient(outlookApplication)
                    ToFrom = RemoveUnusedMails($"{[To]}{CC}{BCC}")
                    ToFromAddressString = RecipientsAddresses
                    SentReceivedDate = SentOn
                End If


            Else
                'All other cases if item not sent by the current user we must extract the information fromRecipients
                'If the item is sent trough internet, we can extract the From
                'Else, the From is null, so, we used senderName and SenderEmailAddress
                '//change if sent by currentUser
                If SenderEmailType Is Nothing OrElse Me.IsSentByCurrentUser(outlookApplication) Then


                    If Not String.IsNullOrEmpty(Me.SenderEmailAddress) Then
                        Me.From = Me.SenderEmailAddress
                    Else
                        '//change if sent by currentUser
                        '//This items are created by the current useraccount.

                        If String.IsNullOrEmpty(Me.From) Then
                            If mailItem Is Nothing Then mailItem = outlookApplication.CreateItem(0)
                            Me.From = $"{outlookApplication.Session.CurrentUser.Name} ({GetLdapEmailAddress(mailItem, outlookApplication.Session.CurrentUser.Address)})"
                        End If
                    End If

                    GetDisplayNameAndEmailAddressRecipient(outlookApplication)

                    ToFrom = RemoveUnusedMails($"{[To]}{CC}{BCC}")
                    '//rebuilding the From field, in order to include all emails that can be extracted
                    ToFromAddressString = RecipientsAddresses
                    SentReceivedDate = SentOn
                    ' An unsent draft has no useful SentOn, so the current time is stored instead.
                    If Not Me.Sent Then
                        SentReceivedDate = Date.Now
                    End If
                Else
                    ' Received non-Exchange items use the sender fields as they are, with no
                    ' address resolution.
                    DisplayName = SenderName
                    EmailAddress = SenderEmailAddress
                    FullEmailAddress = EmailAddress

                    If String.IsNullOrEmpty(SenderName) Then
                        From = EmailAddress
                    Else
                        ' This form ends in ";", so the ToFrom built below contains ";;" before
                        ' RemoveUnusedMails processes it.
                        From = $"{SenderName} ({SenderEmailAddress});"
                    End If
                    ToFrom = RemoveUnusedMails($"{From};{CC}{BCC}")
                    ToFromAddressString = EmailAddress

                    ' Date fallback order for received items: ReceivedTime when within range, then
                    ' SentOn when filled, then CreationTime.
                    If Me.ReceivedTimeIsFilled() Then
                        SentReceivedDate = Me.ReceivedTime
                    ElseIf Me.SentOnDateIsFilled() Then
                        SentReceivedDate = Me.SentOn
                    Else
                        SentReceivedDate = Me.CreationTime
                    End If
                End If
            End If

            ' An unsent item that still has no EmailAddress after the branches above gets the
            ' current user's SMTP address.
            If String.IsNullOrEmpty(Me.EmailAddress) AndAlso Not IsSent(Email) Then
                If mailItem Is Nothing Then
                    mailItem = outlookApplication.CreateItem(0)
                End If
                Me.EmailAddress = GetLdapEmailAddress(mailItem, outlookApplication.Session.CurrentUser.Address)
            End If

        Catch ex As Exception
            errorMessage = ex.ToString
            LogException.LogFromOutlook(Engine.Provider, ex.ToString(), True)
        Finally
            If mailItem IsNot Nothing Then
                Marshal.ReleaseComObject(mailItem)
            End If
        End Try

        If String.IsNullOrEmpty(DisplayName) Then
            DisplayName = ItemKindName
        End If
    End Sub


    Private Function ExtractSearchRoot() As String
        Try
            Dim executablePath As String
            executablePath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase)
            executablePath = System.IO.Path.Combine(executablePath, "GartaNia.exe.config")

            Dim bcolDocument As XmlDocument = New XmlDocument()

            bcolDocument.Load(executablePath)

            Dim bxnlProcessedNodes As XmlNodeList

            bxnlProcessedNodes = bcolDocument.SelectNodes("//GartaNia.Client.Settings/setting[@name='SearchRoot']")

            If Not bxnlProcessedNodes Is Nothing Then
                If bxnlProcessedNodes.Count > 0 Then
                    Dim SearchPath As String = bxnlProcessedNodes(0).ChildNodes(0).InnerText
                    If String.IsNullOrEmpty(SearchPath) Then
                        Return String.Empty
                    Else
                        If Not SearchPath.ToUpper.StartsWith("LDAP://") Then
                            SearchPath = "LDAP://" & SearchPath
                        Else
                            ' The prefix is already present in some casing, so only its first four
                            ' characters are replaced with "LDAP" and the rest is kept.
                            SearchPath = "LDAP" & SearchPath.Substring(4)
                        End If
                        Return SearchPath
                    End If

                End If
            End If

            Return String.Empty
        Catch ex As Exception
            '//must be placed here to avoid self loop.
        End Try

        Return String.Empty
    End Function

    ''' <summary>
    ''' Shared by every instance for the life of the process, keyed by the exact Exchange address
    ''' string, so each distinct address is resolved through Outlook at most once when resolution
    ''' succeeds.
    ''' </summary>
    Private Shared _SMTPAddresses As Dictionary(Of String, String)
    Private Shared ReadOnly Property SMTPAddresses As Dictionary(Of String, String)
        Get
            If _SMTPAddresses Is Nothing Then
                _SMTPAddresses = New Dictionary(Of String, String)
            End If
            Return _SMTPAddresses
        End Get
    End Property
    ''' <summary>
    ''' Resolves an Exchange "/o=" address to SMTP by writing it into the scratch item's To field,
    ''' resolving it, and reading the first recipient's address entry. Any other address is returned
    ''' unchanged and not cached. The scratch item's To is overwritten each time, so callers must
    ''' pass an item they do not intend to keep.
    ''' </summary>
    Public Shared Function GetSMTPAddress(mailItem As Outlook.MailItem, ByVal exchangeMailAddress As String) As String
        If String.IsNullOrEmpty(exchangeMailAddress) Then
            Return ""
        End If

        MyApplication.Track("OutlookMail.GetSMTPAddress, exchangeMailAddress = " & exchangeMailAddress)
        Try
            If SMTPAddresses.ContainsKey(exchangeMailAddress) Then
                Return SMTPAddresses.Item(exchangeMailAddress)
            End If
        Catch ex As Exception
            MyApplication.Track("OutlookMail.GetSMTPAddress - can not check SMTPAddresses: " & ex.ToString)
        End Try
        Dim smtpAddress As String = String.Empty

        If exchangeMailAddress.ToLower.StartsWith("/o=") Then

            Dim [to] As String
            Dim mailRecipients As Outlook.Recipients = Nothing
            Dim recipient As Outlook.Recipient = Nothing
            Dim addressEntry As Outlook.AddressEntry = Nothing
            Dim exUser As Object = Nothing

            Try

                If mailItem IsNot Nothing Then
                    mailItem.To = exchangeMailAddress
                    mailRecipients = mailItem.Recipients
                Else
                    MyApplication.Track("OutlookMail.GetSMTPAddress - mailItem not found ")
                End If


                If mailRecipients IsNot Nothing Then
                    mailRecipients.ResolveAll()
                    recipient = mailRecipients.Item(1)
                    addressEntry = recipient.AddressEntry
                    [to] = ""
                    exUser = addressEntry.PropertyAccessor

                    Dim strPropName As String = "http://schemas.microsoft.com/mapi/proptag/0x39FE001F"

                    ' When the property can be read and is non-empty its value is taken as the
                    ' SMTP address, otherwise the address entry's own address is used; when the
                    ' property cannot be read at all the result stays empty.
                    If PropertyExists(exUser, strPropName) Then
                        [to] = exUser.GetProperty(strPropName)
                        If [to] <> "" Then
                            MyApplication.Track("OutlookMail.GetSMTPAddress - ExchangeUser found ")
                            smtpAddress = [to]
                        Else
                            MyApplication.Track("OutlookMail.GetSMTPAddress - ExchangeUser not found ")
                            smtpAddress = recipient.AddressEntry.Address
                        End If
                    End If
                Else
                    MyApplication.Track("OutlookMail.GetSMTPAddress - Recipients are not found ")
                End If
            Catch ex As Exception
                Dim exceptionText As String = "ExchangeMailAddress: '" & exchangeMailAddress & "'. "
                MyApplication.Track(exceptionText & "OutlookMail.GetSMTPAddress - Exception: " & ex.ToString)
                LogException.LogFromOutlook(Engine.Provider, exceptionText & ex.ToString(), True)
                ' Failures are logged and rethrown, which skips the cache insert below, so a
                ' failed lookup is retried on the next call.
                Throw New Exception(ex.Message, ex)
            Finally
                ' COM objects are released in the reverse order they were obtained, whether or not
                ' resolution succeeded.
                If exUser IsNot Nothing Then
                    Marshal.ReleaseComObject(exUser)
                End If
                exUser = Nothing
                If addressEntry IsNot Nothing Then
                    Marshal.ReleaseComObject(addressEntry)
                End If
                addressEntry = Nothing
                If recipient IsNot Nothing Then
                    Marshal.ReleaseComObject(recipient)
                End If
                recipient = Nothing

                If mailRecipients IsNot Nothing Then
                    Marshal.ReleaseComObject(mailRecipients)
                End If
                mailRecipients = Nothing

            End Try

            ' Only addresses that went through resolution are cached, including an empty result
            ' when the property could not be read; that empty result is then returned for the same
            ' address from then on.
            If Not SMTPAddresses.ContainsKey(exchangeMailAddress) Then
                SMTPAddresses.Add(exchangeMailAddress, smtpAddress)
            End If
        Else
            smtpAddress = exchangeMailAddress
            MyApplication.Track("ExchangeMailAddress: '" & exchangeMailAddress & "'.")
        End If

        Return smtpAddress
    End Function
    ''' <summary>
    ''' Probes a MAPI property by trying to read it. A COMException means "absent" and is only
    ''' traced; any other exception propagates to the caller.
    ''' </summary>
    Public Shared Function PropertyExists(pa As Outlook.PropertyAccessor, ByVal [property] As String) As Boolean
        Try
            pa.GetProperty([property])
            Return True
        Catch comEx As System.Runtime.InteropServices.COMException
            Try
                MyApplication.Track($"PropertyExists Method error: '{comEx.Message}'; Inner error: {If(comEx.InnerException IsNot Nothing, comEx.InnerException.Message, "")}")
            Catch
                MyApplication.Track("PropertyExists Method error: unable to read error messages")
            End Try
        End Try


        Return False
    End Function
    ''' <summary>
    ''' Wrapper around GetSMTPAddress that logs a failure, tries exactly once more, and turns a
    ''' second failure into an empty string, so callers never see an exception from it.
    ''' </summary>
    Private Shared Function GetLdapEmailAddress(ByVal mailItem As Outlook.MailItem, ByVal ldapFilter As String) As String
        If String.IsNullOrEmpty(ldapFilter) Then Return ""

        Dim strEmail As String = ""
        Try

            strEmail = GetSMTPAddress(mailItem, ldapFilter)
        Catch ex As Exception
            MyApplication.Track("OutlookMail.GetLdapEmailAddress - Exception: " & ex.ToString)
            LogException.LogFromOutlook(Engine.Provider, ex.ToString(), True)

            Try
                strEmail = GetSMTPAddress(mailItem, ldapFilter)
            Catch ex2 As Exception
                strEmail = ""
                MyApplication.Track("OutlookMail.GetLdapEmailAddress - Exception2: " & ex2.ToString)
                LogException.LogFromOutlook(Engine.Provider, ex2.ToString(), True)
            End Try
        End Try

        Return strEmail

    End Function

    Private Enum ExtractedEmailFormat
        None
        Name
        Email
        Both
    End Enum

    ''' <summary>
    ''' Builds a semicolon-terminated list from Recipients in the chosen format, including only
    ''' recipients whose Type equals the filter; 0 includes everyone. In Both format a resolved
    ''' recipient gives "Name (address);" and an unresolved one "Name;". A recipient that throws
    ''' while being formatted is skipped.
    ''' </summary>
    Private Function ExtractEmailFromRecipients(Optional format As ExtractedEmailFormat = ExtractedEmailFormat.Name, Optional type As Integer = 0) As String
        If Recipients Is Nothing Then Return String.Empty
        Dim output As String = ""
        For i As Integer = 0 To Recipients.Count - 1
            Dim recipient = Recipients.Item(i)
            If recipient.Type = type OrElse type = 0 Then
                Try
                    Dim address As String = recipient.ParsedAddress

                    Select Case format
                        Case ExtractedEmailFormat.Name
                            output = output & recipient.Name & ";"
                        Case ExtractedEmailFormat.Email
                            output = output & If(Not String.IsNullOrEmpty(address), address, recipient.Name) & ";"
                        Case ExtractedEmailFormat.Both
                            If Not String.IsNullOrEmpty(address) Then
                                output = output & String.Format("{0} ({1});", recipient.Name, address)
                            Else
                                output = output & recipient.Name & ";"
                            End If
                    End Select
                Catch
                End Try
            End If
        Next

        Return output
    End Function

    ''' <summary>
    ''' Returns the first recipient whose raw address is missing or not Exchange-style ("/o="), or
    ''' Nothing when there are no recipients or all of them are Exchange-style.
    ''' </summary>
    Private Function GetFirstExternalRecipient() As Common.OutlookRecipient
        Dim foundRecipient As Common.OutlookRecipient = Nothing
        If Not Recipients Is Nothing AndAlso Recipients.Count > 0 Then
            RaiseEvent NeedRefreshOutlookExplorer()
            For i As Integer = 0 To Recipients.Count - 1

                If (Recipients.Item(i).Address Is Nothing OrElse Not Recipients.Item(i).Address.ToLower.StartsWith("/o=")) Then

                    foundRecipient = Recipients.Item(i)
                    Exit For
                End If
            Next
        End If
        Return foundRecipient
    End Function
    ''' <summary>
    ''' Counterpart of GetFirstExternalRecipient: returns the first recipient with an Exchange-style
    ''' "/o=" raw address, or Nothing.
    ''' </summary>
    Private Function GetFirstInternalRecipient() As Common.OutlookRecipient
        Dim foundRecipient As Common.OutlookRecipient = Nothing
        If Not Recipients Is Nothing AndAlso Recipients.Count > 0 Then
            RaiseEvent NeedRefreshOutlookExplorer()
            For i As Integer = 0 To Recipients.Count - 1


                Dim recipientAddressIsILDAP As Boolean = (Recipients.Item(i).Address IsNot Nothing _
                                                            AndAlso Recipients.Item(i).Address.ToLower.StartsWith("/o="))

                If recipientAddressIsILDAP Then

                    foundRecipient = Recipients.Item(i)
                    Exit For
                End If
            Next
        End If

        Return foundRecipient
    End Function

    ''' <summary>
    ''' Resolves the current Outlook user's address to SMTP through a scratch item; failures are
    ''' traced and give an empty string.
    ''' </summary>
    Public Function GetCurrentUserEmailAddress(outlookApplication As Outlook.Application) As String
        Dim mailItem As Outlook.MailItem = Nothing
        Dim currentUserEmailAddress As String = String.Empty
        Try
            If mailItem Is Nothing Then
                mailItem = outlookApplication.CreateItem(0)
            End If
            currentUserEmailAddress = GetLdapEmailAddress(mailItem, outlookApplication.Session.CurrentUser.Address)
        Catch ex As Exception
            MyApplication.Track("Outlookmail.GetCurrentUserEmailAddress - exception: " & ex.ToString)
        Finally
            If mailItem IsNot Nothing Then
                Marshal.ReleaseComObject(mailItem)
            End If
        End Try
        Return currentUserEmailAddress
    End Function


    'BEGIN****************** GetEmailKey ***************BEGIN
    Private Function GetEmailKey(outlookApplication As Outlook.Application, email As Outlook.MailItem) As Fundamentals.Model.GartaNiaObjectList(Of String)
        ' Supplies the mail item's own sender, sent flag, subject and SentOn converted to UTC,
        ' together with the cached Recipients list.
        Return GetEmailKey(outlookApplication, email.SenderEmailAddress, OutlookMail.IsSent(email), Me.Recipients, email.Subject, email.SentOn.ToUniversalTime)
    End Function
    ''' <summary>
    ''' Builds two matching keys of the form "sender;recipient1,recipient2,;subject;time". The
    ''' sender and recipients are resolved to SMTP, and BCC recipients are left out. The first key
    ''' carries the exact time to the second, the second the time with minutes rounded up to a
    ''' multiple of five and seconds zeroed. Any failure returns whatever was added so far, which is
    ''' usually an empty list.
    ''' </summary>
    Public Shared Function GetEmailKey(outlookApplication As Outlook.Application, senderEmailAddress As String, isSent As Boolean, recipients As List(Of Common.OutlookRecipient), subject As String, sentDate As Date) As Fundamentals.Model.GartaNiaObjectList(Of String)

        Dim newEmailKey = New Fundamentals.Model.GartaNiaObjectList(Of String)
        Dim emailKeyPrefix As String = String.Empty
        Dim mailItem As Outlook.MailItem = Nothing
        Try
            Dim senderEmail As String = ""
            If Not String.IsNullOrEmpty(senderEmailAddress) AndAlso senderEmailAddress.ToLower.StartsWith("/o=") Then
                mailItem = outlookApplication.CreateItem(0)
                senderEmail = GetLdapEmailAddress(mailItem, senderEmailAddress)
            Else
                senderEmail = senderEmailAddress
            End If

            ' An unsent item with no sender address uses the current user's SMTP address, so a
            ' draft gets the same sender part as the sent copy would.
            If String.IsNullOrEmpty(senderEmail) AndAlso Not isSent Then

                If mailItem Is Nothing Then
                    mailItem = outlookApplication.CreateItem(0)
                End If
                senderEmail = GetLdapEmailAddress(mailItem, outlookApplication.Session.CurrentUser.Address)
            End If

            If String.IsNullOrEmpty(senderEmail) Then
                senderEmail = String.Empty
            End If
            emailKeyPrefix &= senderEmail.Trim & ";"

            If recipients IsNot Nothing AndAlso recipients.Count > 0 Then

                For i2 As Integer = 0 To recipients.Count - 1
                    Dim recip = recipients.Item(i2)
                    If recip.Type <> Outlook.OlMailRecipientType.olBCC Then
                        emailKeyPrefix &= recip.ParsedAddress & ","
                    End If
                Next
            End If

            ' The extra ";" closes the recipient part; with sender S, recipients R1 and R2, and
            ' subject T the prefix is "S;R1,R2,;;T;".
            emailKeyPrefix &= ";"
            emailKeyPrefix &= subject & ";"

            ' Minutes are rounded up to a multiple of five: 7 becomes 10 and 10 stays 10, while 58
            ' would become 60, which the block below resets to 0.
            Dim minutes As Integer = OutlookMail.RoundToN(sentDate.Minute, 5)
            Dim hours As Integer = sentDate.Hour
            If minutes >= 60 Then
                hours = hours + 1
                minutes = 0
            End If

            Dim sentDateFromOA As New Date(sentDate.Year, sentDate.Month, sentDate.Day, sentDate.Hour, sentDate.Minute, sentDate.Second, 0, DateTimeKind.Utc)
            sentDate = New Date(sentDate.Year, sentDate.Month, sentDate.Day, sentDate.Hour, minutes, 0, 0, DateTimeKind.Utc)
            ' The OLE Automation date is written with "." as the decimal separator whatever the
            ' current culture, so keys produced on machines with different locales compare equal.
            newEmailKey.Add($"{emailKeyPrefix}{sentDateFromOA.ToOADate.ToString.Replace(",", ".").ToLower}") 'New Version 22.1
            newEmailKey.Add($"{emailKeyPrefix}{sentDate.ToOADate.ToString.Replace(",", ".").ToLower}")
            MyApplication.Track($"OutlookMail.GetEmailKey - EmailKeyNewStyle = {newEmailKey(0)}, EmailKeyOldStyle = {newEmailKey(1)}")

        Catch ex As Exception
            MyApplication.Track("Outlookmail.GetEmailKey - exception: " & ex.ToString)
        Finally
            If mailItem IsNot Nothing Then
                Marshal.ReleaseComObject(mailItem)
            End If
        End Try

        Return newEmailKey
    End Function
    ''' <summary>
    ''' Uses floating-point division before Math.Ceiling, so value 11 with n 5 gives Ceiling(2.2) *
    ''' 5 = 15.
    ''' </summary>
    Private Shared Function RoundToN(value As Integer, n As Integer) As Integer
        Return Math.Ceiling(value / n) * n
    End Function
    'END**************** GetEmailKey ****************END

    Public Overrides Sub LoadAttachmentsCollection()
        ' The collection is rebuilt from scratch on each call; AttachmentsEmbedded starts True and
        ' becomes False as soon as one non-OLE attachment is not an image.
        Me.Attachments.Clear()

        If Email Is Nothing Then
            Exit Sub
        End If

        Me.AttachmentsEmbedded = True

        Dim itemAttachements As Outlook.Attachments = Nothing
        Try
            itemAttachements = TryCast(GetEmailProperty("Attachments"), Outlook.Attachments)
            If itemAttachements IsNot Nothing AndAlso itemAttachements.Count > 0 Then
                Dim attachmentsCount As Integer = itemAttachements.Count
                For ai As Integer = 1 To attachmentsCount
                    Dim sameAttachment As Outlook.Attachment = itemAttachements.Item(ai)
                    If sameAttachment IsNot Nothing Then
                        Dim attachmentToAdd = New Common.ImportOutlookMessages.MailAttachment(Me, itemAttachements.Item(ai))

                        If String.IsNullOrWhiteSpace(attachmentToAdd.MIME) Then
                            ' When the wrapper reports no MIME type, it is read from a MAPI
                            ' property of the attachment and normalized to an empty string when
                            ' still blank.
                            attachmentToAdd.MIME = itemAttachements.Item(ai).PropertyAccessor.GetProperty("http://schemas.microsoft.com/mapi/proptag/0x370E001E")
                        End If

                        If String.IsNullOrWhiteSpace(attachmentToAdd.MIME) Then attachmentToAdd.MIME = String.Empty

                        Dim filename As String = String.Empty
                        ' Attached messages of type message/rfc822 get ".eml", and a trailing
                        ' ".msg" is cut from their file name, so "note.eml.msg" becomes
                        ' "note.eml".
                        If String.Equals(attachmentToAdd.MIME, "message/rfc822", StringComparison.OrdinalIgnoreCase) Then
                            'if the attachment is an email (eml), the file name ends with ".eml.msg". To avoid this mistake, we change the extention of filename to "eml". It is possible that the file name is metr or empty.
                            attachmentToAdd.Extension = ".eml"
                            Dim filenameSuffix = ".eml.msg"
                            If Not String.IsNullOrWhiteSpace(sameAttachment.FileName) Then
                                If sameAttachment.FileName.EndsWith(filenameSuffix, StringComparison.OrdinalIgnoreCase) Then
                                    filename = sameAttachment.FileName.Substring(0, sameAttachment.FileName.Length - ".msg".Length)
                                End If
                                If sameAttachment.FileName.EndsWith(".msg", StringComparison.OrdinalIgnoreCase) Then
                                    filename = sameAttachment.FileName.Substring(0, sameAttachment.FileName.Length - ".msg".Length)
                                End If
                            End If
                        Else
                            ' Embedded Outlook messages are labelled ".msg"; all other attachments
                            ' take the lower-cased extension of their file name.
                            If attachmentToAdd.AttachMethod = Common.ImportOutlookMessages.MailAttachment.OutlookAttachMethod.AttachEmbeddedMessage Then
                                attachmentToAdd.Extension = ".msg"
                            Else
                                attachmentToAdd.Extension = Path.GetExtension(sameAttachment.FileName).ToLowerInvariant
                            End If
                        End If

                        Dim isEmbedded = True
                        Try
                            ' OLE objects have no usable file name, so they are named "Attachment"
                            ' plus a timestamp to the second and remain embedded; other
                            ' attachments take their trimmed Outlook file name unless the rfc822
                            ' branch already set one.
                            If attachmentToAdd.OutlookAttachment.Type <> Outlook.OlAttachmentType.olOLE Then

                                If Not attachmentToAdd.MIME.ToLower.Contains("image") Then
                                    Me.AttachmentsEmbedded = False
                                    isEmbedded = False
                                End If
                                If String.IsNullOrWhiteSpace(filename) Then
                                    filename = attachmentToAdd.OutlookAttachment.FileName.Trim
                                End If

                            Else
                                filename = "Attachment" & Now.ToString("yyyyMMddHHmmss")
                            End If
                            attachmentToAdd.IsEmbedded = isEmbedded
                        Catch
                            ' An attachment whose type or file name cannot be read is skipped
                            ' entirely and never added.
                            Continue For
                        End Try

                        Dim extension As String = String.Empty
                        Try
                            If Not String.IsNullOrWhiteSpace(filename) AndAlso Path.HasExtension(filename) Then
                                extension = Path.GetExtension(filename)
                            End If
                            ' The extension is recomputed from the final file name, replacing the
                            ' one chosen earlier; a name without an extension leaves it empty.
                            If String.IsNullOrWhiteSpace(extension) Then extension = String.Empty
                            Dim filenameWhitoutExtension As String = Path.GetFileNameWithoutExtension(filename)
                            ' Zip names are shortened to 20 characters before the extension; other
                            ' names are kept in full.
                            If IsExactExtension(extension, "zip") AndAlso filenameWhitoutExtension.Length > 20 Then
                                filenameWhitoutExtension = filenameWhitoutExtension.Substring(0, 20)
                            End If
                            attachmentToAdd.Name = filenameWhitoutExtension
                            attachmentToAdd.Extension = extension
                            attachmentToAdd.GUID = Guid.NewGuid.ToString
                            Me.Attachments.Add(attachmentToAdd)
                            '#915 how to process a zip file
                            If IsExactExtension(extension, "zip") AndAlso Settings.GetBooleanSettingValueFromDropDown(Fundamentals.Model.Setting.SettingEnum.ReadOnlyAttachment) Then
                                Dim userHomeDirectory = MyApplication.CurrentUserHomeDirectory
                                Dim newDirectoryName = Guid.NewGuid.ToString
                                Dim tempFolderName As String = Path.Combine($"{userHomeDirectory}\GartaNia\Read Only", newDirectoryName)
                                CheckExistsOrCreateFolder(tempFolderName)
                                Dim tempFile As String = Path.Combine(tempFolderName, filenameWhitoutExtension & extension)
                                DeleteFile(tempFile, Nothing)
                                attachmentToAdd.OutlookAttachment.SaveAsFile(tempFile)
                                attachmentToAdd.FileLocation = tempFile
                                Try

                                    Dim entries As List(Of String) = GartaNia.Functions.ZipForge.EnumerateFiles(tempFile).Select(Function(n) n.Item1).ToList
                                    For Each entry As String In entries
                                        ' Each entry is a clone of the zip's attachment that
                                        ' points at the saved zip through FileLocation and at the
                                        ' entry through ArchiveFileLocation, with its own name and
                                        ' extension taken from the entry path.
                                        Dim attachmentInZipToAdd = CType(attachmentToAdd.Clone, Common.ImportOutlookMessages.MailAttachment)
                                        attachmentInZipToAdd.IsPartOfArchive = True
                                        attachmentInZipToAdd.Name = Path.GetFileNameWithoutExtension(entry)
                                        attachmentInZipToAdd.Extension = Path.GetExtension(entry)
                                        attachmentInZipToAdd.FileLocation = tempFile
                                        attachmentInZipToAdd.ArchiveFileLocation = entry
                                        Me.Attachments.Add(attachmentInZipToAdd)
                                    Next

                                Catch ex As Exception
                                    ' An unreadable archive only shows a message; the zip
                                    ' attachment itself has already been added and stays in the
                                    ' list.
                                    MyApplication.MsgBox(Label.GetLabel("@General_UnableReadArchive"), MsgBoxStyle.Critical, Label.GetLabel("@general_gartania"))
                                End Try

                            End If
                        Catch ex As Exception
                            MyApplication.MsgBox(extension, MsgBoxStyle.Critical, Label.GetLabel("@general_gartania"))
                        End Try
                    End If

                Next
            End If

        Catch ex As Exception
            MyApplication.MsgBox(Label.GetLabel("@Outlook_UnableArchiveAttachments"), MsgBoxStyle.Critical, Label.GetLabel("@General_Gartania"))
        Finally
            If itemAttachements IsNot Nothing Then
                Marshal.ReleaseComObject(itemAttachements)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Calls a method on the COM item by name through reflection with no arguments. Any failure,
    ''' including a missing item, is swallowed and gives Nothing.
    ''' </summary>
    Public Function InvokeEmailMethod(ByVal methodName As String) As Object
        Dim result As Object = Nothing
        Try
            If Email Is Nothing Then
                Return Nothing
            End If

            Dim email_Type As Type = Email.GetType()
            result = email_Type.InvokeMember(methodName, BindingFlags.InvokeMethod, Nothing, Email, Nothing)
        Catch ex As Exception

        End Try
        Return result
    End Function
    ''' <summary>
    ''' Same late-bound call with one argument wrapped in an array; MoveToDeletedFolder uses it for
    ''' "Move".
    ''' </summary>
    Public Function InvokeEmailMethod(ByVal methodName As String, ByVal parameter As Object) As Object
        Dim result As Object = Nothing
        Try
            If Email Is Nothing Then Return Nothing

            Dim email_Type As Type = Email.GetType()
            result = email_Type.InvokeMember(methodName, BindingFlags.InvokeMethod, Nothing, Email, New Object() {parameter})
        Catch ex As Exception

        End Try
        Return result
    End Function
    ''' <summary>
    ''' Passes the argument array to the item method as given; failures are swallowed as in the
    ''' other overloads.
    ''' </summary>
    Public Function InvokeEmailMethod(ByVal methodName As String, ByVal args() As Object) As Object
        Dim result As Object = Nothing
        Try
            If Email Is Nothing Then Return Nothing

            Dim email_Type As Type = Email.GetType()
            result = email_Type.InvokeMember(methodName, BindingFlags.InvokeMethod, Nothing, Email, args)
        Catch ex As Exception

        End Try
        Return result
    End Function

    ''' <summary>
    ''' Releases the cached default Sent Items folder, which DefaultSentFolder never releases
    ''' itself, ignores any failure doing so, and then runs the base cleanup.
    ''' </summary>
    Protected Overridable Sub ClearMemory()
        Try
            If _DefaultSentFolder IsNot Nothing Then
                Marshal.ReleaseComObject(_DefaultSentFolder)
            End If
        Catch
        End Try
        MyBase.ClearMemory()
    End Sub

End Class
