Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.IO
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Setting
Imports GartaNia.Fundamentals.WebServiceClient
Imports GartaNia.Scrypt
Imports System.Net

''' <summary>
''' Static helpers for agenda view rights, signed expiring document links, content types and
''' document store reads.
''' </summary>
Public Class CommonHelper

    ''' <summary>
    ''' 2 * 1024 * 1024 = 2,097,152 bytes.
    ''' </summary>
    Public Shared ReadOnly DocumentDownloadChunkSizeBytes As Integer = 2 * 1024 * 1024 ' 2 MB

    ''' <summary>
    '''     Checks whether the current user has view persmission on the agenda item.
    ''' </summary>
    ''' <param name="provider">GartaNia user provider</param>
    ''' <param name="document">The agenda item document</param>
    ''' <returns></returns>
    Public Shared Function HasViewPermissionOnAgendaItem(provider As Provider, document As Fundamentals.Model.Document) As Boolean

        ' Any folder type not listed below leaves this False, so unknown folders deny viewing.
        Dim hasViewPermission As Boolean = False
        ' Draft and QueueFolder pass the whole document to the check; the other folders pass only
        ' the committee id.
        Select Case document.AgendaItem.FolderType
            Case AgendaCommitteeChild.Draft
                hasViewPermission = Agenda.AgendaFunctions.CheckCurrentUserCanSeeAgendaItemsInDraftOrQueueFolder(provider, document)
                Exit Select
            Case AgendaCommitteeChild.QueueFolder
                hasViewPermission = Agenda.AgendaFunctions.CheckCurrentUserCanSeeAgendaItemsInDraftOrQueueFolder(provider, document)
                Exit Select
            Case AgendaCommitteeChild.Agenda
                hasViewPermission = Agenda.AgendaFunctions.CheckCurrentUserCanSeeAgendaItemsInMeeting(provider, document.AgendaItem.CommitteeId)
                Exit Select
            Case AgendaCommitteeChild.OutBox,
                 AgendaCommitteeChild.SignedFolder
                hasViewPermission = Agenda.AgendaFunctions.IsCurrentUserAllowedToSeeAgendaOutbox(provider, document.AgendaItem.CommitteeId)
                Exit Select
            Case AgendaCommitteeChild.FixedItems
                hasViewPermission = Agenda.AgendaFunctions.IsCurrentUserAllowedToSeeFixedItemsFolder(provider, document.AgendaItem.CommitteeId)
        End Select
        Return hasViewPermission
    End Function

    ''' <summary>
    ''' Rebuilds the exact value that GetDocumentGarretraString signed. Field order, the "|" separators
    ''' and the fromDnApi/dnApiUserId pair must match the link's creation, or the comparison fails.
    ''' </summary>
    Public Shared Function ValidateGarretraValue(expireDateString As String, documentVersionId As Integer, sig As String, documentVersionGuid As String, Optional ByVal fromDnApi As Boolean = False, Optional ByVal dnApiUserId As Integer = 0) As Boolean

        Dim expectedValue As String = $"{expireDateString}|{documentVersionId}|{documentVersionGuid}"

        If fromDnApi Then
            expectedValue = expectedValue & "|" & dnApiUserId.ToString
        End If

        ' Fails if either the signature does not match or the expiry is past. An unparseable
        ' expiry string makes Convert.ToDateTime throw instead of returning False. A trailing "Z"
        ' is read as UTC, and ToUniversalTime brings the parsed local time back to UTC.
        If Not New ScryptEncoder().Compare(expectedValue, sig) OrElse System.DateTime.UtcNow > System.Convert.ToDateTime(expireDateString).ToUniversalTime Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Expects the leading dot, e.g. ".PDF" matches after lowercasing. Unknown extensions get
    ''' application/octet-stream. Nothing throws on ToLower.
    ''' </summary>
    Public Shared Function GetMimeTypeByExtension(ByVal [extension] As String) As String

        [extension] = [extension].ToLower()

        Select Case [extension]
            Case ".gif",
                 ".png",
                 ".jpeg",
                 ".tiff",
                 ".bmp"

                ' The subtype is the extension without its dot, e.g. ".png" gives "image/png".
                ' ".jpg" needs its own case because its subtype is "jpeg".
                Return $"image/{[extension].Replace(".", "")}"
            Case ".jpg"
                Return "image/jpeg"
            Case ".tif"
                Return "image/tiff"
            Case ".css"
                Return "text/css"
            Case ".doc"
                Return "application/msword"
            Case ".pdf"
                Return "application/pdf"
            Case ".ico"
                Return "image/x-icon"
            Case ".xlsx"
                Return "application/vnd.openxmlformats-officedocument.spreadsheetml.sheet"
            Case ".xltx"
                Return "application/vnd.openxmlformats-officedocument.spreadsheetml.template"
            Case ".potx"
                Return "application/vnd.openxmlformats-officedocument.presentationml.template"
            Case ".ppsx"
                Return "application/vnd.openxmlformats-officedocument.presentationml.slideshow"
            Case ".pptx"
                Return "application/vnd.openxmlformats-officedocument.presentationml.presentation"
            Case ".sldx"
                Return "application/vnd.openxmlformats-officedocument.presentationml.slide"
            Case ".docx"
                Return "application/vnd.openxmlformats-officedocument.wordprocessingml.document"
            Case ".dotx"
                Return "application/vnd.openxmlformats-officedocument.wordprocessingml.template"
            Case ".xlam"
                Return "application/vnd.ms-excel.addin.macroEnabled.12"
            Case ".xlsb"
                Return "application/vnd.ms-excel.sheet.binary.macroEnabled.12"
            Case ".mp4"
                Return "video/mp4"
            Case ".msg"
                Return "message/rfc822"
            Case Else
                Return "application/octet-stream"
        End Select

    End Function

    ''' <summary>
    ''' A new store client is created on every call.
    ''' </summary>
    Public Shared Function GetFileSizeAndCheckIfExists(documentStore As DocumentStore, documentStoreFullPath As String) As Long

        Return (New DocumentStoreServiceClient(documentStore)).GetFileSizeAndCheckIfExists(documentStoreFullPath)

    End Function

    Public Shared Function GetDocumentRange(ByVal documentStore As DocumentStore,
                                            ByVal documentStorePath As String,
                                            ByVal position As Long,
                                            ByVal length As Integer
    ) As Byte()
        Return (New DocumentStoreServiceClient(documentStore)).GetDocumentRange(documentStorePath, position, length)
    End Function

    Public Shared Function GetDocumentGarretraString(versionId As Integer, versionGuid As String, Optional dnApiUserId As Integer = 0, Optional fromDnApi As Boolean = False) As String

        ' The setting is applied with AddMinutes below, so its value counts as minutes.
        Dim expireAfterSeconds As Integer = CType(Settings.AllSettings(SettingEnum.DocumentLinkGarretraTimeInMinutes).Value, IntegerValue).Value(Fundamentals.Model.Setting.TypeSetting.UserSetting)

        Dim documentVersionId As Integer = versionId
        Dim encoder As ScryptEncoder = New ScryptEncoder()

        Dim d As DateTime = DateTime.UtcNow
        d = d.AddMinutes(expireAfterSeconds)
        ' The "s" format has no offset, e.g. "yyyy-MM-ddTHH:mm:ss". The appended "Z" marks it as
        ' UTC so ValidateGarretraValue parses it back correctly.
        Dim expireString As String = String.Concat(d.ToString("s"), "Z")

        ' The guid is signed but never placed in the query string, so the validator must obtain it
        ' separately.
        Dim valueToEncrypt As String = $"{expireString}|{documentVersionId}|{versionGuid}"

        If fromDnApi Then
            valueToEncrypt = String.Concat(valueToEncrypt, "|", dnApiUserId.ToString)
            ' The user id goes both into the signed value and into the query, so the validator can
            ' rebuild the same string. Expire and sig are URL-encoded because the time contains
            ' ':'.
            Return String.Format("?expire={0}&dv={1}&user={2}&sig={3}",
                                 WebUtility.UrlEncode(expireString),
                                 documentVersionId,
                                 dnApiUserId,
                                 WebUtility.UrlEncode(encoder.Encode(valueToEncrypt)))
        End If

        Return String.Format("?expire={0}&dv={1}&sig={2}",
                             WebUtility.UrlEncode(expireString),
                             documentVersionId,
                             WebUtility.UrlEncode(encoder.Encode(valueToEncrypt)))

    End Function

End Class
