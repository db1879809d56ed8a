''' <summary>
''' This class holds all information about extensions for Gartania. 
''' </summary>
''' <remarks></remarks>
Public Class ExtensionHelper
    ''' <summary>
    ''' This string constant holds the extension formats that Gartania supports for emails. To support 
    ''' more formats modify this string constant here 
    ''' </summary>
    ''' <remarks></remarks>
    Public Const SupportedEmailFormat As String = "*.msg;*.eml"

    ''' <summary>
    ''' This string constant holds the extension formats that Gartania supports for Outlook 
    ''' document process logic (special processing for MSG and EML to extract attachments, body content and elements). 
    ''' </summary>
    ''' <remarks></remarks>
    Public Const SupportedOutlookDocumentProcessExtensions As String = "*.msg;*.eml;*.ics"

    ''' <summary>
    ''' This string holds the extension formats that includes 
    ''' Outlook email, contact and calendar
    ''' </summary>
    ''' <remarks></remarks>
    Public Const OutlookObjectExtensions As String = "*.msg;*.eml;*.vcf;*.ics"

    ''' <summary>
    ''' This is the default extension for a saved email into Gartania documents.
    ''' </summary>
    ''' <remarks></remarks>
    Public Const DefaultExtensionForImportEmail As String = ".eml"

    ''' <summary>
    ''' This is the obsolete extension of default extension for a saved email into Gartania documents.
    ''' </summary>
    ''' <remarks></remarks>
    Public Const ObsoleteExtensionForImportEmail As String = ".msg"

    ''' <summary>
    ''' This string constant holds the extension formats that Gartania supports for images. To support 
    ''' more formats modify this string constant here 
    ''' </summary>
    ''' <remarks></remarks>
    Public Const SupportedImagesFormat As String = "*.BMP;*.JPG;*.PNG;*.TIFF;*.GIF;*.TIF;*.JPEG;"

    ''' <summary>
    ''' This string constant holds the extension formats that Gartania supports for videos. To support 
    ''' more formats modify this string constant here 
    ''' </summary>
    ''' <remarks></remarks>
    Public Const SupportedVideosFormat As String = "*.3g2;*.3gp;*.asf;*.asx;*.avi;*.flv;*.mov;*.mp4;*.mpg;*.rm;*.swf;*.vob;*.wmv;*.m4v"
    ''' <summary>
    ''' Union of SupportedImagesFormat and SupportedVideosFormat in one filter string.
    ''' IsExtensionMedia and IsDocumentMedia check the two separate lists instead, so edit those
    ''' lists and this one together.
    ''' </summary>
    Public Const SupportedMediaFormat As String = "*.BMP;*.JPG;*.PNG;*.TIFF;*.GIF;*.TIF;*.JPEG;*.3g2;*.3gp;*.asf;*.asx;*.avi;*.flv;*.mov;*.mp4;*.mpg;*.rm;*.swf;*.vob;*.wmv;*.m4v"

    Public Const SupportedAgendasFormat As String = "*.docx"

    ''' <summary>
    ''' This string array constant holds the extension formats that Gartania supports for images indexing (OCR process)
    ''' </summary>
    Public Shared SupportedImagesFormatForIndexing As String() = {".BMP", ".JPG", ".PNG", ".TIFF", ".GIF", ".TIF", ".JPEG", ".DOCX", ".XLSX", ".PPTX", ".DOCM", ".XLSM", ".PPTM", ".DOC", ".XLS", ".PDF"}

    ''' <summary>
    ''' <para>
    ''' This method returns true if the extension specified exists in the supplied extension filter
    ''' </para> 
    ''' Ex. Returns true for extensionToCheck=.doc and extensionList=*.pdf;*.doc;
    ''' NOTE: This takes the extensionList as the source or given and checks if the current extension is present in it
    ''' </summary>
    ''' <param name="extensionList" type="string" required="yes" example="extensionList=*.doc;*.pdf">filters</param>
    ''' <param name="extensionToCheck" type="string" required="yes" example="extensionToCheck=.pdf">ext</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ContainsExtension(ByVal extensionList As String, ByVal extensionToCheck As String) As Boolean
        ' A blank filter or a blank extension never matches.
        If String.IsNullOrWhiteSpace(extensionList) Then
            Return False
        End If

        If String.IsNullOrWhiteSpace(extensionToCheck) Then
            Return False
        End If

        ' Remove the "*" wildcards and split on ";", dropping empty entries, so a trailing ";"
        ' adds no blank item. For example, "*.pdf;*.doc;" becomes {".pdf", ".doc"}.
        Dim extensionArray As String() = extensionList.Replace("*", "").Split(";".ToCharArray(), StringSplitOptions.RemoveEmptyEntries).ToArray()

        ' This is an exact, case-sensitive match on whole entries. The extension must include the
        ' dot, and "pdf" or ".PDF" will not match "*.pdf".
        If extensionArray.Contains(extensionToCheck) Then
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Checks incoming document extension matches Outlook object or not
    ''' </summary>
    ''' <param name="docExtension">eg: .pst, .eml, .msg, .ost, .pst, .vcf, .ics</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsOutlookObject(ByVal docExtension As String) As Boolean
        If String.IsNullOrWhiteSpace(docExtension) Then
            Return False
        End If

        ' This uses the exact, case-sensitive match, so ".MSG" returns False. Extensions such as
        ' .pst or .ost are not in OutlookObjectExtensions and return False.
        Return ContainsExtension(ExtensionHelper.OutlookObjectExtensions, docExtension)
    End Function

    ''' <summary>
    ''' This method checks if the given file is a email eml/emsg file 
    ''' </summary>
    ''' <param name="fileName">file to be verified if it is a email file</param>
    ''' <returns>ture if it is else false</returns>
    ''' <remarks></remarks>
    Public Shared Function IsDocumentEmail(ByVal fileName As String) As Boolean
        Dim returnValue As Boolean = False

        If Not String.IsNullOrEmpty(fileName) Then
            Dim ext As String = IO.Path.GetExtension(fileName)

            ' GetExtension keeps the dot, which matches the "*.ext" entries. The case-insensitive
            ' search means "Mail.EML" and "mail.eml" both count as email.
            If Not String.IsNullOrEmpty(ext) AndAlso ((SupportedEmailFormat & ";").IndexOf("*" & ext & ";", StringComparison.OrdinalIgnoreCase) > -1) Then
                returnValue = True
            End If
        End If

        Return returnValue
    End Function


    Public Shared Function IsExtensionEmail(ByVal extension As String) As Boolean
        Dim returnValue As Boolean = False

        If String.IsNullOrEmpty([extension]) Then
            Return False
        End If

        ' Callers may pass "eml" or ".eml". The dot is added because the filter string lists
        ' entries as "*.ext".
        If Not [extension].StartsWith(".") Then
            [extension] = "." + [extension]
        End If

        If (SupportedEmailFormat & ";").IndexOf("*" & [extension] & ";", StringComparison.OrdinalIgnoreCase) > -1 Then
            returnValue = True
        End If

        Return returnValue
    End Function


    ''' <summary>
    ''' True when the extension is in either the image list or the video list. SupportedMediaFormat
    ''' is not read here.
    ''' </summary>
    Public Shared Function IsExtensionMedia(ByVal extension As String) As Boolean
        Return IsExtensionImage([extension]) OrElse IsExtensionVideo([extension])
    End Function

    ''' <summary>
    ''' This method checks if the given image extension is support for indexing (OCR image)
    ''' </summary>
    ''' <param name="extension">extension to check</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsImageExtensionSupportedForIndexing(ByVal [extension] As String) As Boolean
        Dim returnValue As Boolean = False

        For Each supportedExtension As String In SupportedImagesFormatForIndexing
            ' The array holds upper-case entries with their dot, so the input is upper-cased
            ' before comparing. The caller must pass the dot and must not pass Nothing.
            If ([extension].ToUpper.Equals(supportedExtension)) Then
                returnValue = True
                Exit For
            End If
        Next

        Return returnValue
    End Function

    Public Shared Function IsExtensionImage(ByVal extension As String) As Boolean
        Dim returnValue As Boolean = False

        If String.IsNullOrEmpty([extension]) Then
            Return False
        End If

        ' The dot is added so that both "png" and ".png" are searched as ".png".
        If Not [extension].StartsWith(".") Then
            [extension] = "." + [extension]
        End If

        If (SupportedImagesFormat & ";").IndexOf("*" & [extension] & ";", StringComparison.OrdinalIgnoreCase) > -1 Then
            returnValue = True
        End If

        Return returnValue
    End Function

    Public Shared Function IsExtensionVideo(ByVal extension As String) As Boolean
        Dim returnValue As Boolean = False

        If String.IsNullOrEmpty([extension]) Then
            Return False
        End If

        If Not [extension].StartsWith(".") Then
            [extension] = "." + [extension]
        End If

        If (SupportedVideosFormat & ";").IndexOf("*" & [extension] & ";", StringComparison.OrdinalIgnoreCase) > -1 Then
            returnValue = True
        End If
        Return returnValue
    End Function

    Public Shared Function IsDocumentImage(ByVal fileName As String) As Boolean
        Dim returnValue As Boolean = False

        If Not String.IsNullOrEmpty(fileName) Then
            Dim ext As String = IO.Path.GetExtension(fileName)

            If Not String.IsNullOrEmpty(ext) AndAlso ((SupportedImagesFormat & ";").IndexOf("*" & ext & ";", StringComparison.OrdinalIgnoreCase) > -1) Then
                returnValue = True
            End If
        End If

        Return returnValue
    End Function

    Public Shared Function IsDocumentVideo(ByVal fileName As String) As Boolean
        Dim returnValue As Boolean = False

        If Not String.IsNullOrEmpty(fileName) Then
            Dim ext As String = IO.Path.GetExtension(fileName)

            If Not String.IsNullOrEmpty(ext) AndAlso ((SupportedVideosFormat & ";").IndexOf("*" & ext & ";", StringComparison.OrdinalIgnoreCase) > -1) Then
                returnValue = True
            End If
        End If

        Return returnValue
    End Function


    Public Shared Function IsDocumentMedia(ByVal fileName As String) As Boolean
        Return IsDocumentImage(fileName) OrElse IsDocumentVideo(fileName)
    End Function


    ''' <summary>
    ''' Example results: "pdf" gives "pdf", "report.pdf" gives "pdf", ".pdf" gives "pdf", "archive."
    ''' gives "".
    ''' </summary>
    Public Shared Function GetExtensionWithoutDot(ByVal value As String) As String
        If String.IsNullOrWhiteSpace(value) Then
            Return String.Empty
        End If

        value = value.Trim()

        ' A value without a dot is taken to be a bare extension and is returned trimmed.
        If Not value.Contains(".") Then
            Return value
        End If

        Dim fileExtension As String = IO.Path.GetExtension(value)
        If String.IsNullOrEmpty(fileExtension) Then
            Return String.Empty
        End If
        Return fileExtension.TrimStart("."c)
    End Function

    ''' <summary>
    ''' Compares a bare extension, with or without one leading dot, against the expected one,
    ''' ignoring case. ".PDF" against "pdf" is True. "a.pdf" against "pdf" is False.
    ''' </summary>
    Public Shared Function IsExactExtension(ByVal value As String, ByVal expectedExtension As String) As Boolean
        If (String.IsNullOrWhiteSpace(value)) OrElse (String.IsNullOrWhiteSpace(expectedExtension)) Then
            Return False
        End If

        Dim fileExtension As String = value.Trim()
        Dim extension As String = expectedExtension.Trim()

        If fileExtension.StartsWith(".") Then
            fileExtension = fileExtension.Substring(1)
        End If

        If extension.StartsWith(".") Then
            extension = extension.Substring(1)
        End If

        ' A dot left after the first one is stripped means a file name or a multi-part extension,
        ' which never counts as exact.
        If fileExtension.Contains(".") Then
            Return False
        End If

        Return String.Equals(fileExtension, extension, System.StringComparison.OrdinalIgnoreCase)
    End Function

End Class
