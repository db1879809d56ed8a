' Classifies files by extension for digital mail and post, thumbnails, Office families and PDF
' composition. It also maps an extension to a MIME content type, builds links to a document from
' the website base URL setting, and renames a document's title when the uniqueness setting forbids
' duplicates among its siblings. Every member is Shared and keeps no state beyond the
' extension-list constants. Renaming runs in a fixed order: siblings are loaded, CountMatching
' counts titles that clash, and CheckNameInMultipleOperation hands the name to Model.Document to
' be made distinct.
Imports System.IO
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.HierachyItems
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports GartaNia.StringHelperFunctions
Imports System.Text.RegularExpressions
Imports Document2PDFConvertor
Imports Model = GartaNia.Fundamentals.Model

Public Class Document

#Region "Constants"

    ''' <summary>
    ''' Each list holds "*.ext" patterns separated by ';'. The IndexOf checks below search for
    ''' ".ext;", so the leading "*" does not stop a match, and the trailing ';' is what lets the
    ''' last entry be found. The thumbnail list has no trailing ';', so its check appends one.
    ''' </summary>
    Public Const SupportedThumbnailFormat As String = "*.doc;*.docx;*.xls;*.xlsx;.ppt;.pptx;.pdf;.msg;.eml"
    Public Const SupportedDigitalMailFormat As String = "*.docx;*.pptx;*.pdf;"
    Public Const SupportedDigitalPostDistributionFormat As String = "*.docx;"

    Public Const SupportedDigitalPostSingleShipmentFormat As String = "*.docx;*.pptx;*.pdf;"

    Public Const SupportedDigitalPostAttachmentFormat As String =
          "*.bmp;*.csv;*.ddd;*.doc;*.docx;*.dta;*.gif;*.ics;*.ical;" _
        + "*.jpg;*.jpeg;*.mov;*.mp3;*.mp4;*.ods;*.odt;*.pdf;*.png;" _
        + "*.rtf;*.sav;*.tif;*.txt;*.wav;*.xls;*.xlsx;*.xml;*.pptx;"

    Public Const SupportedDigitalPostSplitByCPRFormat As String = "*.pdf;"

#End Region 'Constants 

    ''' <summary>
    ''' Decides through the private ContainsExtension wrapper against the distribution list, which
    ''' holds only "*.docx;".
    ''' </summary>
    Public Shared Function IsSupportedByDigitalPostDistribution(extension As String) As Boolean
        Return document.ContainsExtension(SupportedDigitalPostDistributionFormat, extension)
    End Function

    Public Shared Function IsSupportedByDigitalPostSingleShipment(extension As String) As Boolean
        Return document.ContainsExtension(SupportedDigitalPostSingleShipmentFormat, extension)
    End Function

    Public Shared Function IsSupportedByDigitalPostAttachment(extension As String) As Boolean
        Return document.ContainsExtension(SupportedDigitalPostAttachmentFormat, extension)
    End Function

    Public Shared Function IsSupportedByDigitalPostSplitByCPR(extension As String) As Boolean
        Return document.ContainsExtension(SupportedDigitalPostSplitByCPRFormat, extension)
    End Function

    ''' <summary>
    ''' All four digital post checks go through this wrapper, so how case and a missing dot are
    ''' handled is decided by ExtensionHelper alone.
    ''' </summary>
    Private Shared Function ContainsExtension(listOfExtensions As String, extension As String) As Boolean
        Return ExtensionHelper.ContainsExtension(listOfExtensions, extension)
    End Function

    Public Shared Function IsDocumentSupportedByDigitalMail(extension As String) As Boolean
        ' A null or empty extension is rejected before the search, so IndexOf never receives a
        ' bare ";".
        If String.IsNullOrEmpty(extension) Then
            Return False
        Else
            Dim toReturn As Boolean = False
            ' The search ignores case and is a plain substring search, so ".DOCX" and "docx" both
            ' find "*.docx;" (for "docx;" at index 2).
            If SupportedDigitalMailFormat.IndexOf(extension + ";", StringComparison.OrdinalIgnoreCase) > -1 Then toReturn = True
            Return toReturn
        End If
    End Function

    Public Shared Function IsDocumentSupportedByDigitalMailAttachments(extension As String) As Boolean
        If String.IsNullOrEmpty(extension) Then
            Return False
        Else
            Dim toReturn As Boolean = False
            ' Follows the same substring rule as the digital mail check, but searches the longer
            ' attachment list.
            If SupportedDigitalPostAttachmentFormat.IndexOf(extension + ";", StringComparison.OrdinalIgnoreCase) > -1 Then toReturn = True
            Return toReturn
        End If
    End Function

    Public Shared Function IsDocumentWithThumbnailPreview(fileName As String) As Boolean
        If String.IsNullOrEmpty(fileName) Then
            Return False
        Else
            Dim toReturn As Boolean = False
            ' Path.GetExtension keeps the leading dot, so "a.docx" gives ".docx". That text is
            ' then searched for with a ';' appended, in the list with a ';' appended as well.
            Dim tempFileName = System.IO.Path.GetExtension(fileName)
            ' A name with no extension gives an empty string, so the result stays False.
            If Not String.IsNullOrEmpty(tempFileName) AndAlso (SupportedThumbnailFormat & ";").IndexOf(tempFileName & ";", StringComparison.OrdinalIgnoreCase) > -1 Then toReturn = True
            Return toReturn
        End If
    End Function

    Public Shared Function IsWordDocument(ByVal fileName As String) As Boolean
        ' Matching lowercases the name and tests its ending. Old and new Word formats, with or
        ' without a ".crypt" suffix, pass, as do ".odt" and ".rtf", but only without ".crypt".
        If String.IsNullOrEmpty(fileName) Then Return False
        Dim fileNameLowered As String = fileName.ToLower()
        If _
            Not (fileNameLowered.EndsWith(".doc") OrElse _
            fileNameLowered.EndsWith(".doc.crypt") OrElse _
            fileNameLowered.EndsWith(".docm") OrElse _
            fileNameLowered.EndsWith(".docm.crypt") OrElse _
            fileNameLowered.EndsWith(".docx") OrElse _
            fileNameLowered.EndsWith(".docx.crypt") OrElse _
            fileNameLowered.EndsWith(".odt") OrElse _
            fileNameLowered.EndsWith(".rtf")) _
        Then
            Return False
        End If
        Return True
    End Function
    Public Shared Function IsDistributionDocument(ByVal fileName As String) As Boolean
        ' Narrower than IsWordDocument: only ".docx" and ".docx.crypt" pass, so "a.doc" and
        ' "a.docm" give False.
        If String.IsNullOrEmpty(fileName) Then Return False
        Dim fileNameLowered As String = fileName.ToLower()
        If _
            Not (fileNameLowered.EndsWith(".docx") OrElse _
            fileNameLowered.EndsWith(".docx.crypt")
            ) _
        Then
            Return False
        End If
        Return True
    End Function

    Public Shared Function IsWord2007OrLaterDocument(ByVal fileName As String) As Boolean
        ' Unlike IsWordDocument, no ".crypt" variant passes here, so "a.docx.crypt" gives False.
        If String.IsNullOrEmpty(fileName) Then Return False
        Dim fileNameLowered As String = fileName.ToLower()
        If _
            Not (fileNameLowered.EndsWith(".docm") OrElse _
           fileNameLowered.EndsWith(".docx") _
        ) _
        Then
            Return False
        End If
        Return True
    End Function

    Public Shared Function IsPowerPointDocument(ByVal fileName As String) As Boolean
        ' Accepts ".ppt", ".pptm" and ".pptx", each with or without a ".crypt" suffix.
        If String.IsNullOrEmpty(fileName) Then Return False
        Dim fileNameLowered As String = fileName.ToLower()
        If _
            Not (fileNameLowered.EndsWith(".ppt") OrElse _
            fileNameLowered.EndsWith(".ppt.crypt") OrElse _
            fileNameLowered.EndsWith(".pptm") OrElse _
            fileNameLowered.EndsWith(".pptm.crypt") OrElse _
            fileNameLowered.EndsWith(".pptx") OrElse _
            fileNameLowered.EndsWith(".pptx.crypt")) _
        Then
            Return False
        End If
        Return True
    End Function

    Public Shared Function IsExcelDocument(ByVal fileName As String) As Boolean
        ' Accepts ".xls", ".xlsm" and ".xlsx", each with or without a ".crypt" suffix.
        If String.IsNullOrEmpty(fileName) Then Return False
        Dim fileNameLowered As String = fileName.ToLower()
        If _
            Not (fileNameLowered.EndsWith(".xls") OrElse _
            fileNameLowered.EndsWith(".xls.crypt") OrElse _
            fileNameLowered.EndsWith(".xlsm") OrElse _
            fileNameLowered.EndsWith(".xlsm.crypt") OrElse _
            fileNameLowered.EndsWith(".xlsx") OrElse _
            fileNameLowered.EndsWith(".xlsx.crypt")) _
        Then
            Return False
        End If
        Return True
    End Function

    Public Shared Function IsEmailDocument(ByVal fileName As String) As Boolean
        If String.IsNullOrEmpty(fileName) Then Return False
        Dim fileNameLowered As String = fileName.ToLower()
        ' Only the ".msg" ending counts; ".eml" gives False here.
        Return fileNameLowered.EndsWith(".msg")
    End Function

    Public Shared Function GenerateDocumentURL(provider As Providers.WebService.Provider, documentID As Integer, isShortCut As Boolean, Optional intoHTMLTag As Boolean = False, Optional forPDF As Boolean = False) As String
        ' An empty string is returned, not Nothing, when no document has the given id.
        Dim document As Model.Document = Model.Document.LoadById(provider, documentID)
        If document Is Nothing Then Return ""
        Dim documentNumber As String = document.Number
        Dim WebSiteBaseUrlSetting As String = Settings.AllSettings(Fundamentals.Model.Setting.SettingEnum.WebSiteBaseUrl).Value.ValueString(Fundamentals.Model.Setting.TypeSetting.AdminSetting)
        ' In Visual Basic, comparing Nothing with "" yields True, so this one test also guards the
        ' Trim below against a missing setting.
        If (WebSiteBaseUrlSetting = "" OrElse WebSiteBaseUrlSetting Is Nothing) Then Return ""
        ' Trailing and leading slashes on the base are trimmed, and the number is trimmed of
        ' spaces. For base "portal/" and number "A12 " this gives "portal/document/A12"; a
        ' shortcut makes it "portal/document/A12/sc".
        Dim url As String = WebSiteBaseUrlSetting.Trim("/"c) & "/document/" & documentNumber.Trim
        If isShortCut Then
            url = url & "/sc"
        End If

        If forPDF Then
            Dim add As String = "/pdf"
            ' document fake id is added by API thanks to the last "/". No assume to add "/" twice...
            If url.EndsWith("/") Then
                add = "pdf"
            End If
            ' With the PDF flag, the example above becomes "portal/document/A12/sc/pdf".
            url = url & add
        End If

        If intoHTMLTag Then
            ' The same URL is used as both the link target and the visible text.
            url = "<a target='_blank' href='" & url & "'>" & url & "</a>"
        End If

        Return url
    End Function

    Public Shared Function GenerateDocumentPortalLocatorURL(provider As Providers.WebService.Provider, documentID As Integer, Optional intoHTMLTag As Boolean = False) As String
        ' Builds the link the same way as GenerateDocumentURL, but ends it with "/locate" and has
        ' no shortcut or PDF variants.
        Dim document As Model.Document = Model.Document.LoadById(provider, documentID)
        If document Is Nothing Then Return ""
        Dim documentNumber As String = document.Number
        Dim WebSiteBaseUrlSetting As String = Settings.AllSettings(Fundamentals.Model.Setting.SettingEnum.WebSiteBaseUrl).Value.ValueString(Fundamentals.Model.Setting.TypeSetting.AdminSetting)
        If (WebSiteBaseUrlSetting = "" OrElse WebSiteBaseUrlSetting Is Nothing) Then Return ""
        Dim url As String = WebSiteBaseUrlSetting.Trim("/"c) & "/document/" & documentNumber.Trim & "/locate"

        If intoHTMLTag Then
            url = "<a target='_blank' href='" & url & "'>" & url & "</a>"
        End If


        Return url
    End Function

    Private Shared Function ImageCallback() As Boolean
        ' Returns False with no other effect.
        Return False
    End Function

    ''' <summary>
    ''' Get document content type from extension.
    ''' </summary>
    ''' <param name="document">document</param>
    ''' <returns>Document content type.</returns>
    <CLSCompliant(False)>
    Public Shared Function GetDocumentContentType(ByVal document As Model.Document) As String
        ' The extension is lowercased first, so ".PDF" reaches the ".pdf" case and gives
        ' "Application/pdf". Any extension not listed falls to "Application/octet-stream", and
        ' ".csv" shares the ".xlsx" type.
        Dim fileExtension As String = document.Extension.ToLower

        Select Case fileExtension
            Case ".ai"
                Return "Application/octet-stream"
            Case ".bmp"
                Return "Image/bmp"
            Case ".css"
                Return "Text/css"
            Case ".dno"
                Return "Application/GartaNia"
            Case ".doc"
                Return "Application/msword"
            Case ".docx"
                Return "application/vnd.openxmlformats-officedocument.wordprocessingml.document"
            Case ".dotx"
                Return "application/vnd.openxmlformats-officedocument.wordprocessingml.template"
            Case ".eps"
                Return "Application/octet-stream"
            Case ".exe"
                Return "Application/octet-stream"
            Case ".gif"
                Return "Image/gif"
            Case ".htm"
                Return "Application/octet-stream"
            Case ".indd"
                Return "Application/octet-stream"
            Case ".jpeg"
                Return "Image/jpeg"
            Case ".msg"
                Return "Application/msg"
            Case ".pcf"
                Return "Application/octet-stream"
            Case ".pdf"
                Return "Application/pdf"
            Case ".png"
                Return "Image/png"
            Case ".pps"
                Return "Application/octet-stream"
            Case ".ppt"
                Return "Application/vnd.ms-powerpoint"
            Case ".pptx"
                Return "application/vnd.openxmlformats-officedocument.presentationml.presentation"
            Case ".ppsx"
                Return "application/vnd.openxmlformats-officedocument.presentationml.slideshow"
            Case ".potx"
                Return "application/vnd.openxmlformats-officedocument.presentationml.template"
            Case ".psd"
                Return "Application/octet-stream"
            Case ".RDP"
                Return "Application/octet-stream"
            Case ".txt"
                Return "Text/plain"
            Case ".xls"
                Return "Application/vnd.ms-excel"
            Case ".xlsx", ".csv"
                Return "application/vnd.openxmlformats-officedocument.spreadsheetml.sheet"
            Case ".xltx"
                Return "application/vnd.openxmlformats-officedocument.spreadsheetml.template"
            Case ".xml"
                Return "Text/Xml"
            Case ".zip"
                Return "Application/x-zip-compressed"
            Case ".jpg"
                Return "Image/pjpeg"
            Case Else
                Return "Application/octet-stream"
        End Select
    End Function

    Public Shared Function IsDocumentSupportedByPdfComposer(extension As String) As Boolean
        If String.IsNullOrEmpty(extension) Then
            Return False
        Else
            ' Normalizes before the lookup, so "DOCX" becomes ".docx". ".pdf" passes even when the
            ' convertor's list lacks it.
            extension = extension.ToLower
            If Not extension.StartsWith(".") Then extension = "." & extension
            Return (PdfConvertor.SupportedFormats.Contains(extension.ToLower) Or extension = ".pdf")
        End If

    End Function

    Public Shared Function IsPdfComposerAvailableForDocument(extension As String) As Boolean
        ' Unlike IsDocumentSupportedByPdfComposer, there is no null guard and no dot is added, so
        ' the caller must pass a non-null, dotted extension. ".msg", ".zip" and ".pdf" are
        ' accepted beyond the convertor's list.
        If PdfConvertor.SupportedFormats.Contains(extension.ToLower) Then
            Return True
        Else
            Select Case extension.ToLower()
                Case ".msg"
                    Return True
                Case ".zip"
                    Return True
                Case ".pdf"
                    Return True
                Case Else
                    Return False
            End Select
        End If
    End Function

    Public Shared Function IsPdfUAAvailableForDocument(extension As String) As Boolean
        ' Only ".pdf" and ".docx", in any case, give True.
        Select Case extension.ToLower()
            Case ".pdf"
                Return True
            Case ".docx"
                Return True
            Case Else
                Return False
        End Select
    End Function


    'corrects document name if needed
    Public Shared Sub CheckAndChangeNameIfNeeded(document As Model.Document, uniqueDocumentTitlesSetting As Model.Setting.SettingDropDownItemNew)

        ' A missing document is left alone and nothing is loaded.
        If document Is Nothing Then Return

        ' Only the two "must be unique" values continue past the Select; the empty case for the
        ' plain unique value simply exits it. CanBeEqual, and any other value, return without
        ' renaming.
        Select Case uniqueDocumentTitlesSetting
            Case Model.Setting.SettingDropDownItemNew.UniqueDocumentTitles_MustBeUniqueTitlesAndExtensionCombined
                'unique - document names can be the same if extensions differ
            Case Model.Setting.SettingDropDownItemNew.UniqueDocumentTitles_MustBeUnique
            Case Model.Setting.SettingDropDownItemNew.UniqueDocumentTitles_CanBeEqual
                Return
            Case Else
                Return
        End Select

        Dim extension = ""
        ' The extension is kept only in the combined mode, where it is appended to the title while
        ' the new name is chosen and stripped again afterwards.
        If uniqueDocumentTitlesSetting = Model.Setting.SettingDropDownItemNew.UniqueDocumentTitles_MustBeUniqueTitlesAndExtensionCombined Then
            'unique - document names can be the same if extension differ
            extension = document.Extension
        End If

        ' The siblings are every document under the same parent id and parent type.
        Dim allDocumentInParent = Organization.OrganizationItem.LoadDocumentsByParent(document.Provider, document.ParentId, document.ParentType)

        Dim count As Integer = 0
        If allDocumentInParent IsNot Nothing Then
            ' Only the title is matched against each sibling's DisplayName, and the extension
            ' plays no part in this count.
            count = CountMatching(document.Title, allDocumentInParent)
        End If

        ' With no clashing sibling the title is left unchanged.
        If count > 0 Then
            Dim list As New Dictionary(Of String, Integer)
            Dim documentName As String = document.Title & extension
            ' The dictionary is seeded with the name and its clash count. documentName is passed
            ' ByRef, so the helper can replace it with the distinct name.
            list.Add(documentName, count)
            CheckNameInMultipleOperation(list, documentName,
                                         Not String.IsNullOrEmpty(extension)
                )

            If Not String.IsNullOrEmpty(extension) Then
                ' Strips the extension back off. For instance "Memo (2).docx" becomes "Memo (2)".
                ' Requiring dotIndex > 0 leaves a name that starts with its only dot untouched.
                Dim dotIndex As Integer = documentName.LastIndexOf("."c)
                If dotIndex > 0 Then
                    documentName = documentName.Substring(0, dotIndex)
                End If
            End If

            ' Only the in-memory Title is changed; nothing is saved here.
            document.Title = documentName
        End If

    End Sub

    'count matching cases
    Private Shared Function CountMatching(baseText As String, documents As GartaNiaObjectList(Of HierarchyItem)) As Integer
        ' Regex.Escape makes characters such as "(" in the title literal. The pattern allows
        ' an optional " (n)" or "(n)" suffix and is anchored at the end, so for the title "Memo"
        ' the names "Memo" and "Memo (3)" count, while "Memo2" and "Memorandum" do not.
        Dim pattern = "^" & Regex.Escape(baseText) & "(?: ?\(\d+\))?$"
        Dim amount As Integer = 0
        ' The typed loop variable casts each item to Organization.Document, so the list must hold
        ' only documents.
        For Each document As Organization.Document In documents
            If (Regex.IsMatch(document.DisplayName, pattern)) Then
                amount += 1
            End If
        Next
        Return amount
    End Function

    ''' <summary>
    ''' Correct multiple names if there are objects with same names.
    ''' </summary>
    ''' <param name="nameList">List of document names before correcting.</param>
    ''' <param name="hasExtension">Defining if there are extensions included in nameList values.</param>
    Public Shared Sub CheckNameInMultipleOperation(ByVal nameList As Dictionary(Of String, Integer),
                                                                    ByRef documentName As String,
                                                                        Optional hasExtension As Boolean = True)
        ' Delegates entirely to Model.Document, and whatever name it settles on flows back through
        ' the ByRef documentName.
        Model.Document.CheckNameInMultipleOperation(nameList, documentName, hasExtension)
    End Sub
End Class
